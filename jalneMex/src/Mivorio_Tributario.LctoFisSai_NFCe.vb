' Copies one point-of-sale sale from the company database, read through ADO recordsets on
' Variaveis.CnBanco, into fiscal tables reached through Variaveis.ConexaoBancoDadosFireBird. Each
' target row is first searched with a SELECT filled into a DataSet. The row count picks an INSERT
' or an UPDATE, whose named parameters are then bound one by one against that DataSet's table.
' AdicionarParametroConsulta binds the lookup parameters and AdicionarParametro binds the write
' parameters. State shared between sections lives in method locals: the configuration recordset,
' the open header recordset, the origin key text and the running row counters.
Imports System.Data.Common
Imports ADODB
Imports TalneTix.DBO
Imports nMivorio.Tools


Partial Public Class Mivorio_Tributario

#Region "Saídas"

    ''' <summary>
    ''' Exports one sale, keyed by Cd_Lancamento, into the fiscal database in a fixed order:
    ''' configuration, customer, products, header, CFOP totals, cancelled CFOP totals, item lines,
    ''' PIS/COFINS lines, tax-substitution lines, then the key written back to TBL_PDV. Every detail
    ''' section finds the header again through its origin key, so the header write must stay ahead
    ''' of all of them. When X_Integracao_WebService is True, the customer, header, CFOP, item,
    ''' PIS/COFINS and tax-substitution writes and the write-back are skipped. Product registration,
    ''' the SAT device row and the fiscal-operation call still run in that mode. An exception is
    ''' never rethrown; outside web-service mode it is logged and handed to Trata_Erros.
    ''' </summary>
    Public Sub LctoFisSai_NFCe(ByVal Cd_Lancamento As Integer, _
                                ByVal X_Exportacao_Unica As Boolean, _
                                ByVal X_Agrupado As Boolean, _
                                ByVal Cod_Entidade As String, _
                                ByVal X_Integracao_WebService As Boolean)
        Dim resultado_delete As Long = 0
        Dim retorno_envio_cfe As String = ""
        ' Declared before the Try so the Finally block can see it. It stays Nothing until the
        ' configuration query runs, and the Finally test on Nothing and on the open state keeps an
        ' early failure from closing a recordset that was never opened.
        Dim Rs_Select As ADODB.Recordset = Nothing
        ' Also declared outside the Try for the Finally block. It is opened at the header step and
        ' left open through the detail sections, so an exception in any of those sections leaves
        ' it open for the Finally block to close.
        Dim rs_ecf As ADODB.Recordset = Nothing

        Call Libera_Memoria()

        ' t_inicioArquivo is a class field, not a local. The Catch block reads it to report the
        ' elapsed time of a failed run, so this stamp has to be taken before any step that can
        ' throw.
        t_inicioArquivo = Now

#Region "Declaração de Variáveis"
        ' Any exception ends the export at the step where it occurs. This method opens no
        ' transaction of its own, so rows written by earlier steps are not undone here.
        Try

            ' Ds_Sql is reused for every statement in the method. Each section assigns it right
            ' before building its recordset, adapter or command, so its value between sections
            ' carries no meaning.
            Dim Ds_Sql As String = ""
            ' Prog holds the row count of the section being processed, for the progress text.
            ' Prog_Material and Prog_Pis_Cofins are also the SEQ of the rows they write, so they
            ' must be incremented once per view row and before the row is written.
            Dim Prog As Long = 0
            Dim Prog_Material As Long = 0
            Dim Prog_Pis_Cofins As Long = 0
            Dim Prog_ST As Long = 0
            Dim Prog_Cfop As Long = 0

            ' Filled in the customer step and passed to Get_Municipio_Firebird. It stays empty
            ' when the country code is 1058 and DS_UF is NULL, so the municipality lookup then
            ' receives an empty state.
            Dim Ds_Siglaestado As String = ""

            ' None of these initial values is ever used: all three flags are read from the
            ' configuration row before the customer step runs.
            Dim X_Atualiza_Produto_Referencia As Boolean = False
            Dim X_Atualiza_Produto As Boolean = False
            Dim X_Atualiza_Cliente As Boolean = True

            Dim SubGrupo As Integer = 0


            Variaveis.st_Status.Text = "Aguarde... Carregando Configurações."
            ' DoEvents lets the form repaint the status text during this long synchronous run. It
            ' also dispatches any pending user input, so the window can react while an export is
            ' half done.
            System.Windows.Forms.Application.DoEvents()

            Rs_Select = New ADODB.Recordset

            With Rs_Select
                .ActiveConnection = Variaveis.CnBanco
                ' A client-side cursor gives an exact RecordCount, which every section tests
                ' before reading. ADO turns a client cursor into a static snapshot, so the
                ' requested dynamic cursor type has no effect.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' Configuration is per company. This recordset stays open for the whole method,
                ' because later sections read their X_WEBSERVICE_SAIDA_* switches from it.
                Ds_Sql = "SELECT * FROM DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE (CD_EMPRESA = " & Variaveis.Codigo_Empresa & ")"
                ' The connection argument is left empty, so Open uses the ActiveConnection
                ' assigned above. The company code is concatenated into the SQL text.
                .Open(Ds_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Ds_Sql = String.Empty

                ' Without a configuration row the export stops here, after a message box and
                ' before anything is written; no log entry is made.
                If .RecordCount <= 0 Then
                    Call MsgBox("Nenhuma Configuração de Exportação Localizada!" & vbNewLine & "Verifique as Configurações de Exportação da Empresa Atual" & vbNewLine & "[Menu / Gerenciador Empresa / Configuração Exportação Contábil].", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    .Close()
                    ' Set to Nothing after Close. Exit Sub inside a Try still runs the Finally
                    ' block, whose Nothing test then skips this recordset instead of closing it a
                    ' second time.
                    Rs_Select = Nothing
                    Exit Sub
                End If

            End With

            ' SubGrupo decides where an item's ISS base is added in the ICMS detail of item lines;
            ' see the Select Case there.
            SubGrupo = Rs_Select.Fields("NR_EXPORTACAO_SERVICOS_DETALHAMENTO_ICMS").Value

            ' Used only as an argument to CadastrarAtualizarProdutos, so it has no effect when
            ' X_WEBSERVICE_SAIDA_PRODUTO is False.
            X_Atualiza_Produto = Rs_Select.Fields("X_WEBSERVICE_ATUALIZA_PRODUTO_SAIDA").Value

            ' When True, products are identified by CD_REFERENCIA mapped through
            ' Get_Codigo_Produto_Firebird instead of by CD_MATERIAL. This applies to item,
            ' PIS/COFINS and tax-substitution lines alike, and is also passed to product
            ' registration.
            X_Atualiza_Produto_Referencia = Rs_Select.Fields("X_WEBSERVICE_SAIDA_PRODUTO_REFERENCIA").Value

            ' When False, an existing customer is left untouched; a customer not yet in PESSOA is
            ' inserted regardless.
            X_Atualiza_Cliente = Rs_Select.Fields("X_WEBSERVICE_ATUALIZA_CLIENTE").Value

            ' Stays 0 if the header query returns no row; that 0 is then written back to TBL_PDV.
            Dim Cd_Chave_Lcto_Fis_Sai As Long = 0
            Variaveis.st_Status.Text = "Aguarde... Gerando Pessoas."
            System.Windows.Forms.Application.DoEvents()

            Dim rs_pessoa As New ADODB.Recordset

            With rs_pessoa
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' Only the first row of this view is used.
                Ds_Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_PESSOAS WHERE CD_PDV = " & Cd_Lancamento
                ' The same Cd_Lancamento is matched against CD_PDV in this view and in the
                ' PIS/COFINS and tax-substitution views, and against CD_LANCAMENTO in the product,
                ' CFOP, cancelled CFOP and item views. The final write-back to TBL_PDV also uses
                ' CD_PDV.
                .Open(Ds_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Ds_Sql = String.Empty

                ' The customer step runs before the header, whose CODIGOPESSOA is looked up from
                ' the same customer fields. When the view returns no row, no customer is written.
                If .RecordCount > 0 Then
                    ' In web-service mode the view is still queried and closed, but no lookup or
                    ' write reaches PESSOA.
                    If X_Integracao_WebService = False Then
                        ' Stays 0 when no PESSOA row matches. The UPDATE branch sets it to 1, and
                        ' the write condition further down reads it.
                        Dim X_Existe_Pessoa As Integer = 0
                        ' For CD_PAIS_BACEN 1058 the state comes from DS_UF; any other country
                        ' code takes its state from Get_Estado_Entidade_Firebird. Both are cut to
                        ' two characters, and the result is used below for the municipality
                        ' lookup.
                        If rs_pessoa.Fields("CD_PAIS_BACEN").Value = 1058 Then
                            ' When DS_UF is NULL for country code 1058, Ds_Siglaestado keeps its
                            ' empty initial value. The lookup then binds DBNull for the state
                            ' rather than that empty text.
                            If Not IsDBNull(rs_pessoa.Fields("DS_UF").Value) Then
                                Ds_Siglaestado = Strings.Left(rs_pessoa.Fields("DS_UF").Value, 2)
                            End If
                        Else
                            ' Strings.Left returns at most two characters, so a three-letter value
                            ' such as ABC becomes AB. A shorter result is kept as it is.
                            Ds_Siglaestado = Strings.Left(Funcoes_Firebird.Get_Estado_Entidade_Firebird(rs_pessoa.Fields("CD_PAIS_BACEN").Value), 2)
                        End If

                        ' Customer identity is the triple of document, sequence and state. The
                        ' same document with another sequence or state is a separate PESSOA row.
                        Ds_Sql = "SELECT * FROM PESSOA WHERE INSCRFEDERAL = @INSCRFEDERAL AND SEQUENCIA = @SEQUENCIA" & _
                        " AND SIGLAESTADO IS NOT DISTINCT FROM @SIGLAESTADO"

                        ' The adapter's SelectCommand receives the three named parameters added
                        ' below; AdicionarParametroConsulta creates each of them through that
                        ' command.
                        Dim adpPessoa As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(Ds_Sql)
                        ' & "" turns a NULL field into a string, so these lookup parameters never
                        ' carry DBNull.
                        Call AdicionarParametroConsulta(adpPessoa, "@INSCRFEDERAL", rs_pessoa.Fields("NR_CPFCNPJ").Value & "")
                        ' The sequence is bound raw, without the & "" used for the document. A
                        ' NULL NR_SEQUENCIAL binds as DBNull, and SEQUENCIA = NULL is never true
                        ' in SQL, so such a customer matches no row and takes the insert path.
                        Call AdicionarParametroConsulta(adpPessoa, "@SEQUENCIA", rs_pessoa.Fields("NR_SEQUENCIAL").Value)
                        ' CObj gives both branches of If the type Object, so it can return
                        ' DBNull.Value or the state text. IS NOT DISTINCT FROM treats two NULLs as
                        ' equal, so a customer stored with a NULL state is found again when DS_UF
                        ' is NULL.
                        Call AdicionarParametroConsulta(adpPessoa, "@SIGLAESTADO", If(rs_pessoa.Fields("CD_PAIS_BACEN").Value = 1058 AndAlso IsDBNull(rs_pessoa.Fields("DS_UF").Value), DBNull.Value, CObj(Ds_Siglaestado)))

                        Dim dsPessoa As New DataSet
                        ' FillSchema loads the PESSOA column metadata into the table before the
                        ' rows are filled. tbPessoa is then passed to every AdicionarParametro
                        ' call of the write command.
                        adpPessoa.FillSchema(dsPessoa, SchemaType.Source, "PESSOA")
                        ' Fill runs the SELECT with the bound parameters. Below, only the row
                        ' count of the result is used; no column of a matched row is read back.
                        adpPessoa.Fill(dsPessoa, "PESSOA")
                        Dim tbPessoa As DataTable = dsPessoa.Tables("PESSOA")

                        ' No match means an insert with a new code. A match means an update of
                        ' every column except CODIGOPESSOA, so the existing code is kept.
                        If tbPessoa.Rows.Count <= 0 Then
                            ' Every @ name in this list needs a matching AdicionarParametro call
                            ' below; values are bound by name, not by position.
                            Ds_Sql = "INSERT INTO PESSOA ( " & _
                                                      "CODIGOPESSOA, " & _
                                                      "NOMEPESSOA, " & _
                                                      "INSCRFEDERAL, " & _
                                                      "SEQUENCIA, " & _
                                                      "CODIGOMUNIC, " & _
                                                      "CODIGOATIVFEDERAL, " & _
                                                      "FORMADUPLICATAPARCELA, " & _
                                                      "CODIGOUSUARIO, " & _
                                                      "DATAHORALCTO, " & _
                                                      "ENDERECOPESSOA, " & _
                                                      "BAIRROENDERPESSOA, " & _
                                                      "SIGLAESTADO, " & _
                                                      "CEPENDERPESSOA, " & _
                                                      "INSCRMUNIC, " & _
                                                      "SUFRAMA, " & _
                                                      "EMAIL, " & _
                                                      "PAGINAINTERNET, " & _
                                                      "LOGRADPESSOA, " & _
                                                      "COMPLENDERPESSOA, " & _
                                                      "NUMENDERPESSOA, " & _
                                                      "DDDFONE, " & _
                                                      "NUMEROFONE, " & _
                                                      "TIPOINSCR, " & _
                                                      "PRODUTRURAL, " & _
                                                      "INSCRPROD, " & _
                                                      "INSCRESTAD, " & _
                                                      "TIPOFORNECEDOR, " & _
                                                      "ALIQSIMPLESNACIONAL" & _
                                                    ")" & _
                                                    "VALUES " & _
                                                    "            (" & _
                                                        "@CODIGOPESSOA, " & _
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
                                                        "@INSCRESTAD, " & _
                                                        "@TIPOFORNECEDOR, " & _
                                                        "@ALIQSIMPLESNACIONAL" & _
                                                    ")"
                        Else
                            ' The update writes back the lookup columns with the values they were
                            ' matched on, and leaves CODIGOPESSOA unchanged.
                            Ds_Sql = "UPDATE PESSOA SET NOMEPESSOA = @NOMEPESSOA, " & _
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
                                                      "TIPOFORNECEDOR = @TIPOFORNECEDOR, " & _
                                                      "ALIQSIMPLESNACIONAL = @ALIQSIMPLESNACIONAL, " & _
                                                      "INSCRESTAD = @INSCRESTAD " & _
                                                    "WHERE INSCRFEDERAL = @INSCRFEDERAL AND SEQUENCIA = @SEQUENCIA AND SIGLAESTADO IS NOT DISTINCT FROM @SIGLAESTADO"
                            ' Marks an existing customer, so the write below can be skipped when
                            ' X_Atualiza_Cliente is False.
                            X_Existe_Pessoa = 1
                        End If

                        ' Runs for a new customer always, and for an existing one only when the
                        ' configuration allows updating.
                        If X_Atualiza_Cliente = True Or X_Existe_Pessoa = 0 Then


                            ' Ds_Sql holds either the INSERT or the UPDATE text chosen above. The
                            ' parameters bound below are the same set for both, except
                            ' @CODIGOPESSOA.
                            Dim cmdPessoa As DbCommand = Variaveis.ConexaoBancoDadosFireBird.CriarComando(Ds_Sql)

                            ' Only the INSERT has @CODIGOPESSOA. The code is fetched from
                            ' Get_Max_Pessoa_Firebird right before the insert that uses it.
                            If dsPessoa.Tables("PESSOA").Rows.Count <= 0 Then

                                ' Get_Max_Pessoa_Firebird is called only on the insert path and
                                ' only when the write condition holds, so no code is drawn for a
                                ' customer that is left untouched.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@CODIGOPESSOA", Funcoes_Firebird.Get_Max_Pessoa_Firebird(), tbPessoa)
                            End If

                            ' Text fields are cut with Left to fixed lengths: name 50, address 40,
                            ' district 30, state 2, postal code 10, municipal registration 25,
                            ' SUFRAMA 9, e-mail and web page 100, complement 15 or 20,
                            ' registrations 25. Longer source values are shortened without notice.
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@NOMEPESSOA", _
                                                                                      Left(rs_pessoa.Fields("DS_ENTIDADE").Value, 50), _
                                                                                      tbPessoa)

                            ' The lookup bound NR_CPFCNPJ & "", and this write binds the raw
                            ' field. For a non-NULL document both are the same text, so the
                            ' UPDATE's WHERE finds the row the lookup found.
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@INSCRFEDERAL", _
                                                                             rs_pessoa.Fields("NR_CPFCNPJ").Value, _
                                                                             tbPessoa)

                            ' Bound raw, like the lookup's sequence, so the UPDATE's WHERE
                            ' compares against the same sequence value that found the row.
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@SEQUENCIA", _
                                                                              rs_pessoa.Fields("NR_SEQUENCIAL").Value, _
                                                                              tbPessoa)

                            ' The municipality is resolved from CD_RAIS together with the state
                            ' chosen above, so that state step must stay ahead of this call.
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@CODIGOMUNIC", _
                                                                                        Funcoes_Firebird.Get_Municipio_Firebird(rs_pessoa.Fields("CD_RAIS").Value, Ds_Siglaestado), _
                                                                                      tbPessoa)

                            ' No federal activity code or installment format is taken from the
                            ' view. Both columns are written as NULL, and on update this also
                            ' clears any value stored before.
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@CODIGOATIVFEDERAL", _
                                                                             System.DBNull.Value, _
                                                                             tbPessoa)

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@FORMADUPLICATAPARCELA", _
                                                                             System.DBNull.Value, _
                                                                             tbPessoa)

                            ' Written with user 0 and the server time from Variaveis.Dt_Servidor,
                            ' not the local clock.
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@CODIGOUSUARIO", _
                                                                             0, _
                                                                             tbPessoa)

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@DATAHORALCTO", _
                                                                             Variaveis.Dt_Servidor, _
                                                                             tbPessoa)

                            ' A NULL source field is sent as DBNull instead of being cut with
                            ' Left; the same pattern repeats for each optional field below.
                            If Not IsDBNull(rs_pessoa.Fields("DS_ENDERECO").Value) Then
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@ENDERECOPESSOA", _
                                                                                  Left(rs_pessoa.Fields("DS_ENDERECO").Value, 40), _
                                                                                  tbPessoa)
                            Else
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@ENDERECOPESSOA", _
                                                                      System.DBNull.Value, _
                                                                      tbPessoa)
                            End If


                            If Not IsDBNull(rs_pessoa.Fields("DS_BAIRRO").Value) Then
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@BAIRROENDERPESSOA", _
                                                                                 Left(rs_pessoa.Fields("DS_BAIRRO").Value, 30), _
                                                                                 tbPessoa)
                            Else
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@BAIRROENDERPESSOA", _
                                                                                 System.DBNull.Value, _
                                                                                 tbPessoa)
                            End If

                            ' Same state rule as the lookup above: DS_UF for country code 1058,
                            ' Get_Estado_Entidade_Firebird otherwise.
                            If rs_pessoa.Fields("CD_PAIS_BACEN").Value = 1058 Then
                                If Not IsDBNull(rs_pessoa.Fields("DS_UF").Value) Then
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@SIGLAESTADO", _
                                                                                         Left(rs_pessoa.Fields("DS_UF").Value, 2), _
                                                                                         tbPessoa)
                                Else
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@SIGLAESTADO", _
                                                                                         System.DBNull.Value, _
                                                                                         tbPessoa)
                                End If
                            Else
                                ' For a foreign country code, Get_Estado_Entidade_Firebird is
                                ' called again here with the same country code as in the lookup,
                                ' rather than reusing Ds_Siglaestado.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@SIGLAESTADO", _
                                                                                     Left(Funcoes_Firebird.Get_Estado_Entidade_Firebird(rs_pessoa.Fields("CD_PAIS_BACEN").Value), 2), _
                                                                                     tbPessoa)
                            End If

                            If Not IsDBNull(rs_pessoa.Fields("NR_CEP").Value) Then
                                ' FormatCepTributario reshapes the postal code, and its result is
                                ' cut to 10 characters.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@CEPENDERPESSOA", _
                                                                                 Left(FormatCepTributario(rs_pessoa.Fields("NR_CEP").Value), 10), _
                                                                                 tbPessoa)
                            Else
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@CEPENDERPESSOA", _
                                                                                 System.DBNull.Value, _
                                                                                 tbPessoa)
                            End If

                            If Not IsDBNull(rs_pessoa.Fields("NR_INSCMUNICIPAL").Value) Then
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@INSCRMUNIC", _
                                                                                 Left(rs_pessoa.Fields("NR_INSCMUNICIPAL").Value, 25), _
                                                                                 tbPessoa)
                            Else
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@INSCRMUNIC", _
                                                                                 System.DBNull.Value, _
                                                                                 tbPessoa)
                            End If

                            If Not IsDBNull(rs_pessoa.Fields("NR_IE_SUFRAMA").Value) Then
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@SUFRAMA", _
                                                                                     Left(rs_pessoa.Fields("NR_IE_SUFRAMA").Value, 9), _
                                                                                     tbPessoa)
                            Else
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@SUFRAMA", _
                                                                                     System.DBNull.Value, _
                                                                                     tbPessoa)
                            End If

                            If Not IsDBNull(rs_pessoa.Fields("DS_EMAIL").Value) Then
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@EMAIL", _
                                                                                     Left(rs_pessoa.Fields("DS_EMAIL").Value, 100), _
                                                                                     tbPessoa)
                            Else
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@EMAIL", _
                                                                                     System.DBNull.Value, _
                                                                                     tbPessoa)
                            End If

                            If Not IsDBNull(rs_pessoa.Fields("DS_HOME_PAGE").Value) Then
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@PAGINAINTERNET", _
                                                                                     Left(rs_pessoa.Fields("DS_HOME_PAGE").Value, 100), _
                                                                                     tbPessoa)
                            Else
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@PAGINAINTERNET", _
                                                                                     System.DBNull.Value, _
                                                                                     tbPessoa)
                            End If

                            ' DS_COMPLEMENTO fills two columns with different limits: LOGRADPESSOA
                            ' keeps 15 characters and COMPLENDERPESSOA, below, keeps 20. A
                            ' 25-character complement is therefore stored as two prefixes of
                            ' different length.
                            If Not IsDBNull(rs_pessoa.Fields("DS_COMPLEMENTO").Value) Then
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@LOGRADPESSOA", _
                                                                                     Left(rs_pessoa.Fields("DS_COMPLEMENTO").Value, 15), _
                                                                                     tbPessoa)
                            Else
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@LOGRADPESSOA", _
                                                                                     System.DBNull.Value, _
                                                                                     tbPessoa)
                            End If

                            If Not IsDBNull(rs_pessoa.Fields("DS_COMPLEMENTO").Value) Then
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@COMPLENDERPESSOA", _
                                                                                     Left(rs_pessoa.Fields("DS_COMPLEMENTO").Value, 20), _
                                                                                     tbPessoa)
                            Else
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@COMPLENDERPESSOA", _
                                                                                     System.DBNull.Value, _
                                                                                     tbPessoa)
                            End If

                            ' IsNumeric is False for DBNull and for text, so a missing or
                            ' non-numeric house number is stored as NULL.
                            If IsNumeric(rs_pessoa.Fields("NR_NUMERO").Value) Then
                                ' After the IsNumeric test the field value is bound as it is; it
                                ' is not converted to a number here.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@NUMENDERPESSOA", _
                                                                                      rs_pessoa.Fields("NR_NUMERO").Value, _
                                                                                      tbPessoa)
                            Else
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@NUMENDERPESSOA", _
                                                                                      System.DBNull.Value, _
                                                                                      tbPessoa)
                            End If

                            ' Only a numeric area code is kept, and only its first 3 characters.
                            If IsNumeric(rs_pessoa.Fields("NR_DDD").Value) Then
                                ' Mid from position 1 with length 3 is the same as taking the
                                ' first three characters: 0111 becomes 011, and 11 stays 11.
                                ' IsNumeric tests the whole field, before the cut.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@DDDFONE", _
                                                                                 Mid(rs_pessoa.Fields("NR_DDD").Value, 1, 3), _
                                                                                 tbPessoa)
                            Else
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@DDDFONE", _
                                                                                 System.DBNull.Value, _
                                                                                 tbPessoa)
                            End If

                            If Not IsDBNull(rs_pessoa.Fields("NR_TELEFONE").Value) Then
                                ' Dashes are removed and the first 8 characters kept; e.g.
                                ' 3333-4444 becomes 33334444. If those 8 characters are not
                                ' numeric, the phone is stored as NULL.
                                If IsNumeric(Mid(Replace(rs_pessoa.Fields("NR_TELEFONE").Value, "-", ""), 1, 8)) Then
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@NUMEROFONE", _
                                                                                     Mid(Replace(rs_pessoa.Fields("NR_TELEFONE").Value, "-", ""), 1, 8), _
                                                                                     tbPessoa)


                                Else
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@NUMEROFONE", _
                                                                                     System.DBNull.Value, _
                                                                                     tbPessoa)
                                End If
                            Else
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@NUMEROFONE", _
                                                                                     System.DBNull.Value, _
                                                                                     tbPessoa)
                            End If

                            ' An 18-character document gives TIPOINSCR 2. Any other length gives
                            ' 1, so an unpunctuated 14-digit number also gives 1.
                            If Len(rs_pessoa.Fields("NR_CPFCNPJ").Value) = 18 Then
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@TIPOINSCR", _
                                                                                      2, _
                                                                                      tbPessoa)
                            Else
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@TIPOINSCR", _
                                                                                      1, _
                                                                                      tbPessoa)
                            End If


                            ' In a grouped export the customer is written without producer data:
                            ' PRODUTRURAL 0 and both registrations NULL.
                            If X_Agrupado = False Then

                                If rs_pessoa.Fields("X_PRODUTOR_RURAL").Value = True Then
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@PRODUTRURAL", _
                                                                                         1, _
                                                                                         tbPessoa)
                                Else
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@PRODUTRURAL", _
                                                                                         0, _
                                                                                         tbPessoa)
                                End If

                            Else

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@PRODUTRURAL", _
                                                                                 0, _
                                                                                 tbPessoa)


                            End If


                            ' NR_IE goes to INSCRPROD for a rural producer and to INSCRESTAD
                            ' otherwise; the other column gets NULL.
                            If X_Agrupado = False Then

                                ' Three separate X_Agrupado blocks fill PRODUTRURAL, INSCRPROD and
                                ' INSCRESTAD. Each block binds its parameter on every path,
                                ' because both the INSERT and the UPDATE name all three.
                                If rs_pessoa.Fields("X_PRODUTOR_RURAL").Value = True Then

                                    If Not IsDBNull(rs_pessoa.Fields("NR_IE").Value) Then


                                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@INSCRPROD", _
                                                                                              Left(rs_pessoa.Fields("NR_IE").Value, 25), _
                                                                                             tbPessoa)
                                    Else
                                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@INSCRPROD", _
                                                                                             System.DBNull.Value, _
                                                                                             tbPessoa)
                                    End If
                                Else
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@INSCRPROD", _
                                                                                          System.DBNull.Value, _
                                                                                          tbPessoa)

                                End If


                            Else
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@INSCRPROD", _
                                                                                              System.DBNull.Value, _
                                                                                              tbPessoa)

                            End If



                            If X_Agrupado = False Then

                                If rs_pessoa.Fields("X_PRODUTOR_RURAL").Value = True Then


                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@INSCRESTAD", _
                                                                                          System.DBNull.Value, _
                                                                                          tbPessoa)
                                Else
                                    If Not IsDBNull(rs_pessoa.Fields("NR_IE").Value) Then
                                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@INSCRESTAD", _
                                                                                             Left(rs_pessoa.Fields("NR_IE").Value, 25), _
                                                                                             tbPessoa)
                                    Else
                                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@INSCRESTAD", _
                                                                                             System.DBNull.Value, _
                                                                                             tbPessoa)
                                    End If
                                End If
                            Else
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@INSCRESTAD", _
                                                                                              System.DBNull.Value, _
                                                                                              tbPessoa)
                            End If

                            ' TIPOFORNECEDOR is passed through from the view unchanged; the
                            ' Simples Nacional rate is always written as 0.
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@TIPOFORNECEDOR", _
                                                                                        rs_pessoa.Fields("TIPOFORNECEDOR").Value, _
                                                                                        tbPessoa)

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdPessoa, "@ALIQSIMPLESNACIONAL", _
                                                                                        0, _
                                                                                        tbPessoa)

                            ' Runs the chosen statement once. On the update path every PESSOA row
                            ' matching the document, sequence and state triple is rewritten, since
                            ' the WHERE uses only those lookup columns.
                            Call Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(cmdPessoa)

                        End If

                    End If

                End If

                ' Closed here; no later section reads the customer recordset.
                .Close()
                ' Set to Nothing after Close. This recordset is local to the customer step, and
                ' the Finally block does not touch it.
                rs_pessoa = Nothing

            End With

            ' Products are registered before any detail line refers to CODIGOPRODUTO. The GROUP BY
            ' returns one row per distinct set of material and tax attributes, so a material sold
            ' on several lines with the same attributes is registered once.
            If rs_Select.Fields("X_WEBSERVICE_SAIDA_PRODUTO").Value = True Then

                Variaveis.st_Status.Text = "Aguarde... Pesquisando Cadastro de Produtos - Itens."
                System.Windows.Forms.Application.DoEvents()

                ' The two SPED table codes are wrapped in ISNULL to empty text, so a NULL code
                ' reaches product registration as an empty string and groups together with rows
                ' whose code is already empty. Every selected column also appears in GROUP BY, so
                ' a column added to the select list must be added there as well.
                Ds_Sql = "SELECT CD_MATERIAL, DS_MATERIAL, NR_CPFCNPJ_EMPRESA, CD_NCM, CD_GRUPO_MIVORIO_TRIBUTARIO, DS_UNIDADE, " & _
                         "CD_TIPO_ITEM, CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA, CD_SITTRIBUTARIA_PIS_COFINS_SAIDA, " & _
                         "ISNULL(CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS, '') AS CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS, " & _
                         "ISNULL(CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS, '') AS CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS, " & _
                         "AL_PIS_DACON, " & _
                         "AL_COFINS_DACON, " & _
                         "CD_TIPO_APURACAO_DACON, " & _
                         "CD_MATERIAL_DACON, " & _
                         "X_GERA_DACON, " & _
                         "AL_PIS_DACON_ENTRADA, " & _
                         "AL_COFINS_DACON_ENTRADA, " & _
                         "CD_REFERENCIA, " & _
                         "X_SERVICO, " & _
                         "CD_SITTRIBUTARIA_ISS, " & _
                         "DS_ABREVIATURA, " & _
                         "CD_CODBARRA, " & _
                         "CD_CONTA_CONTABIL_SPED, " & _
                         "UNIDADEMEDIDA, " & _
                         "CD_PLANO_CONTA_RECEITA_EFD, " & _
                         "CD_PLANO_CONTA_DESPESA_EFD " & _
                         "FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_ITENS WHERE CD_LANCAMENTO = " & Cd_Lancamento & " " & _
                         "GROUP BY CD_MATERIAL, DS_MATERIAL, NR_CPFCNPJ_EMPRESA, CD_NCM, CD_GRUPO_MIVORIO_TRIBUTARIO, " & _
                         "DS_UNIDADE, CD_TIPO_ITEM, CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA, " & _
                         "CD_SITTRIBUTARIA_PIS_COFINS_SAIDA, CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS, " & _
                         "CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS, AL_PIS_DACON, AL_COFINS_DACON, " & _
                         "CD_TIPO_APURACAO_DACON, CD_MATERIAL_DACON, X_GERA_DACON, AL_PIS_DACON_ENTRADA, " & _
                         "AL_COFINS_DACON_ENTRADA, CD_REFERENCIA, X_SERVICO, CD_SITTRIBUTARIA_ISS, " & _
                         "DS_ABREVIATURA, CD_CODBARRA, CD_CONTA_CONTABIL_SPED, UNIDADEMEDIDA, " & _
                         "CD_PLANO_CONTA_RECEITA_EFD, CD_PLANO_CONTA_DESPESA_EFD "


                ' Ds_Sql is handed over as the product query. It is not cleared here, and it is
                ' reassigned before its next use.
                CadastrarAtualizarProdutos(Ds_Sql, X_Atualiza_Produto_Referencia, X_Atualiza_Produto)

            End If

            Variaveis.st_Status.Text = "Aguarde... Pesquisando Cabeçalho do Lançamento."
            System.Windows.Forms.Application.DoEvents()

            ' rs_ecf stays open until after the tax-substitution section. PIS/COFINS lines read
            ' DT_EMISSAO and DT_MOVIMENTO from it, and tax-substitution lines read DT_EMISSAO and
            ' DS_UF_ORIGEM, so closing it any earlier breaks those sections.
            rs_ecf = New ADODB.Recordset

            'Cabeçalho Cupom Fiscal
            Dim Ds_Chave_Lcto_Fis_Sai As String = "0"
            ' These hold numbers as strings through implicit conversion. CDbl converts them back
            ' when the parameters are added, in the same culture, so the value survives the round
            ' trip.
            Dim Tt_Vl_Contabil_Sai As String = "0"
            ' Vl_Isentas_Sai starts as the text "0" and is only ever assigned 0 in this method, so
            ' the header's ISENTASIPI is 0 on every path.
            Dim Vl_Isentas_Sai As String = "0"


            With rs_ecf

                ' These stay empty. They are used only for the customer lookup of a grouped
                ' export.
                Dim DS_CNPJ_CLIENTE As String = ""
                Dim CD_SEQUENCIAL_CLIENTE As String = ""
                Dim CD_PAIS_BACEN_CLIENTE As String = ""
                Dim CD_UF_CLIENTE As String = ""

                ' Holds "0" unless a new SAT device is registered. It is bound only as @CODIGOSAT
                ' of that insert.
                Dim CodigoImpressora As String = "0"

                ' Compared as text with CD_SINTEGRA. Both the SAT device upkeep and the CODIGOSAT
                ' of the header depend on this match.
                Dim CD_SINTEGRA_SAT As String = "59"

                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' The header SQL comes from RetornaSqlCupomFiscalSaida; only its first row is
                ' used.
                Ds_Sql = RetornaSqlCupomFiscalSaida(Cd_Lancamento)
                ' The header SQL is not built in this method. Every column read below, such as
                ' CD_SINTEGRA, NR_SERIE, CD_FILIAL_MIVORIO, CD_STATUS and VL_TOTAL, must therefore
                ' be returned by RetornaSqlCupomFiscalSaida.
                .Open(Ds_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Ds_Sql = String.Empty

                ' Without a header row, the device upkeep, the header write and the key assignment
                ' are skipped. The sections that follow still run, with origin key "0" and
                ' Cd_Chave_Lcto_Fis_Sai still 0.
                If .RecordCount > 0 Then

                    ' This device block is not guarded by X_Integracao_WebService, so it also runs
                    ' in web-service mode.
                    If .Fields("CD_SINTEGRA").Value = CD_SINTEGRA_SAT Then

                        ' A device is identified by serial number, company and establishment.
                        Ds_Sql = "SELECT * FROM EQUIPAMENTOSAT WHERE NUMEROSERIESAT = @NUMEROSERIESAT" & _
                                    " AND " & "CODIGOEMPRESA = " & _
                                    Variaveis.Codigo_Empresa_Mivorio_Tributario & " AND CODIGOESTAB = @CODIGOESTAB"

                        ' CODIGOEMPRESA is concatenated into the SQL text, while the serial and
                        ' the establishment are bound as parameters.
                        Dim adp As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(Ds_Sql)
                        Call AdicionarParametroConsulta(adp, "@NUMEROSERIESAT", .Fields("NR_SERIE").Value)
                        Call AdicionarParametroConsulta(adp, "@CODIGOESTAB", .Fields("CD_FILIAL_MIVORIO").Value)

                        Dim ds As New DataSet
                        adp.FillSchema(ds, SchemaType.Source, "EQUIPAMENTOSAT")
                        adp.Fill(ds, "EQUIPAMENTOSAT")
                        Dim dt As DataTable = ds.Tables("EQUIPAMENTOSAT")

                        ' The row count decides the path. The same total variable then serves as
                        ' the switch for running the command below.
                        Dim total As Long = dt.Rows.Count

                        If total <= 0 Then
                            ' A new device row takes its CODIGOSAT from
                            ' Get_Max_Impressora_Firebird below; its serial and establishment are
                            ' the values just searched for.
                            Ds_Sql = "INSERT INTO EQUIPAMENTOSAT (CODIGOEMPRESA, CODIGOESTAB, CODIGOSAT, NUMEROSERIESAT) VALUES (@CODIGOEMPRESA, @CODIGOESTAB, @CODIGOSAT, @NUMEROSERIESAT)"

                        Else
                            Ds_Sql = "UPDATE EQUIPAMENTOSAT " & _
                                             "SET CODIGOEMPRESA = @CODIGOEMPRESA," & _
                                             "CODIGOESTAB = @CODIGOESTAB," & _
                                             "NUMEROSERIESAT = @NUMEROSERIESAT" & _
                                         "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND NUMEROSERIESAT = @NUMEROSERIESAT "
                            ' A found device sets total to 1, and the command block below runs
                            ' only when total is 0. So only a new device is written, and this
                            ' UPDATE text is not executed.
                            total = 1
                        End If


                        If total = 0 Then

                            Dim cmdimp As DbCommand = Variaveis.ConexaoBancoDadosFireBird.CriarComando(Ds_Sql)

                            If total <= 0 Then
                                ' A new device gets its CODIGOSAT from Get_Max_Impressora_Firebird
                                ' for this company and establishment.
                                CodigoImpressora = Funcoes_Firebird.Get_Max_Impressora_Firebird(
                                                                Variaveis.Codigo_Empresa_Mivorio_Tributario,
                                                                rs_ecf.Fields("CD_FILIAL_MIVORIO").Value
                                                            )
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdimp, "@CODIGOSAT", _
                                                                                     CodigoImpressora, _
                                                                                     dt)

                            End If
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdimp, "@CODIGOEMPRESA", _
                                                                                Variaveis.Codigo_Empresa_Mivorio_Tributario, _
                                                                                dt)

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdimp, "@CODIGOESTAB", _
                                                                                rs_ecf.Fields("CD_FILIAL_MIVORIO").Value, _
                                                                                dt)


                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdimp, "@NUMEROSERIESAT", _
                                                                                rs_ecf.Fields("NR_SERIE").Value, _
                                                                                dt)


                            ' The header step later looks the device up by the same serial,
                            ' company and establishment to fill CODIGOSAT.
                            Call Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(cmdimp)


                        End If
                    End If


                    ' Outside web-service mode this value is replaced a few lines below by
                    ' Get_Chave_ECF_Firebird.
                    Variaveis.Codigo_Impressora = rs_ecf.Fields("CD_IMPRESSORA").Value

                    Variaveis.st_Status.Text = "Aguarde... Gerando Cabeçalho do Lançamento."
                    System.Windows.Forms.Application.DoEvents()

                    ' Origin key that ties every fiscal row of this sale together; e.g.
                    ' CD_LANCAMENTO 1234 gives QEMP_ECF_1234. A re-export of the same sale finds
                    ' the same header through it, so the header is updated rather than duplicated.
                    ' If the header query returned no row, the key keeps its initial value "0".
                    Ds_Chave_Lcto_Fis_Sai = "QEMP_ECF_" & rs_ecf.Fields("CD_LANCAMENTO").Value

                    ' With no IPI base, the whole VL_TOTAL is reported as OUTRASIPI. With an IPI
                    ' base, both IPI exempt and other stay 0.
                    If rs_ecf.Fields("VL_BASE_IPI").Value = 0 Then

                        ' Tt_Vl_Contabil_Sai becomes the header's OUTRASIPI, and only status 4
                        ' resets it. A status other than 2 and 4 still reports VL_TOTAL there:
                        ' status 3, total 50 and IPI base 0 give VALORCONTABIL 0 and OUTRASIPI 50.
                        Tt_Vl_Contabil_Sai = rs_ecf.Fields("VL_TOTAL").Value

                    Else

                        Vl_Isentas_Sai = 0

                    End If

                    ' Status 4 overrides that and zeroes both totals.
                    If rs_ecf.Fields("CD_STATUS").Value = 4 Then
                        Tt_Vl_Contabil_Sai = 0
                        Vl_Isentas_Sai = 0

                    End If

                    If X_Integracao_WebService = False Then

                        ' Variaveis.Codigo_Impressora is shared state. This method assigns it but
                        ' never reads it, so the value left here is what other code sees after the
                        ' call.
                        Variaveis.Codigo_Impressora = Funcoes_Firebird.Get_Chave_ECF_Firebird(
                                Variaveis.Codigo_Empresa_Mivorio_Tributario,
                                rs_ecf.Fields("CD_FILIAL_MIVORIO").Value, rs_ecf.Fields("NR_SERIE").Value)

                        ' The header is looked up by company and origin key; the result decides
                        ' insert or update.
                        Ds_Sql = "SELECT * FROM LCTOFISSAI WHERE CODIGOEMPRESA = " & _
                                  Variaveis.Codigo_Empresa_Mivorio_Tributario & " AND CHAVEORIGEM = @CHAVEORIGEM"


                        ' The origin key is bound as a parameter, while the company code is
                        ' concatenated into the SQL text.
                        Dim adp As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(Ds_Sql)
                        Call AdicionarParametroConsulta(adp, "@CHAVEORIGEM", Ds_Chave_Lcto_Fis_Sai)

                        Dim ds As New DataSet
                        adp.FillSchema(ds, SchemaType.Source, "LCTOFISSAI")
                        adp.Fill(ds, "LCTOFISSAI")
                        Dim dt As DataTable = ds.Tables("LCTOFISSAI")

                        If dt.Rows.Count <= 0 Then
                            ' The insert lists CHAVELCTOFISSAI; the update below does not, so an
                            ' existing header keeps its key.
                            Ds_Sql = "INSERT INTO LCTOFISSAI ( " & _
                                                        "CODIGOEMPRESA, " & _
                                                        "CHAVELCTOFISSAI, " & _
                                                        "CODIGOESTAB, " & _
                                                        "CODIGOPESSOA, " & _
                                                        "CONTRIBUINTE, " & _
                                                        "ACRESCIMOFINANCEIRO, " & _
                                                        "NUMERONF, " & _
                                                        "NUMERONFFINAL, " & _
                                                        "ESPECIENF, " & _
                                                        "SERIENF, " & _
                                                        "SUBSERIENF, " & _
                                                        "DATALCTOFIS, " & _
                                                        "VALORCONTABIL, " & _
                                                        "BASECALCULOIPI, " & _
                                                        "VALORIPI, " & _
                                                        "ISENTASIPI, " & _
                                                        "OUTRASIPI, " & _
                                                        "SIGLAESTADOORIGEM, " & _
                                                        "CODIGOHISTFIS, " & _
                                                        "COMPLHIST, " & _
                                                        "CODIGOTIPODCTOSINTEGRA, " & _
                                                        "CDMODELO, " & _
                                                        "VLRDESC, " & _
                                                        "VLRABATNTRIB, " & _
                                                        "VLRFRETE, " & _
                                                        "VLRSEGURO, " & _
                                                        "VLROUTRDESP, " & _
                                                        "EMITENTENF, " & _
                                                        "CHAVENFESAI, " & _
                                                        "CHAVENFESAIREF, " & _
                                                        "MODALIDADEFRETE, " & _
                                                        "INDPAGTO, " & _
                                                        "CDSITUACAO, " & _
                                                        "CANCELADA, " & _
                                                        "CONCILIADA, " & _
                                                        "ADICIONALISS, " & _
                                                        "CODIGOUSUARIO, " & _
                                                        "DATAHORALCTOFIS, " & _
                                                        "DATAPRESTACAOSERVICO, " & _
                                                        "CHAVEORIGEM, " & _
                                                        "ORIGEMDADO, " & _
                                                        "CODIGOREDUCAOZ, " & _
                                                        "CODIGOSAT, " & _
                                                        "FINALIDADEOPERACAO, " & _
                                                        "MEIOPAGAMENTO " & _
                                                        ")" & _
                                                  "VALUES " & _
                                                  "                 (" & _
                                                                "@CODIGOEMPRESA, " & _
                                                                "@CHAVELCTOFISSAI, " & _
                                                                "@CODIGOESTAB, " & _
                                                                "@CODIGOPESSOA, " & _
                                                                "@CONTRIBUINTE, " & _
                                                                "@ACRESCIMOFINANCEIRO, " & _
                                                                "@NUMERONF, " & _
                                                                "@NUMERONFFINAL, " & _
                                                                "@ESPECIENF, " & _
                                                                "@SERIENF, " & _
                                                                "@SUBSERIENF, " & _
                                                                "@DATALCTOFIS, " & _
                                                                "@VALORCONTABIL, " & _
                                                                "@BASECALCULOIPI, " & _
                                                                "@VALORIPI, " & _
                                                                "@ISENTASIPI, " & _
                                                                "@OUTRASIPI, " & _
                                                                "@SIGLAESTADOORIGEM, " & _
                                                                "@CODIGOHISTFIS, " & _
                                                                "@COMPLHIST, " & _
                                                                "@CODIGOTIPODCTOSINTEGRA, " & _
                                                                "@CDMODELO, " & _
                                                                "@VLRDESC, " & _
                                                                "@VLRABATNTRIB, " & _
                                                                "@VLRFRETE, " & _
                                                                "@VLRSEGURO, " & _
                                                                "@VLROUTRDESP, " & _
                                                                "@EMITENTENF, " & _
                                                                "@CHAVENFESAI, " & _
                                                                "@CHAVENFESAIREF, " & _
                                                                "@MODALIDADEFRETE, " & _
                                                                "@INDPAGTO, " & _
                                                                "@CDSITUACAO, " & _
                                                                "@CANCELADA, " & _
                                                                "@CONCILIADA, " & _
                                                                "@ADICIONALISS, " & _
                                                                "@CODIGOUSUARIO, " & _
                                                                "@DATAHORALCTOFIS, " & _
                                                                "@DATAPRESTACAOSERVICO, " & _
                                                                "@CHAVEORIGEM, " & _
                                                                "@ORIGEMDADO, " & _
                                                                "@CODIGOREDUCAOZ, " & _
                                                                "@CODIGOSAT, " & _
                                                                "@FINALIDADEOPERACAO, " & _
                                                                "@MEIOPAGAMENTO " & _
                                                              ")"
                        Else
                            ' The update is keyed by company and origin key, the same pair used
                            ' for the lookup.
                            Ds_Sql = "UPDATE LCTOFISSAI SET CODIGOEMPRESA = @CODIGOEMPRESA, " & _
                                                    "CODIGOESTAB = @CODIGOESTAB, " & _
                                                    "CODIGOPESSOA = @CODIGOPESSOA, " & _
                                                    "NUMERONF = @NUMERONF, " & _
                                                    "NUMERONFFINAL = @NUMERONFFINAL, " & _
                                                    "ESPECIENF = @ESPECIENF, " & _
                                                    "SERIENF = @SERIENF, " & _
                                                    "SUBSERIENF = @SUBSERIENF, " & _
                                                    "DATALCTOFIS = @DATALCTOFIS, " & _
                                                    "VALORCONTABIL = @VALORCONTABIL, " & _
                                                    "BASECALCULOIPI = @BASECALCULOIPI, " & _
                                                    "VALORIPI = @VALORIPI, " & _
                                                    "ISENTASIPI = @ISENTASIPI, " & _
                                                    "CONTRIBUINTE = @CONTRIBUINTE, " & _
                                                    "OUTRASIPI = @OUTRASIPI, " & _
                                                    "SIGLAESTADOORIGEM = @SIGLAESTADOORIGEM, " & _
                                                    "CODIGOHISTFIS = @CODIGOHISTFIS, " & _
                                                    "COMPLHIST = @COMPLHIST, " & _
                                                    "CODIGOTIPODCTOSINTEGRA = @CODIGOTIPODCTOSINTEGRA, " & _
                                                    "CDMODELO = @CDMODELO, " & _
                                                    "ACRESCIMOFINANCEIRO = @ACRESCIMOFINANCEIRO, " & _
                                                    "VLRDESC = @VLRDESC, " & _
                                                    "VLRABATNTRIB = @VLRABATNTRIB, " & _
                                                    "VLRFRETE = @VLRFRETE, " & _
                                                    "VLRSEGURO = @VLRSEGURO, " & _
                                                    "VLROUTRDESP = @VLROUTRDESP, " & _
                                                    "EMITENTENF = @EMITENTENF, " & _
                                                    "CHAVENFESAI = @CHAVENFESAI, " & _
                                                    "CHAVENFESAIREF = @CHAVENFESAIREF, " & _
                                                    "MODALIDADEFRETE = @MODALIDADEFRETE, " & _
                                                    "INDPAGTO = @INDPAGTO, " & _
                                                    "CDSITUACAO = @CDSITUACAO, " & _
                                                    "CANCELADA = @CANCELADA, " & _
                                                    "CONCILIADA = @CONCILIADA, " & _
                                                    "ADICIONALISS = @ADICIONALISS, " & _
                                                    "CODIGOUSUARIO = @CODIGOUSUARIO, " & _
                                                    "DATAHORALCTOFIS = @DATAHORALCTOFIS, " & _
                                                    "DATAPRESTACAOSERVICO = @DATAPRESTACAOSERVICO, " & _
                                                    "CHAVEORIGEM = @CHAVEORIGEM, " & _
                                                    "ORIGEMDADO = @ORIGEMDADO, " & _
                                                    "CODIGOREDUCAOZ = @CODIGOREDUCAOZ, " & _
                                                    "CODIGOSAT = @CODIGOSAT, " & _
                                                    "FINALIDADEOPERACAO = @FINALIDADEOPERACAO, " & _
                                                    "MEIOPAGAMENTO = @MEIOPAGAMENTO " & _
                                            "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CHAVEORIGEM = @CHAVEORIGEM "
                        End If

                        Dim cmdLctoFis As DbCommand = Variaveis.ConexaoBancoDadosFireBird.CriarComando(Ds_Sql)

                        ' A new header takes a fresh CHAVELCTOFISSAI from
                        ' Get_Max_Lcto_Fis_Sai_Firebird. An existing header keeps its key, read
                        ' back by origin key, and the UPDATE leaves CHAVELCTOFISSAI untouched. In
                        ' both cases the value lands in Cd_Chave_Lcto_Fis_Sai, which is later
                        ' written back to TBL_PDV.
                        If ds.Tables("LCTOFISSAI").Rows.Count <= 0 Then

                            ' The fresh key is drawn before the INSERT runs at the end of this
                            ' block, so no LCTOFISSAI row carries it until then. The later
                            ' sections read the key back by origin key only after that insert.
                            Cd_Chave_Lcto_Fis_Sai = Funcoes_Firebird.Get_Max_Lcto_Fis_Sai_Firebird(Variaveis.Codigo_Empresa_Mivorio_Tributario)

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@CHAVELCTOFISSAI", _
                                                                               Cd_Chave_Lcto_Fis_Sai, _
                                                                               dt)
                        Else

                            ' For an existing header, the key is read back by origin key through
                            ' Get_Chave_Lcto_Fis_Sai_Firebird instead of being taken from the
                            ' matched row already held in dt.
                            Cd_Chave_Lcto_Fis_Sai = Funcoes_Firebird.Get_Chave_Lcto_Fis_Sai_Firebird(Ds_Chave_Lcto_Fis_Sai, Variaveis.Codigo_Empresa_Mivorio_Tributario)
                        End If
                        ' A sale without a document number is exported as NF 0. The same number
                        ' fills both the initial and final NF.
                        Dim Ds_Numero_Documento As String = "0"
                        ' The IsDBNull test guards the assignment. A non-NULL NR_DOCUMENTO is
                        ' converted to text when it is assigned.
                        If Not IsDBNull(rs_ecf.Fields("NR_DOCUMENTO").Value) Then
                            Ds_Numero_Documento = rs_ecf.Fields("NR_DOCUMENTO").Value
                        End If
                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@CODIGOEMPRESA", _
                                                                           Variaveis.Codigo_Empresa_Mivorio_Tributario, _
                                                                           dt)


                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@CODIGOESTAB", _
                                                                           rs_ecf.Fields("CD_FILIAL_MIVORIO").Value, _
                                                                           dt)

                        ' A non-grouped export points the header at the sale's own customer. A
                        ' grouped export uses the empty locals above and producer flag False
                        ' instead.
                        If Not X_Agrupado Then


                            ' Get_Pessoa_Firebird receives the customer document, sequence,
                            ' country, state and producer flag from the header row. These are the
                            ' same kinds of fields the customer step used to find or create the
                            ' PESSOA row.
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@CODIGOPESSOA",
                                                                Funcoes_Firebird.Get_Pessoa_Firebird(
                                                                    rs_ecf.Fields("NR_CPFCNPJ_CLIENTE").Value,
                                                                    rs_ecf.Fields("NR_SEQUENCIAL").Value,
                                                                    rs_ecf.Fields("CD_PAIS_BACEN").Value,
                                                                    rs_ecf.Fields("DS_UF").Value,
                                                                    rs_ecf.Fields("X_PRODUTOR_RURAL").Value),
                                                                dt)
                        Else


                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@CODIGOPESSOA", _
                                                                Funcoes_Firebird.Get_Pessoa_Firebird(
                                                                                                    DS_CNPJ_CLIENTE,
                                                                                                    CD_SEQUENCIAL_CLIENTE,
                                                                                                    CD_PAIS_BACEN_CLIENTE,
                                                                                                    CD_UF_CLIENTE,
                                                                                                    False),
                                                                dt)

                        End If

                        'N° da NF Inicial
                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@NUMERONF", _
                                                                           Ds_Numero_Documento, _
                                                                           dt)

                        'N° da NF Final
                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@NUMERONFFINAL", _
                                                                           Ds_Numero_Documento, _
                                                                           dt)

                        'Especie NF
                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@ESPECIENF", _
                                                                           rs_ecf.Fields("DS_ESPECIE_NF").Value, _
                                                                           dt)

                        'Série NF
                        If Not IsDBNull(rs_ecf.Fields("DS_SERIE").Value) AndAlso _
                        Not String.IsNullOrEmpty(rs_ecf.Fields("DS_SERIE").Value) AndAlso Not String.IsNullOrWhiteSpace(rs_ecf.Fields("DS_SERIE").Value) Then
                            ' The series is cut to 3 characters; a missing or blank series is
                            ' stored as NULL.
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@SERIENF", _
                                                                                Strings.Left(rs_ecf.Fields("DS_SERIE").Value, 3), _
                                                                                dt)
                        Else
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@SERIENF", _
                                                                                      System.DBNull.Value, _
                                                                                      dt)

                        End If

                        'Sub-Série NF
                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@SUBSERIENF", _
                                                                           System.DBNull.Value, _
                                                                           dt)

                        ' Dates go out as day-month-year text with dashes. The emission date fills
                        ' both the fiscal date and the service date.
                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@DATALCTOFIS", _
                                                                          Format(CDate(rs_ecf.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"), _
                                                                          dt)

                        ' The entry timestamp is the server time, not the sale time.
                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@DATAHORALCTOFIS", _
                                                                          Variaveis.Dt_Servidor, _
                                                                          dt)

                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@DATAPRESTACAOSERVICO", _
                                                                          Format(CDate(rs_ecf.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"), _
                                                                          dt)


                        ' Only status 2 carries the sale amounts. Any other status writes 0 for
                        ' accounting value, IPI base and IPI, and is marked cancelled further
                        ' down.
                        If rs_ecf.Fields("CD_STATUS").Value = 2 Then

                            ' CDbl converts the field to Double. A NULL VL_TOTAL cannot be
                            ' converted, so the exception ends the export in the Catch block.
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@VALORCONTABIL", _
                                CDbl(rs_ecf.Fields("VL_TOTAL").Value),
                                dt)

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@BASECALCULOIPI", _
                                                                                CDbl(rs_ecf.Fields("VL_BASE_IPI").Value),
                                                                                dt)

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@VALORIPI", _
                                                CDbl(rs_ecf.Fields("VL_IPI").Value),
                                                dt)

                        Else

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@VALORCONTABIL", _
                                                            0,
                                                            dt)

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@BASECALCULOIPI", _
                                                                                0,
                                                                                dt)

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@VALORIPI", _
                                                0,
                                                dt)

                        End If

                        ' ISENTASIPI and OUTRASIPI are bound for every status from the strings set
                        ' above, outside the status-2 branch.
                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@ISENTASIPI",
                                                                    CDbl(Vl_Isentas_Sai),
                                                                    dt)

                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@OUTRASIPI",
                                                            CDbl(Tt_Vl_Contabil_Sai),
                                                            dt)


                        ' Only the exact text ISENTO marks a non-contributor; any other value
                        ' gives 1.
                        If rs_ecf.Fields("NR_IE_CLIENTE").Value = "ISENTO" Then

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@CONTRIBUINTE", _
                                                                        "0", _
                                                                        dt)
                        Else

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@CONTRIBUINTE", _
                                                                        "1", _
                                                                        dt)
                        End If

                        ' The origin state is cut to 2 characters here. Tax-substitution lines
                        ' reuse DS_UF_ORIGEM for SIGLAESTADO without cutting it.
                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@SIGLAESTADOORIGEM", _
                                                            Strings.Left(rs_ecf.Fields("DS_UF_ORIGEM").Value, 2), _
                                                            dt)

                        ' A blank history code goes out as NULL. The history complement is handled
                        ' the same way and cut to 150 characters.
                        If String.IsNullOrEmpty(rs_ecf.Fields("CD_CODIGO_HIST_FIS").Value) OrElse String.IsNullOrWhiteSpace(rs_ecf.Fields("CD_CODIGO_HIST_FIS").Value) OrElse rs_ecf.Fields("CD_CODIGO_HIST_FIS").Value = "" Then

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@CODIGOHISTFIS", _
                                                                                System.DBNull.Value, _
                                                                                dt)

                        Else

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@CODIGOHISTFIS", _
                                                                                rs_ecf.Fields("CD_CODIGO_HIST_FIS").Value, _
                                                                                dt)

                        End If

                        If String.IsNullOrEmpty(rs_ecf.Fields("DS_CODIGO_HIST_FIS").Value) OrElse String.IsNullOrWhiteSpace(rs_ecf.Fields("DS_CODIGO_HIST_FIS").Value) OrElse rs_ecf.Fields("DS_CODIGO_HIST_FIS").Value = "" Then
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@COMPLHIST", _
                                                                                System.DBNull.Value, _
                                                                                dt)
                        Else
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@COMPLHIST", _
                                                                                Left(rs_ecf.Fields("DS_CODIGO_HIST_FIS").Value, 150), _
                                                                                dt)
                        End If


                        ' CD_SINTEGRA fills both the Sintegra document type and the model code.
                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@CODIGOTIPODCTOSINTEGRA", _
                                                 rs_ecf.Fields("CD_SINTEGRA").Value, _
                                                 dt)

                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@CDMODELO", _
                                                    rs_ecf.Fields("CD_SINTEGRA").Value, _
                                                    dt)

                        ' The financial surcharge is fixed at 0 on insert and on update.
                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@ACRESCIMOFINANCEIRO", _
                                                                        0, _
                                                                        dt)
                        If rs_ecf.Fields("CD_STATUS").Value = 2 Then
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@VLRDESC", _
                                                                                     CDbl(rs_ecf.Fields("VL_DESCONTO").Value), _
                                                                                     dt)

                        Else
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@VLRDESC", _
                                                                                    0, _
                                                                                    dt)

                        End If

                        ' Non-taxed rebate, freight, insurance and other expenses are written from
                        ' the view for every status, unlike value, IPI and discount, which are 0
                        ' for a status other than 2.
                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@VLRABATNTRIB", _
                                                                        CDbl(rs_ecf.Fields("VL_ABTNAOTRIBUTADO").Value), _
                                                                        dt)


                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@VLRFRETE", _
                                                                      CDbl(rs_ecf.Fields("VL_FRETE").Value), _
                                                                      dt)

                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@VLRSEGURO", _
                                                                         CDbl(rs_ecf.Fields("VL_SEGURO").Value), _
                                                                         dt)

                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@VLROUTRDESP", _
                                                                        CDbl(rs_ecf.Fields("VL_OUTRAS").Value), _
                                                                        dt)


                        ' EMITENTENF is the fixed text P for every exported sale.
                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@EMITENTENF", _
                                                                        "P", _
                                                                        dt)

                        ' IsDBNull is tested first, and AndAlso short-circuits, so the string
                        ' checks never receive DBNull. The CFe prefix is removed and 44 characters
                        ' kept; e.g. CFe followed by 44 digits yields just the 44 digits.
                        If Not IsDBNull(rs_ecf.Fields("NR_CHAVE_NFE").Value) AndAlso Not String.IsNullOrEmpty(rs_ecf.Fields("NR_CHAVE_NFE").Value) AndAlso Not String.IsNullOrWhiteSpace(rs_ecf.Fields("NR_CHAVE_NFE").Value) Then
                            ' Replace uses a binary, case-sensitive match by default, so only the
                            ' exact prefix CFe is removed. Left then keeps at most 44 characters
                            ' of what remains.
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@CHAVENFESAI", _
                                                                                    Left(Replace(rs_ecf.Fields("NR_CHAVE_NFE").Value, "CFe", ""), 44), _
                                                                                dt)
                        Else
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@CHAVENFESAI", System.DBNull.Value, dt)

                        End If

                        ' The referenced key here and the reduction Z code below are written as
                        ' NULL for every sale.
                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@CHAVENFESAIREF", System.DBNull.Value, dt)

                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@MODALIDADEFRETE", _
                                                                        rs_ecf.Fields("CD_FRETE").Value, _
                                                                        dt)


                        ' Only the first character of CD_TIPO_PAGAMENTO is written.
                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@INDPAGTO", _
                                                                        Strings.Left(rs_ecf.Fields("CD_TIPO_PAGAMENTO").Value, 1), _
                                                                        dt)

                        ' Status 2 gives situation 0 and cancelled 0. Every other status gives
                        ' situation 2 and cancelled 1.
                        If rs_ecf.Fields("CD_STATUS").Value = 2 Then
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@CDSITUACAO", "0", dt)
                        Else

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@CDSITUACAO", "2", dt)

                        End If

                        If rs_ecf.Fields("CD_STATUS").Value = 2 Then
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@CANCELADA", "0", dt)
                        Else
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@CANCELADA", "1", dt)

                        End If

                        ' Written as 0 on insert and on update alike, so a re-export resets
                        ' CONCILIADA to 0.
                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@CONCILIADA", "0", dt)

                        ' Uses the same three checks as the series: NULL, empty and blank text all
                        ' give NULL. Any other value is cut to 50 characters.
                        If Not IsDBNull(rs_ecf.Fields("DS_ADICIONALISS").Value) AndAlso Not String.IsNullOrEmpty(rs_ecf.Fields("DS_ADICIONALISS").Value) AndAlso Not String.IsNullOrWhiteSpace(rs_ecf.Fields("DS_ADICIONALISS").Value) Then
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@ADICIONALISS", Strings.Left(rs_ecf.Fields("DS_ADICIONALISS").Value, 50), dt)
                        Else
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@ADICIONALISS", System.DBNull.Value, dt)
                        End If

                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@CODIGOREDUCAOZ", System.DBNull.Value, dt)

                        ' CODIGOUSUARIO is 0 here, as in the customer step.
                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@CODIGOUSUARIO", 0, dt)

                        ' The origin key is stored, so later runs and the detail sections of this
                        ' run can find this header again.
                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@CHAVEORIGEM", Ds_Chave_Lcto_Fis_Sai, dt)
                        ' ORIGEMDADO is the fixed value 3 on insert and on update.
                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@ORIGEMDADO", 3, dt)

                        ' CODIGOSAT is filled only for SAT receipts, looked up by serial, company
                        ' and establishment; any other model gets NULL.
                        If rs_ecf.Fields("CD_SINTEGRA").Value = CD_SINTEGRA_SAT Then
                            ' Get_CodigoSAT_Firebird takes the serial first, then the company and
                            ' the establishment. When no device existed, the device step above
                            ' wrote a row with those three values.
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@CODIGOSAT", Funcoes_Firebird.Get_CodigoSAT_Firebird(rs_ecf.Fields("NR_SERIE").Value,
                                                 Variaveis.Codigo_Empresa_Mivorio_Tributario, rs_ecf.Fields("CD_FILIAL_MIVORIO").Value), dt)
                        Else
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@CODIGOSAT", System.DBNull.Value, dt)

                        End If

                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@FINALIDADEOPERACAO", Funcoes.buscarClassificacaoEntidade(rs_ecf.Fields("CD_ENTIDADE").Value), dt)

                        ' A NULL payment form goes out as NULL.
                        If Not IsDBNull(rs_ecf.Fields("NR_FORMA_PAGAMENTO_NFE").Value) Then
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@MEIOPAGAMENTO",
                                                                                rs_ecf.Fields("NR_FORMA_PAGAMENTO_NFE").Value,
                                                                                dt)
                        Else
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFis, "@MEIOPAGAMENTO",
                                                                                System.DBNull.Value,
                                                                                dt)
                        End If

                        Call Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(cmdLctoFis)


                    End If

                End If
            End With

            Variaveis.st_Status.Text = "Aguarde... Pesquisando Totais por Natureza - CFOP."
            System.Windows.Forms.Application.DoEvents()

            Dim rs_cfop_ecf As New ADODB.Recordset
            Dim Ds_Cfop As String
            ' Declared outside the loop, but reassigned on every row before it is used.
            Dim Cd_Chave_Lcto_Fis_Sai_Cfop As Long
            ' These hold numbers as text. Each subtraction below is turned into a string in the
            ' current culture, for example 12.5 becomes 12,5 in a comma-decimal culture. The comma
            ' is replaced with a dot when the value is bound.
            Dim Vl_Isentas_Cfop As String = "0"
            Dim Vl_Outras_Cfop As String = "0"

            ' One LCTOFISSAICFOP row per CFOP and rate of the sale.
            With rs_cfop_ecf

                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Ds_Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_CFOP WHERE CD_LANCAMENTO = " & Cd_Lancamento
                .Open(Ds_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Ds_Sql = String.Empty

                ' An empty view writes no CFOP rows and leaves Prog_Cfop at 0 for the cancelled
                ' section.
                If .RecordCount > 0 Then

                    ' Prog is the row count of this view only. The cancelled section overwrites it
                    ' with its own count, while Prog_Cfop keeps counting.
                    Prog = .RecordCount
                    .MoveFirst()

                    Do While Not .EOF

                        ' Prog_Cfop is not reset before the cancelled section, so that section's
                        ' progress text continues this count.
                        Prog_Cfop += 1

                        Variaveis.st_Status.Text = "Aguarde... Pesquisando Totais por Natureza - CFOP " & Prog_Cfop & " de " & Prog & "."
                        System.Windows.Forms.Application.DoEvents()

                        ' X_SERVICO decides which tax base drives the exempt/other split. Below,
                        ' it also decides which tax values and which tax type go into the row.
                        If .Fields("X_SERVICO").Value = False Then

                            ' Split of the amount outside the tax base. If the base equals
                            ' VL_CONTABIL, both exempt and other are 0. Otherwise the difference
                            ' goes to exempt when CD_INTF_BASE_ICMS is 1, and to other for any
                            ' other value. E.g. contábil 100 and base 60 with flag 1 give exempt
                            ' 40 and other 0; with flag 0 they give exempt 0 and other 40.
                            If .Fields("VL_BASE_ICMS").Value = .Fields("VL_CONTABIL").Value Then
                                ' Every path through the two tests sets both values, so nothing is
                                ' carried over from the previous row.
                                Vl_Isentas_Cfop = 0
                                Vl_Outras_Cfop = 0
                            End If

                            If .Fields("VL_BASE_ICMS").Value <> .Fields("VL_CONTABIL").Value Then

                                If .Fields("CD_INTF_BASE_ICMS").Value = 1 Then
                                    Vl_Isentas_Cfop = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ICMS").Value
                                    Vl_Outras_Cfop = 0
                                Else
                                    Vl_Outras_Cfop = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ICMS").Value
                                    Vl_Isentas_Cfop = 0
                                End If
                            End If
                        Else

                            If .Fields("VL_BASE_ISS").Value = .Fields("VL_CONTABIL").Value Then
                                Vl_Isentas_Cfop = 0
                                Vl_Outras_Cfop = 0
                            End If

                            If .Fields("VL_BASE_ISS").Value <> .Fields("VL_CONTABIL").Value Then

                                ' Services use the ISS base for the same split, but still read the
                                ' ICMS flag CD_INTF_BASE_ICMS.
                                If .Fields("CD_INTF_BASE_ICMS").Value = 1 Then
                                    Vl_Isentas_Cfop = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ISS").Value
                                    Vl_Outras_Cfop = 0
                                Else
                                    Vl_Outras_Cfop = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ISS").Value
                                    Vl_Isentas_Cfop = 0
                                End If
                            End If

                        End If

                        ' The CFOP code is the view's CFOP without dots plus an accounting suffix.
                        ' The suffix is the payment-form extension when present; otherwise the
                        ' cash extension for payment type 0, or the general extension for types 1
                        ' and 2. Any other type gets no suffix. Spaces are then removed; e.g.
                        ' 5.933 with suffix 01 becomes 593301. The same composition is repeated in
                        ' every section and must stay identical, so that CFOP totals, item lines,
                        ' PIS/COFINS and tax-substitution lines carry the same code.
                        Ds_Cfop = Replace(.Fields("DS_CFOP").Value, ".", "")


                        ' A non-NULL payment-form extension wins even when it is empty text. In
                        ' that case no suffix is added and the payment type is not consulted, so
                        ' CFOP 5.102 with an empty extension gives 5102.
                        If Not IsDBNull(.Fields("DS_EXTENSAO_CONTABIL_FR_PGTO").Value) Then
                            Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL_FR_PGTO").Value
                        ElseIf .Fields("CD_TIPO_PAGAMENTO").Value = 0 Then
                            Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                        ElseIf .Fields("CD_TIPO_PAGAMENTO").Value = 1 Then
                            Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL").Value
                        ElseIf .Fields("CD_TIPO_PAGAMENTO").Value = 2 Then
                            Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL").Value
                        End If


                        ' Spaces are removed after the suffix is added, so a suffix such as " 01"
                        ' still produces a code without spaces.
                        Ds_Cfop = Replace(Ds_Cfop, " ", "")


                        If X_Integracao_WebService = False Then

                            ' The header key is read back by origin key for every row. This
                            ' section therefore depends on the header having been written first.
                            Cd_Chave_Lcto_Fis_Sai_Cfop = Funcoes_Firebird.Get_Chave_Lcto_Fis_Sai_Firebird(Ds_Chave_Lcto_Fis_Sai, _
                                                        Variaveis.Codigo_Empresa_Mivorio_Tributario)

                            ' A row is matched on company, header key, composed CFOP and the ICMS
                            ' rate with two decimals. A second rate for the same CFOP therefore
                            ' makes a separate row.
                            Ds_Sql = "SELECT * FROM LCTOFISSAICFOP WHERE CODIGOEMPRESA = " & Variaveis.Codigo_Empresa_Mivorio_Tributario & _
                                        " AND CHAVELCTOFISSAI = " & Cd_Chave_Lcto_Fis_Sai_Cfop & " AND CODIGOCFOP = @CODIGOCFOP" & _
                                        " AND ALIQIMPOSTO = " & Replace(Format(CDbl(.Fields("AL_ICMS").Value), "0.00"), ",", ".")


                            ' The header key and the rate are concatenated into the SQL text. The
                            ' rate's comma is replaced because 18,00 would not read as a single
                            ' number inside the statement.
                            Dim adp As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(Ds_Sql)
                            Call AdicionarParametroConsulta(adp, "@CODIGOCFOP", Ds_Cfop)

                            Dim ds As New DataSet
                            adp.FillSchema(ds, SchemaType.Source, "LCTOFISSAICFOP")
                            adp.Fill(ds, "LCTOFISSAICFOP")
                            Dim dt As DataTable = ds.Tables("LCTOFISSAICFOP")

                            Dim total As Long = dt.Rows.Count

                            If total <= 0 Then


                                ' The column list and the VALUES list must stay in the same order.
                                ' The values themselves are bound by parameter name.
                                Ds_Sql = "INSERT INTO LCTOFISSAICFOP ( " & _
                                                            "CODIGOEMPRESA, " & _
                                                            "CHAVELCTOFISSAI, " & _
                                                            "CODIGOCFOP, " & _
                                                            "ALIQIMPOSTO, " & _
                                                            "TIPOIMPOSTO, " & _
                                                            "DATALCTOFIS, " & _
                                                            "CODIGOESTAB, " & _
                                                            "VALORCONTABILIMPOSTO, " & _
                                                            "BASECALCULOIMPOSTO, " & _
                                                            "VALORIMPOSTO, " & _
                                                            "ISENTASIMPOSTO, " & _
                                                            "OUTRASIMPOSTO, " & _
                                                            "VALOREXVALORADICIONAL, " & _
                                                            "CODIGOTABCTBFIS" & _
                                                            ")" & _
                                                      "VALUES " & _
                                                      "                     (" & _
                                                                    "@CODIGOEMPRESA, " & _
                                                            "@CHAVELCTOFISSAI, " & _
                                                            "@CODIGOCFOP, " & _
                                                            "@ALIQIMPOSTO, " & _
                                                            "@TIPOIMPOSTO, " & _
                                                            "@DATALCTOFIS, " & _
                                                            "@CODIGOESTAB, " & _
                                                            "@VALORCONTABILIMPOSTO, " & _
                                                            "@BASECALCULOIMPOSTO, " & _
                                                            "@VALORIMPOSTO, " & _
                                                            "@ISENTASIMPOSTO, " & _
                                                            "@OUTRASIMPOSTO, " & _
                                                            "@VALOREXVALORADICIONAL, " & _
                                                            "@CODIGOTABCTBFIS" & _
                                                                  ")"
                            Else
                                ' The update is keyed by company, header key, CFOP and rate, and
                                ' rewrites those same values.
                                Ds_Sql = "UPDATE LCTOFISSAICFOP SET CODIGOEMPRESA = @CODIGOEMPRESA " & _
                                                                    ", CHAVELCTOFISSAI = @CHAVELCTOFISSAI" & _
                                                                    ", CODIGOCFOP = @CODIGOCFOP" & _
                                                                    ", ALIQIMPOSTO = @ALIQIMPOSTO" & _
                                                                    ", TIPOIMPOSTO = @TIPOIMPOSTO" & _
                                                                    ", DATALCTOFIS = @DATALCTOFIS" & _
                                                                    ", CODIGOESTAB = @CODIGOESTAB" & _
                                                                    ", VALORCONTABILIMPOSTO = @VALORCONTABILIMPOSTO" & _
                                                                    ", BASECALCULOIMPOSTO = @BASECALCULOIMPOSTO" & _
                                                                    ", VALORIMPOSTO = @VALORIMPOSTO" & _
                                                                    ", ISENTASIMPOSTO = @ISENTASIMPOSTO" & _
                                                                    ", OUTRASIMPOSTO = @OUTRASIMPOSTO" & _
                                                                    ", CODIGOTABCTBFIS = @CODIGOTABCTBFIS" & _
                                                                    ", VALOREXVALORADICIONAL = @VALOREXVALORADICIONAL " & _
                                                           "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CHAVELCTOFISSAI = @CHAVELCTOFISSAI AND CODIGOCFOP = @CODIGOCFOP AND ALIQIMPOSTO = @ALIQIMPOSTO"
                            End If


                            Dim cmdLctoFisSai As DbCommand = Variaveis.ConexaoBancoDadosFireBird.CriarComando(Ds_Sql)

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@CHAVELCTOFISSAI",
                                                                                Cd_Chave_Lcto_Fis_Sai_Cfop,
                                                                                dt)

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@CODIGOCFOP",
                                                                                Ds_Cfop,
                                                                                dt)

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@CODIGOEMPRESA",
                                                                                Variaveis.Codigo_Empresa_Mivorio_Tributario,
                                                                                dt)

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@CHAVELCTOFISSAI",
                                                                                Cd_Chave_Lcto_Fis_Sai_Cfop,
                                                                                dt)

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@CODIGOCFOP",
                                                                                Ds_Cfop,
                                                                                dt)

                            ' Goods use TIPOIMPOSTO 1 with ICMS values. Services use 3 for CFOP
                            ' 5.933 and 2 otherwise, with ISS values. The test uses the view's
                            ' CFOP with its dot, before composition.
                            If .Fields("X_SERVICO").Value = False Then

                                ' TIPOIMPOSTO is bound as text: "1", "2" or "3".
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@TIPOIMPOSTO",
                                                                                    "1",
                                                                                    dt)

                                ' Decimals are formatted with two places and any comma replaced by
                                ' a dot. In a comma-decimal culture 12.5 becomes 12,50 and then
                                ' 12.50.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@ALIQIMPOSTO",
                                                                                    Replace(Format(CDbl(.Fields("AL_ICMS").Value), "0.00"), ",", "."),
                                                                                    dt)
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@BASECALCULOIMPOSTO",
                                                                                        Replace(Format(CDbl(.Fields("VL_BASE_ICMS").Value),
                                                                                        "0.00"), ",", "."),
                                                                                    dt)
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@VALORIMPOSTO",
                                                                            Replace(Format(CDbl(.Fields("VL_ICMS").Value),
                                                                            "0.00"), ",", "."),
                                                                            dt)
                            Else

                                ' The test compares the view's DS_CFOP as text, with its dot. A
                                ' CFOP delivered as 5933 without a dot would not match and would
                                ' get type 2.
                                If .Fields("DS_CFOP").Value = "5.933" Then
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@TIPOIMPOSTO",
                                                                                        "3",
                                                                                        dt)
                                Else
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@TIPOIMPOSTO",
                                                                                        "2",
                                                                                        dt)
                                End If

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@ALIQIMPOSTO",
                                                                Replace(Format(CDbl(.Fields("AL_ISS").Value),
                                                                "0.00"), ",", "."),
                                                                dt)
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@BASECALCULOIMPOSTO",
                                                                        Replace(Format(CDbl(.Fields("VL_BASE_ISS").Value),
                                                                        "0.00"), ",", "."),
                                                                    dt)
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@VALORIMPOSTO",
                                                                Replace(Format(CDbl(.Fields("VL_ISS").Value),
                                                                "0.00"), ",", "."),
                                                                dt)
                            End If

                            ' The date is DT_EMISSAO of this CFOP row, not of the header.
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@DATALCTOFIS",
                                                                Format(CDate(.Fields("DT_EMISSAO").Value),
                                                                "dd-MM-yyyy"),
                                                                dt)

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@CODIGOESTAB",
                                                                .Fields("CD_FILIAL_MIVORIO").Value,
                                                                dt)

                            ' The accounting value is the full VL_CONTABIL with two decimals.
                            ' Exempt and other above are computed against this same value.
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@VALORCONTABILIMPOSTO",
                                                            Replace(Format(CDbl(.Fields("VL_CONTABIL").Value),
                                                            "0.00"), ",", "."),
                                                            dt)

                            ' Exempt and other are the strings computed above. Only the comma is
                            ' replaced; they are not rounded to two decimals.
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@ISENTASIMPOSTO",
                                                Replace(Vl_Isentas_Cfop, ",", "."),
                                                dt)

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@OUTRASIMPOSTO",
                            Replace(Vl_Outras_Cfop, ",", "."),
                                                dt)

                            ' VALOREXVALORADICIONAL is the fixed text "0".
                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@VALOREXVALORADICIONAL",
                                                            "0",
                                                            dt)

                            ' Accounting table: the view's CD_TABELA_CONTABIL comes first.
                            ' Otherwise the value from Get_CFOP_Firebird is used, except that
                            ' "9999999" is written as NULL.
                            If Not IsDBNull(.Fields("CD_TABELA_CONTABIL").Value) Then

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@CODIGOTABCTBFIS",
                                                                .Fields("CD_TABELA_CONTABIL").Value,
                                                                dt)
                            ElseIf Funcoes_Firebird.Get_CFOP_Firebird(Variaveis.Codigo_Empresa_Mivorio_Tributario,
                                                .Fields("CD_FILIAL_MIVORIO").Value,
                                                Ds_Cfop) = "9999999" Then

                                ' When its result is not 9999999, Get_CFOP_Firebird runs twice:
                                ' once in the ElseIf test and again in the call below to supply
                                ' the value.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@CODIGOTABCTBFIS",
                                                                System.DBNull.Value,
                                                                dt)

                            Else
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@CODIGOTABCTBFIS",
                                Funcoes_Firebird.Get_CFOP_Firebird(Variaveis.Codigo_Empresa_Mivorio_Tributario,
                                                .Fields("CD_FILIAL_MIVORIO").Value,
                                                Ds_Cfop),
                                                dt)

                            End If

                            Call Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(cmdLctoFisSai)


                        End If

                        ' MoveNext sits outside the web-service check, so the loop advances in
                        ' both modes.
                        .MoveNext()

                    Loop

                End If

                ' Closed before the cancelled section opens its own recordset. Only Rs_Select and
                ' rs_ecf stay open past this point.
                .Close()
                rs_cfop_ecf = Nothing

            End With

            Variaveis.st_Status.Text = "Aguarde... Pesquisando Totais por Natureza - CFOP - Cancelados."
            System.Windows.Forms.Application.DoEvents()

            'CFOP Canceladas
            Dim rs_cfop_ecf_cancelado As New ADODB.Recordset

            ' Cancelled CFOP rows are written with rate 0.00 and every amount 0. Because the rate
            ' is part of the match, they never merge with a taxed row of the same CFOP and a
            ' non-zero rate. They keep the CFOP code, tax type, date and establishment of the view
            ' row.
            With rs_cfop_ecf_cancelado
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' The cancelled view is filtered by CD_LANCAMENTO with the same Cd_Lancamento as
                ' the CFOP view.
                Ds_Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_CFOP_CANCELADOS WHERE CD_LANCAMENTO = " & Cd_Lancamento
                .Open(Ds_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Ds_Sql = String.Empty


                If .RecordCount > 0 Then

                    Prog = .RecordCount
                    .MoveFirst()

                    Do While Not .EOF

                        ' Continues from the value left by the CFOP section. For example, 3 taxed
                        ' rows and 2 cancelled rows make the cancelled progress read 4 de 2, then
                        ' 5 de 2.
                        Prog_Cfop += 1

                        Variaveis.st_Status.Text = "Aguarde... Pesquisando Totais por Natureza - CFOP " & Prog_Cfop & " de " & Prog & "."
                        System.Windows.Forms.Application.DoEvents()

                        ' This is the same CFOP composition as above. The code has to come out
                        ' identical so that a cancelled row sits under the same CODIGOCFOP as the
                        ' taxed rows of that CFOP.
                        Ds_Cfop = Replace(.Fields("DS_CFOP").Value, ".", "")


                        If Not IsDBNull(.Fields("DS_EXTENSAO_CONTABIL_FR_PGTO").Value) Then
                            Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL_FR_PGTO").Value
                        ElseIf .Fields("CD_TIPO_PAGAMENTO").Value = 0 Then
                            Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                        ElseIf .Fields("CD_TIPO_PAGAMENTO").Value = 1 Then
                            Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL").Value
                        ElseIf .Fields("CD_TIPO_PAGAMENTO").Value = 2 Then
                            Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL").Value
                        End If


                        Ds_Cfop = Replace(Ds_Cfop, " ", "")

                        If X_Integracao_WebService = False Then

                            ' Same header key lookup by origin key as in the CFOP section above.
                            Dim Cd_Chave_Lcto_Fis_Sai_Cfop_C As Long = Funcoes_Firebird.Get_Chave_Lcto_Fis_Sai_Firebird(Ds_Chave_Lcto_Fis_Sai, _
                                                        Variaveis.Codigo_Empresa_Mivorio_Tributario)

                            ' The lookup uses rate 0.00 to match how cancelled rows are written
                            ' below.
                            Ds_Sql = "SELECT * FROM LCTOFISSAICFOP WHERE CODIGOEMPRESA = " & Variaveis.Codigo_Empresa_Mivorio_Tributario & _
                                        " AND CHAVELCTOFISSAI = " & Cd_Chave_Lcto_Fis_Sai_Cfop_C & " AND CODIGOCFOP = @CODIGOCFOP" & _
                                        " AND ALIQIMPOSTO = " & Replace(Format(0.0, "0.00"), ",", ".")


                            ' Rate 0.00 is written into the SQL text, so the lookup finds only the
                            ' zero-rate row of this CFOP.
                            Dim adp As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(Ds_Sql)
                            Call AdicionarParametroConsulta(adp, "@CODIGOCFOP", Ds_Cfop)

                            Dim ds As New DataSet
                            adp.FillSchema(ds, SchemaType.Source, "LCTOFISSAICFOP")
                            adp.Fill(ds, "LCTOFISSAICFOP")
                            Dim dt As DataTable = ds.Tables("LCTOFISSAICFOP")

                            Dim total As Long = dt.Rows.Count

                            If total <= 0 Then


                                Ds_Sql = "INSERT INTO LCTOFISSAICFOP ( " & _
                                                            "CODIGOEMPRESA, " & _
                                                            "CHAVELCTOFISSAI, " & _
                                                            "CODIGOCFOP, " & _
                                                            "ALIQIMPOSTO, " & _
                                                            "TIPOIMPOSTO, " & _
                                                            "DATALCTOFIS, " & _
                                                            "CODIGOESTAB, " & _
                                                            "VALORCONTABILIMPOSTO, " & _
                                                            "BASECALCULOIMPOSTO, " & _
                                                            "VALORIMPOSTO, " & _
                                                            "ISENTASIMPOSTO, " & _
                                                            "OUTRASIMPOSTO, " & _
                                                            "VALOREXVALORADICIONAL, " & _
                                                            "CODIGOTABCTBFIS" & _
                                                            ")" & _
                                                      "VALUES " & _
                                                      "                     (" & _
                                                                    "@CODIGOEMPRESA, " & _
                                                            "@CHAVELCTOFISSAI, " & _
                                                            "@CODIGOCFOP, " & _
                                                            "@ALIQIMPOSTO, " & _
                                                            "@TIPOIMPOSTO, " & _
                                                            "@DATALCTOFIS, " & _
                                                            "@CODIGOESTAB, " & _
                                                            "@VALORCONTABILIMPOSTO, " & _
                                                            "@BASECALCULOIMPOSTO, " & _
                                                            "@VALORIMPOSTO, " & _
                                                            "@ISENTASIMPOSTO, " & _
                                                            "@OUTRASIMPOSTO, " & _
                                                            "@VALOREXVALORADICIONAL, " & _
                                                            "@CODIGOTABCTBFIS" & _
                                                                  ")"
                            Else
                                Ds_Sql = "UPDATE LCTOFISSAICFOP SET CODIGOEMPRESA = @CODIGOEMPRESA " & _
                                                                    ", CHAVELCTOFISSAI = @CHAVELCTOFISSAI" & _
                                                                    ", CODIGOCFOP = @CODIGOCFOP" & _
                                                                    ", ALIQIMPOSTO = @ALIQIMPOSTO" & _
                                                                    ", TIPOIMPOSTO = @TIPOIMPOSTO" & _
                                                                    ", DATALCTOFIS = @DATALCTOFIS" & _
                                                                    ", CODIGOESTAB = @CODIGOESTAB" & _
                                                                    ", VALORCONTABILIMPOSTO = @VALORCONTABILIMPOSTO" & _
                                                                    ", BASECALCULOIMPOSTO = @BASECALCULOIMPOSTO" & _
                                                                    ", VALORIMPOSTO = @VALORIMPOSTO" & _
                                                                    ", ISENTASIMPOSTO = @ISENTASIMPOSTO" & _
                                                                    ", OUTRASIMPOSTO = @OUTRASIMPOSTO" & _
                                                                    ", CODIGOTABCTBFIS = @CODIGOTABCTBFIS" & _
                                                                    ", VALOREXVALORADICIONAL = @VALOREXVALORADICIONAL " & _
                                                           "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CHAVELCTOFISSAI = @CHAVELCTOFISSAI AND CODIGOCFOP = @CODIGOCFOP AND ALIQIMPOSTO = @ALIQIMPOSTO"
                            End If


                            Dim cmdLctoFisSai As DbCommand = Variaveis.ConexaoBancoDadosFireBird.CriarComando(Ds_Sql)

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@CHAVELCTOFISSAI",
                                                                                Cd_Chave_Lcto_Fis_Sai_Cfop_C,
                                                                                dt)

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@CODIGOCFOP",
                                                                                Ds_Cfop,
                                                                                dt)

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@CODIGOEMPRESA",
                                                                                Variaveis.Codigo_Empresa_Mivorio_Tributario,
                                                                                dt)

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@CHAVELCTOFISSAI",
                                                                                Cd_Chave_Lcto_Fis_Sai_Cfop_C,
                                                                                dt)

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@CODIGOCFOP",
                                                                                Ds_Cfop,
                                                                                dt)

                            ' Here only TIPOIMPOSTO depends on the row; the rate and every amount
                            ' are zero on both branches.
                            If .Fields("X_SERVICO").Value = False Then

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@TIPOIMPOSTO",
                                                                                    "1",
                                                                                    dt)

                                ' Format(0.0, "0.00") yields 0.00 or 0,00 depending on culture,
                                ' and the Replace makes it 0.00 either way.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@ALIQIMPOSTO",
                                                                                    Replace(Format(0.0, "0.00"), ",", "."),
                                                                                    dt)
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@BASECALCULOIMPOSTO",
                                                                                        Replace(Format(0.0,
                                                                                        "0.00"), ",", "."),
                                                                                    dt)
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@VALORIMPOSTO",
                                                                            Replace(Format(0.0,
                                                                            "0.00"), ",", "."),
                                                                            dt)
                            Else


                                If .Fields("DS_CFOP").Value = "5.933" Then
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@TIPOIMPOSTO",
                                                                                        "3",
                                                                                        dt)
                                Else
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@TIPOIMPOSTO",
                                                                                        "2",
                                                                                        dt)
                                End If


                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@ALIQIMPOSTO",
                                                                Replace(Format(0.0,
                                                                "0.00"), ",", "."),
                                                                dt)
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@BASECALCULOIMPOSTO",
                                                                        Replace(Format(0.0,
                                                                        "0.00"), ",", "."),
                                                                    dt)
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@VALORIMPOSTO",
                                                                Replace(Format(0.0,
                                                                "0.00"), ",", "."),
                                                                dt)
                            End If


                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@DATALCTOFIS",
                                                                Format(CDate(.Fields("DT_EMISSAO").Value),
                                                                "dd-MM-yyyy"),
                                                                dt)

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@CODIGOESTAB",
                                                                .Fields("CD_FILIAL_MIVORIO").Value,
                                                                dt)

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@VALORCONTABILIMPOSTO",
                                                        Replace(Format(0.0,
                                                            "0.00"), ",", "."),
                                                            dt)

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@ISENTASIMPOSTO",
                                                Replace(Format(0.0,
                            "0.00"), ",", "."),
                                                dt)

                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@OUTRASIMPOSTO",
                            Replace(Format(0.0,
                                "0.00"), ",", "."),
                                                dt)


                            Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@VALOREXVALORADICIONAL",
                                                            "0",
                                                            dt)

                            ' Same accounting-table rule as in the CFOP section above.
                            If Not IsDBNull(.Fields("CD_TABELA_CONTABIL").Value) Then

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@CODIGOTABCTBFIS",
                                                                .Fields("CD_TABELA_CONTABIL").Value,
                                                                dt)
                            ElseIf Funcoes_Firebird.Get_CFOP_Firebird(Variaveis.Codigo_Empresa_Mivorio_Tributario,
                                                .Fields("CD_FILIAL_MIVORIO").Value,
                                                Ds_Cfop) = "9999999" Then

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@CODIGOTABCTBFIS",
                                                                System.DBNull.Value,
                                                                dt)

                            Else
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSai, "@CODIGOTABCTBFIS",
                                Funcoes_Firebird.Get_CFOP_Firebird(Variaveis.Codigo_Empresa_Mivorio_Tributario,
                                                .Fields("CD_FILIAL_MIVORIO").Value,
                                                Ds_Cfop),
                                                dt)

                            End If

                            Call Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(cmdLctoFisSai)


                        End If

                        .MoveNext()

                    Loop

                End If

                .Close()
                rs_cfop_ecf_cancelado = Nothing

            End With

            Variaveis.st_Status.Text = "Aguarde... Pesquisando Detalhamento Itens."
            System.Windows.Forms.Application.DoEvents()

            Dim rsLctoFisSaiProd As ADODB.Recordset = New ADODB.Recordset

            ' tt_vl_isentas and tt_vl_outras hold each item's ICMS exempt and other. The split
            ' below resets them on every row, before SubGrupo may add the ISS base.
            Dim tt_vl_isentas = "0"
            Dim tt_vl_outras = "0"

            ' vl_contabil_saida_min feeds the item's OUTRASIPI and vl_contabil_saida_nf its
            ' ISENTASIPI. The latter is set to 0 on both branches below.
            Dim vl_contabil_saida_min = "0"
            Dim vl_contabil_saida_nf = "0"

            ' Item lines, one per view row in CD_MATERIAL order. SEQ is the 1-based position in
            ' that order.
            If rs_Select.Fields("X_WEBSERVICE_SAIDA_ITENS").Value = True Then

                With rsLctoFisSaiProd

                    .ActiveConnection = Variaveis.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' ORDER BY CD_MATERIAL fixes the row order, and with it which item gets which
                    ' SEQ. SQL gives no row order without it, so SEQ numbers could move between
                    ' lines across re-exports.
                    Ds_Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_ITENS " & _
                             "WHERE CD_LANCAMENTO = " & Cd_Lancamento & " ORDER BY CD_MATERIAL"


                    .Open(Ds_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    Ds_Sql = String.Empty

                    If .RecordCount > 0 Then

                        Prog = .RecordCount
                        .MoveFirst()

                        ' Set after the first row, so the old lines of this header are deleted
                        ' once per run.
                        Dim removeu As Boolean = False

                        Do While Not .EOF

                            ' Incremented before the web-service check, so in web-service mode it
                            ' still counts rows for the progress text.
                            Prog_Material += 1

                            Variaveis.st_Status.Text = "Aguarde... Gerando Detalhamento Itens " & Prog_Material & " de " & Prog & "."
                            System.Windows.Forms.Application.DoEvents()

                            If .Fields("X_SERVICO").Value = False Then

                                ' This is the same split as the CFOP section, applied per item:
                                ' contábil 50 with ICMS base 50 gives exempt 0 and other 0.
                                If .Fields("VL_BASE_ICMS").Value = .Fields("VL_CONTABIL").Value Then
                                    tt_vl_isentas = 0
                                    tt_vl_outras = 0
                                End If

                                If .Fields("VL_BASE_ICMS").Value <> .Fields("VL_CONTABIL").Value Then

                                    If .Fields("CD_INTF_BASE_ICMS").Value = 1 Then
                                        tt_vl_isentas = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ICMS").Value
                                        tt_vl_outras = 0
                                    Else
                                        tt_vl_outras = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ICMS").Value
                                        tt_vl_isentas = 0
                                    End If
                                End If
                            Else

                                If .Fields("VL_BASE_ISS").Value = .Fields("VL_CONTABIL").Value Then
                                    tt_vl_isentas = 0
                                    tt_vl_outras = 0
                                End If

                                If .Fields("VL_BASE_ISS").Value <> .Fields("VL_CONTABIL").Value Then

                                    If .Fields("CD_INTF_BASE_ICMS").Value = 1 Then
                                        tt_vl_isentas = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ISS").Value
                                        tt_vl_outras = 0
                                    Else
                                        tt_vl_outras = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ISS").Value
                                        tt_vl_isentas = 0
                                    End If
                                End If

                            End If

                            ' Without an IPI base, the full VL_CONTABIL goes to OUTRASIPI. With an
                            ' IPI base, both IPI exempt and other are 0.
                            If .Fields("VL_BASE_IPI").Value = 0 Then

                                ' The item's VL_CONTABIL goes to OUTRASIPI, whereas the header
                                ' uses VL_TOTAL for the same column.
                                vl_contabil_saida_min = .Fields("VL_CONTABIL").Value
                                vl_contabil_saida_nf = 0

                            Else

                                vl_contabil_saida_nf = 0
                                vl_contabil_saida_min = 0

                            End If

                            ' This is the same composition as in the CFOP section, so an item
                            ' line's CODIGOCFOP equals the matching LCTOFISSAICFOP code.
                            Ds_Cfop = Replace(.Fields("DS_CFOP").Value, ".", "")


                            If Not IsDBNull(.Fields("DS_EXTENSAO_CONTABIL_FR_PGTO").Value) Then
                                Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL_FR_PGTO").Value
                            ElseIf .Fields("CD_TIPO_PAGAMENTO").Value = 0 Then
                                Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                            ElseIf .Fields("CD_TIPO_PAGAMENTO").Value = 1 Then
                                Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL").Value
                            ElseIf .Fields("CD_TIPO_PAGAMENTO").Value = 2 Then
                                Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL").Value
                            End If


                            Ds_Cfop = Replace(Ds_Cfop, " ", "")

                            If X_Integracao_WebService = False Then


                                ' The same key for every row of this sale, read back by origin
                                ' key.
                                Dim Cd_Chave_Lcto_Fis_Sai_Prod As Long = Funcoes_Firebird.Get_Chave_Lcto_Fis_Sai_Firebird(Ds_Chave_Lcto_Fis_Sai, _
                                                            Variaveis.Codigo_Empresa_Mivorio_Tributario)


                                ' All existing lines of this header are deleted before the first
                                ' new line is written, so a re-export replaces the line set
                                ' instead of merging with it. After the delete, the SEQ lookup
                                ' below finds no row and the line is inserted. When the sale has
                                ' no item rows this block never runs, and lines from an earlier
                                ' export of the same key remain.
                                If removeu = False Then

                                    ' Unlike the other writes, the delete binds its two parameters
                                    ' with Nothing in place of a DataTable.
                                    Ds_Sql = "DELETE FROM LCTOFISSAIPRODUTO WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CHAVELCTOFISSAI = @CHAVELCTOFISSAI"
                                    Dim cmd As DbCommand = Variaveis.ConexaoBancoDadosFireBird.CriarComando(Ds_Sql)
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmd, "@CODIGOEMPRESA", _
                                                                       Variaveis.Codigo_Empresa_Mivorio_Tributario, _
                                                                       Nothing)
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmd, "@CHAVELCTOFISSAI", _
                                                                       Cd_Chave_Lcto_Fis_Sai_Prod, _
                                                                       Nothing)
                                    ' Deletes every line of this header, not just the SEQ values
                                    ' about to be rewritten. A run with fewer items than before
                                    ' therefore leaves no stale higher SEQ here, unlike the
                                    ' PIS/COFINS section.
                                    Call Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(cmd)

                                    removeu = True

                                End If

                                ' Matched by company, header key and the item position
                                ' Prog_Material.
                                Ds_Sql = "SELECT * FROM LCTOFISSAIPRODUTO WHERE CODIGOEMPRESA = " & Variaveis.Codigo_Empresa_Mivorio_Tributario & _
                                            " AND CHAVELCTOFISSAI = " & Cd_Chave_Lcto_Fis_Sai_Prod & " AND SEQ = " & Prog_Material

                                ' This SELECT has no parameters: the company, the header key and
                                ' SEQ are all concatenated into the text.
                                Dim adp As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(Ds_Sql)

                                Dim ds As New DataSet
                                adp.FillSchema(ds, SchemaType.Source, "LCTOFISSAIPRODUTO")
                                adp.Fill(ds, "LCTOFISSAIPRODUTO")
                                Dim dt As DataTable = ds.Tables("LCTOFISSAIPRODUTO")

                                Dim total As Long = dt.Rows.Count

                                If total <= 0 Then


                                    ' Every @ name listed here needs a matching AdicionarParametro
                                    ' call below.
                                    Ds_Sql = "INSERT INTO LCTOFISSAIPRODUTO ( " & _
                                                                "CODIGOEMPRESA, " & _
                                                                "CHAVELCTOFISSAI, " & _
                                                                "SEQ, " & _
                                                                "CODIGOESTAB, " & _
                                                                "DATALCTOFIS, " & _
                                                                "CODIGOPRODUTO, " & _
                                                                "CODIGOCFOP, " & _
                                                                "CODIGOSITUACAOTRIBUT, " & _
                                                                "UNIDADEMEDIDA, " & _
                                                                "QUANTIDADE, " & _
                                                                "VALORUNITARIO, " & _
                                                                "VALORTOTAL, " & _
                                                                "BASECALCULOICMS, " & _
                                                                "ALIQICMS, " & _
                                                                "VALORICMS, " & _
                                                                "ISENTASICMS, " & _
                                                                "OUTRASICMS, " & _
                                                                "BASECALCULOIPI, " & _
                                                                "ALIQIPI, " & _
                                                                "VALORIPI, " & _
                                                                "ISENTASIPI, " & _
                                                                "OUTRASIPI, " & _
                                                                "BASECALCULOISS, " & _
                                                                "ALIQISS, " & _
                                                                "VALORISS, " & _
                                                                "ISENTASISS, " & _
                                                                "OUTRASISS, " & _
                                                                "BASECALCULOSUBTRIBUT, " & _
                                                                "ALIQSUBTRIBUT, " & _
                                                                "VALORSUBTRIBUT, " & _
                                                                "VALORDESCONTO, " & _
                                                                "VALORDESPESA, " & _
                                                                "TIPOESTOQUE, " & _
                                                                "CSTIPI, " & _
                                                                "CSTISS, " & _
                                                                "CSTSTICMS, " & _
                                                                 "QTDESELOIPI, " & _
                                                                "VLRFRETE, " & _
                                                                "VLRSEGURO, " & _
                                                                "ABATNAOTRIB, " & _
                                                                "OUTRASSUBTRIB, " & _
                                                                "ISENTASSUBTRIB, " & _
                                                                "INDMOV" & _
                                                                ")" & _
                                                                "VALUES " & _
                                                                "                        (" & _
                                                                "@CODIGOEMPRESA, " & _
                                                                "@CHAVELCTOFISSAI, " & _
                                                                "@SEQ, " & _
                                                                "@CODIGOESTAB, " & _
                                                                "@DATALCTOFIS, " & _
                                                                "@CODIGOPRODUTO, " & _
                                                                "@CODIGOCFOP, " & _
                                                                "@CODIGOSITUACAOTRIBUT, " & _
                                                                "@UNIDADEMEDIDA, " & _
                                                                "@QUANTIDADE, " & _
                                                                "@VALORUNITARIO, " & _
                                                                "@VALORTOTAL, " & _
                                                                "@BASECALCULOICMS, " & _
                                                                "@ALIQICMS, " & _
                                                                "@VALORICMS, " & _
                                                                "@ISENTASICMS, " & _
                                                                "@OUTRASICMS, " & _
                                                                "@BASECALCULOIPI, " & _
                                                                "@ALIQIPI, " & _
                                                                "@VALORIPI, " & _
                                                                "@ISENTASIPI, " & _
                                                                "@OUTRASIPI, " & _
                                                                "@BASECALCULOISS, " & _
                                                                "@ALIQISS, " & _
                                                                "@VALORISS, " & _
                                                                "@ISENTASISS, " & _
                                                                "@OUTRASISS, " & _
                                                                "@BASECALCULOSUBTRIBUT, " & _
                                                                "@ALIQSUBTRIBUT, " & _
                                                                "@VALORSUBTRIBUT, " & _
                                                                "@VALORDESCONTO, " & _
                                                                "@VALORDESPESA, " & _
                                                                "@TIPOESTOQUE, " & _
                                                                "@CSTIPI, " & _
                                                                "@CSTISS, " & _
                                                                "@CSTSTICMS, " & _
                                                                 "@QTDESELOIPI, " & _
                                                                "@VLRFRETE, " & _
                                                                "@VLRSEGURO, " & _
                                                                 "@ABATNAOTRIB, " & _
                                                                "@OUTRASSUBTRIB, " & _
                                                                "@ISENTASSUBTRIB, " & _
                                                                "@INDMOV" & _
                                                              ")"
                                Else
                                    Ds_Sql = "UPDATE LCTOFISSAIPRODUTO SET CODIGOEMPRESA = @CODIGOEMPRESA" & _
                                                                     ", CHAVELCTOFISSAI = @CHAVELCTOFISSAI" & _
                                                                     ", SEQ = @SEQ" & _
                                                                     ", CODIGOESTAB = @CODIGOESTAB" & _
                                                                     ", DATALCTOFIS = @DATALCTOFIS" & _
                                                                     ", CODIGOPRODUTO = @CODIGOPRODUTO" & _
                                                                     ", CODIGOCFOP = @CODIGOCFOP" & _
                                                                     ", CODIGOSITUACAOTRIBUT = @CODIGOSITUACAOTRIBUT" & _
                                                                     ", UNIDADEMEDIDA = @UNIDADEMEDIDA" & _
                                                                     ", QUANTIDADE = @QUANTIDADE" & _
                                                                     ", VALORUNITARIO = @VALORUNITARIO" & _
                                                                     ", VALORTOTAL = @VALORTOTAL" & _
                                                                     ", BASECALCULOICMS = @BASECALCULOICMS" & _
                                                                     ", ALIQICMS = @ALIQICMS" & _
                                                                     ", VALORICMS = @VALORICMS" & _
                                                                     ", ISENTASICMS = @ISENTASICMS" & _
                                                                     ", OUTRASICMS = @OUTRASICMS" & _
                                                                     ", BASECALCULOIPI = @BASECALCULOIPI" & _
                                                                     ", ALIQIPI = @ALIQIPI" & _
                                                                     ", VALORIPI = @VALORIPI" & _
                                                                     ", ISENTASIPI = @ISENTASIPI" & _
                                                                     ", OUTRASIPI = @OUTRASIPI" & _
                                                                     ", BASECALCULOISS = @BASECALCULOISS" & _
                                                                     ", ALIQISS = @ALIQISS" & _
                                                                     ", VALORISS = @VALORISS" & _
                                                                     ", ISENTASISS = @ISENTASISS" & _
                                                                     ", OUTRASISS = @OUTRASISS" & _
                                                                     ", BASECALCULOSUBTRIBUT = @BASECALCULOSUBTRIBUT" & _
                                                                     ", ALIQSUBTRIBUT = @ALIQSUBTRIBUT" & _
                                                                     ", VALORSUBTRIBUT = @VALORSUBTRIBUT" & _
                                                                     ", VALORDESCONTO = @VALORDESCONTO" & _
                                                                     ", VALORDESPESA = @VALORDESPESA" & _
                                                                     ", TIPOESTOQUE = @TIPOESTOQUE" & _
                                                                     ", CSTIPI = @CSTIPI" & _
                                                                     ", CSTISS = @CSTISS" & _
                                                                     ", CSTSTICMS = @CSTSTICMS" & _
                                                                     ", QTDESELOIPI = @QTDESELOIPI" & _
                                                                     ", VLRFRETE = @VLRFRETE" & _
                                                                     ", VLRSEGURO = @VLRSEGURO" & _
                                                                     ", ABATNAOTRIB = @ABATNAOTRIB" & _
                                                                     ", OUTRASSUBTRIB = @OUTRASSUBTRIB" & _
                                                                     ", ISENTASSUBTRIB = @ISENTASSUBTRIB" & _
                                                                     ", INDMOV = @INDMOV" & _
                                                             " WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CHAVELCTOFISSAI = @CHAVELCTOFISSAI AND SEQ = @SEQ"
                                End If


                                Dim cmdLctoFisSaiProd As DbCommand = Variaveis.ConexaoBancoDadosFireBird.CriarComando(Ds_Sql)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CODIGOEMPRESA",
                                                                        Variaveis.Codigo_Empresa_Mivorio_Tributario,
                                                                        dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CHAVELCTOFISSAI",
                                                                        Cd_Chave_Lcto_Fis_Sai_Prod,
                                                                        dt)

                                ' The SEQ bound here is the same Prog_Material used in the lookup,
                                ' so the row written is the one that was searched for.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@SEQ",
                                                                        Prog_Material,
                                                                        dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CODIGOESTAB",
                                                                    .Fields("CD_FILIAL_MIVORIO").Value,
                                                                    dt)

                                ' A grouped export dates lines by DT_MOVIMENTO; other exports use
                                ' DT_EMISSAO.
                                If X_Agrupado = False Then
                                    ' Line dates depend on X_Agrupado. PIS/COFINS lines make the
                                    ' same choice but read the dates from the header row instead
                                    ' of the item row.
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@DATALCTOFIS",
                                                                    Format(CDate(.Fields("DT_EMISSAO").Value),
                                                                    "dd-MM-yyyy"),
                                                                    dt)
                                Else
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@DATALCTOFIS",
                                                                    Format(CDate(.Fields("DT_MOVIMENTO").Value),
                                                                    "dd-MM-yyyy"),
                                                                    dt)
                                End If

                                ' Product code follows X_Atualiza_Produto_Referencia: CD_MATERIAL
                                ' as is, or CD_REFERENCIA mapped by Get_Codigo_Produto_Firebird.
                                If X_Atualiza_Produto_Referencia = False Then
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CODIGOPRODUTO",
                                                                        .Fields("CD_MATERIAL").Value,
                                                                        dt)
                                Else
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CODIGOPRODUTO",
                                                                        Funcoes_Firebird.Get_Codigo_Produto_Firebird(.Fields("CD_REFERENCIA").Value),
                                                                        dt)
                                End If

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CODIGOCFOP",
                                                                        Ds_Cfop,
                                                                        dt)

                                ' DS_UNIDADE is bound unchanged as the unit.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@UNIDADEMEDIDA",
                                                                    .Fields("DS_UNIDADE").Value,
                                                                    dt)

                                ' Quantity is rounded to two decimals; e.g. 2.346 becomes 2.35.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@QUANTIDADE",
                                                            Replace(Format(CDbl(.Fields("NR_QUANTIDADE").Value),
                                                            "0.00"), ",", "."),
                                                            dt)

                                ' Unit value is total divided by quantity, rounded to two
                                ' decimals; e.g. 30 / 4 gives 7.50.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@VALORUNITARIO",
                                                                Replace(Format((CDbl(.Fields("VL_TOTAL").Value) /
                                                                CDbl(.Fields("NR_QUANTIDADE").Value)),
                                                                "0.00"), ",", "."),
                                                                dt)

                                ' The total is formatted to two decimals separately from the unit
                                ' value above, so unit times quantity can differ from it by
                                ' rounding: 10 / 3 gives 3.33, while the total stays 10.00.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@VALORTOTAL",
                                                            Replace(Format(CDbl(.Fields("VL_TOTAL").Value),
                                                            "0.00"), ",", "."),
                                                            dt)

                                ' SubGrupo adds the ISS base on top of the split computed above: 1
                                ' adds to exempt, 2 adds to other, any other value adds nothing.
                                ' E.g. a service with contábil 100, ISS base 80 and flag 1 first
                                ' gets exempt 20, and with SubGrupo 1 ends at exempt 100. The sum
                                ' is held as a string formatted in the current culture; its comma
                                ' is replaced when the parameter is added.
                                Select Case SubGrupo
                                    ' Case 1 converts the current exempt text back with CDbl, adds
                                    ' the ISS base and stores the sum as text again.
                                    Case 1
                                        tt_vl_isentas = CDbl(tt_vl_isentas) + CDbl(.Fields("VL_BASE_ISS").Value)

                                    Case 2
                                        tt_vl_outras = CDbl(tt_vl_outras) + CDbl(.Fields("VL_BASE_ISS").Value)


                                End Select

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@BASECALCULOICMS",
                                                                        Replace(Format(CDbl(.Fields("VL_BASE_ICMS").Value),
                                                                        "0.00"), ",", "."),
                                                                        dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@ALIQICMS",
                                                                        Replace(Format(CDbl(.Fields("AL_ICMS").Value),
                                                                        "0.00"), ",", "."),
                                                                        dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@VALORICMS",
                                                        Replace(Format(CDbl(.Fields("VL_ICMS").Value),
                                                        "0.00"), ",", "."),
                                                        dt)


                                ' Exempt and other are not fixed to two decimals: a sum such as
                                ' 12.345 is bound as 12.345 once the comma is swapped for a dot.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@ISENTASICMS",
                                                            Replace(tt_vl_isentas, ",", "."),
                                                            dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@OUTRASICMS",
                                Replace(tt_vl_outras, ",", "."),
                                                    dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@BASECALCULOIPI",
                                                                Replace(Format(CDbl(.Fields("VL_BASE_IPI").Value),
                                                                "0.00"), ",", "."),
                                                                dt)


                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@ALIQIPI",
                                                                Replace(Format(CDbl(.Fields("AL_IPI").Value),
                                                                "0.00"), ",", "."),
                                                                dt)


                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@VALORIPI",
                                                            Replace(Format(CDbl(.Fields("VL_IPI").Value),
                                                            "0.00"), ",", "."),
                                                            dt)


                                ' Always 0, because vl_contabil_saida_nf is 0 on both branches
                                ' above.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@ISENTASIPI",
                                                            Replace(vl_contabil_saida_nf, ",", "."),
                                                            dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@OUTRASIPI",
                                            Replace(vl_contabil_saida_min, ",", "."),
                                            dt)


                                ' ISS base, rate and value are written for goods and services
                                ' alike, as the view delivers them.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@BASECALCULOISS",
                                                                Replace(Format(CDbl(.Fields("VL_BASE_ISS").Value),
                                                                "0.00"), ",", "."),
                                                                dt)


                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@ALIQISS",
                                                                Replace(Format(CDbl(.Fields("AL_ISS").Value),
                                                                "0.00"), ",", "."),
                                                                dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@VALORISS",
                                                        Replace(Format(CDbl(.Fields("VL_ISS").Value),
                                                        "0.00"), ",", "."),
                                                        dt)

                                ' ISS exempt and other are always 0 on item lines.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@ISENTASISS", _
                                                            0, _
                                                            dt)


                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@OUTRASISS", _
                            0, _
                            dt)


                                ' Substitution base, rate and value here come from the item row.
                                ' The separate tax-substitution section writes its own rows from
                                ' another view.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@BASECALCULOSUBTRIBUT",
                                                            Replace(Format(CDbl(.Fields("VL_BASE_ICMS_SUBST").Value),
                                                            "0.00"), ",", "."),
                                                            dt)


                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@ALIQSUBTRIBUT",
                                                        Replace(Format(CDbl(.Fields("AL_ICMS_SUBST").Value),
                                                        "0.00"), ",", "."),
                                                        dt)


                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@VALORSUBTRIBUT",
                                                        Replace(Format(CDbl(.Fields("VL_ICMS_SUBST").Value),
                                                        "0.00"), ",", "."),
                                                        dt)


                                ' Discount and other expenses are written per line for every
                                ' status. The header writes a discount of 0 for any status other
                                ' than 2.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@VALORDESCONTO",
                                                        Replace(Format(CDbl(.Fields("VL_DESCONTO").Value),
                                                        "0.00"), ",", "."),
                                                        dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@VALORDESPESA",
                                                        Replace(Format(CDbl(.Fields("VL_OUTRAS").Value),
                                                        "0.00"), ",", "."),
                                                        dt)


                                ' CD_TIPO_ESTOQUE passes through unchanged.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@TIPOESTOQUE",
                                                        .Fields("CD_TIPO_ESTOQUE").Value,
                                                        dt)

                                ' CSTIPI is kept only when numeric; DBNull and text give NULL.
                                If Not IsNumeric(.Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value) Then

                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CSTIPI",
                                                            System.DBNull.Value,
                                                            dt)
                                Else
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CSTIPI",
                                                            .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value,
                                                            dt)

                                End If


                                ' CSTISS is filled only for services. CODIGOSITUACAOTRIBUT is
                                ' DS_SITTRIBUTARIA for both services and goods.
                                If .Fields("X_SERVICO").Value = True Then

                                    If Not IsDBNull(.Fields("CD_SITTRIBUTARIA_ISS").Value) Then

                                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CSTISS",
                                                            .Fields("CD_SITTRIBUTARIA_ISS").Value,
                                                             dt)
                                    Else
                                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CSTISS",
                                                            System.DBNull.Value,
                                                             dt)
                                    End If

                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CODIGOSITUACAOTRIBUT",
                                                            .Fields("DS_SITTRIBUTARIA").Value,
                                                            dt)

                                Else
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CODIGOSITUACAOTRIBUT",
                                                            .Fields("DS_SITTRIBUTARIA").Value,
                                    dt)


                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CSTISS",
                                                            System.DBNull.Value,
                                                             dt)

                                End If


                                ' The substitution CST is written only when there is substitution
                                ' ICMS, and then repeats DS_SITTRIBUTARIA.
                                If .Fields("VL_ICMS_SUBST").Value = 0 Then

                                    ' The test compares VL_ICMS_SUBST with 0, so any non-zero
                                    ' value, positive or negative, gets a substitution CST.
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CSTSTICMS",
                                                System.DBNull.Value,
                                                dt)

                                Else

                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CSTSTICMS",
                     .Fields("DS_SITTRIBUTARIA").Value,
                     dt)

                                End If

                                ' The IPI seal quantity is NULL, and the non-taxed rebate and the
                                ' substitution exempt and other below are fixed at 0.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@QTDESELOIPI",
                                                        System.DBNull.Value,
                                                        dt)

                                ' Freight and insurance are the raw values with the comma
                                ' replaced, without fixed decimals.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@VLRFRETE",
                                            Replace(.Fields("VL_FRETE").Value, ",", "."),
                                            dt)

                                ' Like freight, insurance keeps the raw decimals, so 1,5 becomes
                                ' 1.5 rather than 1.50.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@VLRSEGURO",
                                                Replace(.Fields("VL_SEGURO").Value, ",", "."),
                                                dt)


                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@ABATNAOTRIB",
                                            0,
                                            dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@OUTRASSUBTRIB",
                                            0,
                                            dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@ISENTASSUBTRIB",
                                            0,
                                            dt)

                                ' Stock movement flag: 1 only for goods with X_ESTOQUE; services
                                ' are always 0.
                                If .Fields("X_SERVICO").Value = False Then
                                    ' X_ESTOQUE is used directly as the condition, and a true
                                    ' value gives 1.
                                    If .Fields("X_ESTOQUE").Value Then
                                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@INDMOV",
                                                    1,
                                                    dt)
                                    Else
                                        Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@INDMOV",
                                                    0,
                                                    dt)


                                    End If
                                Else

                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@INDMOV",
                                                    0,
                                                    dt)
                                End If

                                Call Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(cmdLctoFisSaiProd)

                            End If

                            .MoveNext()

                        Loop

                    End If

                    .Close()
                    rsLctoFisSaiProd = Nothing


                End With

            End If

            ' PIS/COFINS lines, one per view row in CD_MATERIAL order. SEQ is the 1-based position
            ' in that order. This section has no delete step, so a row with the same SEQ is
            ' updated in place. A row with a higher SEQ left by an earlier, longer export stays.
            If rs_Select.Fields("X_WEBSERVICE_SAIDA_PIS_COFINS").Value = True Then

                Variaveis.st_Status.Text = "Aguarde... Pesquisando Detalhamento Itens PIS E COFINS"
                System.Windows.Forms.Application.DoEvents()

                Dim rsLctoFisSaiProd_Pis_Cofins_Itens As ADODB.Recordset = New ADODB.Recordset

                With rsLctoFisSaiProd_Pis_Cofins_Itens

                    .ActiveConnection = Variaveis.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' Filtered by CD_PDV like the customer view, and ordered by CD_MATERIAL so
                    ' that SEQ numbers follow material order.
                    Ds_Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_PIS_COFINS " & _
                             "WHERE CD_PDV = " & Cd_Lancamento & " ORDER BY CD_MATERIAL"

                    .Open(Ds_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    Ds_Sql = String.Empty

                    If .RecordCount > 0 Then

                        Prog = .RecordCount
                        .MoveFirst()

                        Do While Not .EOF

                            ' Incremented before the web-service check, so in web-service mode it
                            ' only feeds the progress text.
                            Prog_Pis_Cofins += 1

                            Variaveis.st_Status.Text = "Aguarde... Gerando Detalhamento Itens PIS E COFINS " & Prog_Pis_Cofins & " de " & Prog & "."
                            System.Windows.Forms.Application.DoEvents()

                            Ds_Cfop = Replace(.Fields("DS_CFOP").Value, ".", "")


                            If Not IsDBNull(.Fields("DS_EXTENSAO_CONTABIL_FR_PGTO").Value) Then
                                Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL_FR_PGTO").Value
                            ElseIf .Fields("CD_TIPO_PAGAMENTO").Value = 0 Then
                                Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                            ElseIf .Fields("CD_TIPO_PAGAMENTO").Value = 1 Then
                                Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL").Value
                            ElseIf .Fields("CD_TIPO_PAGAMENTO").Value = 2 Then
                                Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL").Value
                            End If


                            Ds_Cfop = Replace(Ds_Cfop, " ", "")

                            If X_Integracao_WebService = False Then

                                Dim Cd_Chave_Lcto_Fis_Sai_Prod_Pis_Cofins As Long = Funcoes_Firebird.Get_Chave_Lcto_Fis_Sai_Firebird(Ds_Chave_Lcto_Fis_Sai, _
                                                        Variaveis.Codigo_Empresa_Mivorio_Tributario)

                                ' Matched by company, header key and the position Prog_Pis_Cofins.
                                Ds_Sql = "SELECT * FROM LCTOFISSAIPISCOFINS WHERE CODIGOEMPRESA = " & Variaveis.Codigo_Empresa_Mivorio_Tributario & _
                                         " AND CHAVELCTOFISSAI = " & Cd_Chave_Lcto_Fis_Sai_Prod_Pis_Cofins & " AND SEQ = " & Prog_Pis_Cofins

                                Dim adp As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(Ds_Sql)

                                Dim ds As New DataSet
                                adp.FillSchema(ds, SchemaType.Source, "LCTOFISSAIPISCOFINS")
                                adp.Fill(ds, "LCTOFISSAIPISCOFINS")
                                Dim dt As DataTable = ds.Tables("LCTOFISSAIPISCOFINS")

                                Dim total As Long = dt.Rows.Count

                                ' An existing SEQ row is updated in full. An item whose material
                                ' changed between exports therefore overwrites the old line at
                                ' that position.
                                If total <= 0 Then

                                    Ds_Sql = "INSERT INTO LCTOFISSAIPISCOFINS ( " & _
                                                                "CODIGOEMPRESA, " & _
                                                                "CHAVELCTOFISSAI, " & _
                                                                "SEQ, " & _
                                                                "CODIGOESTAB, " & _
                                                                "DATALCTOFIS, " & _
                                                                "CODIGOPRODUTO, " & _
                                                                "CODIGOCFOP, " & _
                                                                "RECEITAPISCOFINS, " & _
                                                                "BASECALCULOPISCOFINS, " & _
                                                                "QUANTIDADE, " & _
                                                                "CDSITUATRIBUTPIS, " & _
                                                                "ALIQPIS, " & _
                                                                "VALORPIS, " & _
                                                                "CDSITUATRIBUTCOFINS, " & _
                                                                "ALIQCOFINS, " & _
                                                                "VALORCOFINS, " & _
                                                                "TIPODEBITO, " & _
                                                                "TIPODEBITOPIS" & _
                                                            ")" & _
                                                            "VALUES " & _
                                                            "                         (" & _
                                                                "@CODIGOEMPRESA, " & _
                                                                "@CHAVELCTOFISSAI, " & _
                                                                "@SEQ, " & _
                                                                "@CODIGOESTAB, " & _
                                                                "@DATALCTOFIS, " & _
                                                                "@CODIGOPRODUTO, " & _
                                                                "@CODIGOCFOP, " & _
                                                                "@RECEITAPISCOFINS, " & _
                                                                "@BASECALCULOPISCOFINS, " & _
                                                                "@QUANTIDADE, " & _
                                                                "@CDSITUATRIBUTPIS, " & _
                                                                "@ALIQPIS, " & _
                                                                "@VALORPIS, " & _
                                                                "@CDSITUATRIBUTCOFINS, " & _
                                                                "@ALIQCOFINS, " & _
                                                                "@VALORCOFINS, " & _
                                                                "@TIPODEBITO," & _
                                                                "@TIPODEBITOPIS" & _
                                                                ")"
                                Else
                                    Ds_Sql = "UPDATE LCTOFISSAIPISCOFINS SET CODIGOEMPRESA = @CODIGOEMPRESA" & _
                                                                        ", CHAVELCTOFISSAI = @CHAVELCTOFISSAI" & _
                                                                        ", SEQ = @SEQ" & _
                                                                        ", CODIGOESTAB = @CODIGOESTAB" & _
                                                                        ", DATALCTOFIS = @DATALCTOFIS" & _
                                                                        ", CODIGOPRODUTO = @CODIGOPRODUTO" & _
                                                                        ", CODIGOCFOP = @CODIGOCFOP" & _
                                                                        ", RECEITAPISCOFINS = @RECEITAPISCOFINS" & _
                                                                        ", BASECALCULOPISCOFINS = @BASECALCULOPISCOFINS" & _
                                                                        ", QUANTIDADE = @QUANTIDADE" & _
                                                                        ", CDSITUATRIBUTPIS = @CDSITUATRIBUTPIS" & _
                                                                        ", ALIQPIS = @ALIQPIS" & _
                                                                        ", VALORPIS = @VALORPIS" & _
                                                                        ", CDSITUATRIBUTCOFINS = @CDSITUATRIBUTCOFINS" & _
                                                                        ", ALIQCOFINS = @ALIQCOFINS" & _
                                                                        ", VALORCOFINS = @VALORCOFINS" & _
                                                                        ", TIPODEBITO = @TIPODEBITO" & _
                                                                        ", TIPODEBITOPIS = @TIPODEBITOPIS " & _
                                                                " WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CHAVELCTOFISSAI = @CHAVELCTOFISSAI AND SEQ = @SEQ"
                                End If


                                Dim cmdLctoFisSaiProd As DbCommand = Variaveis.ConexaoBancoDadosFireBird.CriarComando(Ds_Sql)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CODIGOEMPRESA",
                                                                        Variaveis.Codigo_Empresa_Mivorio_Tributario,
                                                                        dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CHAVELCTOFISSAI",
                                                                        Cd_Chave_Lcto_Fis_Sai_Prod_Pis_Cofins,
                                                                        dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@SEQ",
                                                                        Prog_Pis_Cofins,
                                                                        dt)

                                ' The establishment comes from this PIS/COFINS row, while the date
                                ' below comes from the header recordset.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CODIGOESTAB",
                                                                    .Fields("CD_FILIAL_MIVORIO").Value,
                                                                    dt)

                                ' The date comes from the header recordset rs_ecf, not from this
                                ' row.
                                If X_Agrupado = False Then
                                    ' If the header query returned no row, rs_ecf has no current
                                    ' row and reading its fields raises an ADO error, which ends
                                    ' the export in the Catch block.
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@DATALCTOFIS",
                                                Format(CDate(rs_ecf.Fields("DT_EMISSAO").Value),
                                                "dd-MM-yyyy"),
                                                dt)
                                Else
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@DATALCTOFIS",
                                                Format(CDate(rs_ecf.Fields("DT_MOVIMENTO").Value),
                                                "dd-MM-yyyy"),
                                                dt)
                                End If


                                If X_Atualiza_Produto_Referencia = False Then

                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CODIGOPRODUTO",
                                                                            .Fields("CD_MATERIAL").Value,
                                                                            dt)
                                Else
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CODIGOPRODUTO",
                                                                            Funcoes_Firebird.Get_Codigo_Produto_Firebird(.Fields("CD_REFERENCIA").Value),
                                                                            dt)

                                End If


                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CODIGOCFOP",
                                                                        Ds_Cfop,
                                                                        dt)


                                ' Revenue is VL_RECEITA_PIS_COFINS when positive, otherwise
                                ' VL_TOTAL. The calculation base below is always VL_TOTAL. Both
                                ' use four decimals; e.g. 10.5 becomes 10.5000.
                                If CDbl(.Fields("VL_RECEITA_PIS_COFINS").Value) > 0 Then

                                    ' A positive VL_RECEITA_PIS_COFINS wins even when it differs
                                    ' from VL_TOTAL: revenue 8 and total 10 give revenue 8.0000
                                    ' and base 10.0000.
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@RECEITAPISCOFINS",
                                                                           Replace(Format(CDbl(.Fields("VL_RECEITA_PIS_COFINS").Value),
                                                                           "0.0000"), ",", "."),
                                        dt)
                                Else

                                    ' Zero or negative revenue falls back to VL_TOTAL, so revenue
                                    ' 0 with total 10 gives 10.0000.
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@RECEITAPISCOFINS",
                                    Replace(Format(CDbl(.Fields("VL_TOTAL").Value),
                                    "0.0000"), ",", "."),
                                        dt)

                                End If

                                ' A NULL debit type falls back to the fixed code 4.3.05.00. The
                                ' same fallback is used for TIPODEBITO below.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@TIPODEBITOPIS",
                                                                  If(IsDBNull(.Fields("CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS").Value), "4.3.05.00", .Fields("CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS").Value),
                                                                  dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@BASECALCULOPISCOFINS",
                                                        Replace(Format(CDbl(.Fields("VL_TOTAL").Value),
                                                        "0.0000"), ",", "."),
                                        dt)

                                ' Quantity is always written as 0 on PIS/COFINS lines.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@QUANTIDADE",
                                            "0",
                                                        dt)

                                ' The single output CST in CD_SITTRIBUTARIA_PIS_COFINS_SAIDA fills
                                ' both the PIS and the COFINS CST.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CDSITUATRIBUTPIS",
                                            .Fields("CD_SITTRIBUTARIA_PIS_COFINS_SAIDA").Value,
                                        dt)


                                ' Rates and values go through CStr, so they keep whatever decimals
                                ' the source has; only the comma is replaced.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@ALIQPIS",
                                                        Replace(CStr(.Fields("AL_PIS").Value), ",", "."),
                                                        dt)

                                ' CStr follows the current culture, which is why the comma is then
                                ' swapped for a dot.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@VALORPIS",
                                                        Replace(CStr(.Fields("VL_PIS").Value), ",", "."),
                                                        dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CDSITUATRIBUTCOFINS",
                                            .Fields("CD_SITTRIBUTARIA_PIS_COFINS_SAIDA").Value,
                                        dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@ALIQCOFINS",
                                                        Replace(CStr(.Fields("AL_COFINS").Value), ",", "."),
                                                        dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@VALORCOFINS",
                                                        Replace(CStr(.Fields("VL_COFINS").Value), ",", "."),
                                                        dt)

                                If Not IsDBNull(.Fields("CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS").Value) Then
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@TIPODEBITO",
                                                                .Fields("CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS").Value,
                                                                dt)
                                Else
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@TIPODEBITO",
                                                                "4.3.05.00",
                                                                dt)
                                End If

                                Call Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(cmdLctoFisSaiProd)

                            End If

                            .MoveNext()

                        Loop

                    End If

                    .Close()
                    rsLctoFisSaiProd_Pis_Cofins_Itens = Nothing


                End With

            End If


            ' Tax-substitution lines. SEQ here is CD_ITEM from the view, not a running counter, so
            ' each line is matched to its source item number across re-exports.
            If rs_Select.Fields("X_WEBSERVICE_SAIDA_ST").Value = True Then

                Variaveis.st_Status.Text = "Aguarde... Pesquisando Detalhamento Susb. Tributária "
                System.Windows.Forms.Application.DoEvents()

                Dim rsLctoFisSaiPrSbTbr_Itens As ADODB.Recordset = New ADODB.Recordset

                With rsLctoFisSaiPrSbTbr_Itens

                    .ActiveConnection = Variaveis.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    ' Rows come ordered by CD_MATERIAL, but SEQ comes from CD_ITEM, so the order
                    ' affects only the sequence of writes and the progress text.
                    Ds_Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_SUBSTITUICAO_TRIBUTARIA " & _
                             "WHERE CD_PDV = " & Cd_Lancamento & " ORDER BY CD_MATERIAL"


                    .Open(Ds_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    Ds_Sql = String.Empty

                    If .RecordCount > 0 Then

                        Prog = .RecordCount
                        .MoveFirst()

                        Do While Not .EOF

                            ' Runs for every row before the web-service check, so it also runs in
                            ' web-service mode. CD_OPERACAO_FISCAL is converted to Long first.
                            Dim CodigoOperacaoFiscal As Long = ObterVerificarOperacaoFiscalCadastrada(Cd_Lancamento, .Fields("CD_OPERACAO_FISCAL").Value.ToString().ToLongNew())

                            ' Also shown in the progress text, which therefore reports the item
                            ' number rather than a position.
                            Prog_ST = .Fields("CD_ITEM").Value

                            ' The text pairs an item number with the row count. Items 3 and 7 of a
                            ' two-row view show 3 de 2 and then 7 de 2.
                            Variaveis.st_Status.Text = "Aguarde... Gerando Detalhamento Susb. Tributária " & Prog_ST & " de " & Prog & "."
                            System.Windows.Forms.Application.DoEvents()

                            Ds_Cfop = Replace(.Fields("DS_CFOP").Value, ".", "")


                            If Not IsDBNull(.Fields("DS_EXTENSAO_CONTABIL_FR_PGTO").Value) Then
                                Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL_FR_PGTO").Value
                            ElseIf .Fields("CD_TIPO_PAGAMENTO").Value = 0 Then
                                Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                            ElseIf .Fields("CD_TIPO_PAGAMENTO").Value = 1 Then
                                Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL").Value
                            ElseIf .Fields("CD_TIPO_PAGAMENTO").Value = 2 Then
                                Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL").Value
                            End If


                            Ds_Cfop = Replace(Ds_Cfop, " ", "")

                            If X_Integracao_WebService = False Then


                                Dim Cd_Chave_Lcto_Fis_Sai_Prod_SbTbr As Long = Funcoes_Firebird.Get_Chave_Lcto_Fis_Sai_Firebird(Ds_Chave_Lcto_Fis_Sai, _
                                                            Variaveis.Codigo_Empresa_Mivorio_Tributario)

                                ' Matched by company, header key and item number.
                                Ds_Sql = "SELECT * FROM LCTOFISSAISUBTRIBUT WHERE CODIGOEMPRESA = " & Variaveis.Codigo_Empresa_Mivorio_Tributario & _
                                            " AND CHAVELCTOFISSAI = " & Cd_Chave_Lcto_Fis_Sai_Prod_SbTbr & " AND SEQ = " & Prog_ST

                                Dim adp As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(Ds_Sql)

                                Dim ds As New DataSet
                                adp.FillSchema(ds, SchemaType.Source, "LCTOFISSAISUBTRIBUT")
                                adp.Fill(ds, "LCTOFISSAISUBTRIBUT")
                                Dim dt As DataTable = ds.Tables("LCTOFISSAISUBTRIBUT")

                                Dim total As Long = dt.Rows.Count

                                ' Two view rows with the same CD_ITEM look up the same SEQ. The
                                ' second finds the row the first wrote and updates it.
                                If total <= 0 Then


                                    Ds_Sql = "INSERT INTO LCTOFISSAISUBTRIBUT ( " & _
                                                                "CODIGOEMPRESA, " & _
                                                                "CHAVELCTOFISSAI, " & _
                                                                "SEQ, " & _
                                                                "CODIGOESTAB, " & _
                                                                "DATALCTOFIS, " & _
                                                                "VALORDESPESA, " & _
                                                                "CODIGOANTECIPACAO, " & _
                                                                "CODIGOCFOP, " & _
                                                                "ALIQIMPOSTOCFOP, " & _
                                                                "CODIGOOPERACAOFIS, " & _
                                                                "BASECALCULOSUBTRIBUT, " & _
                                                                "VALORSUBTRIBUT, " & _
                                                                "BASECALCICMSPROP, " & _
                                                                "VALORICMSPROP, " & _
                                                                "SIGLAESTADO, " & _
                                                                "CODIGOOBS, " & _
                                                                "COMPLOBS, " & _
                                                                "CODIGOPRODUTO," & _
                                                                "BCICMSEFETIVO," & _
                                                                "ALIQICMSEFETIVO," & _
                                                                "VALORICMSEFETIVO" & _
                                                                ")" & _
                                                          "VALUES " & _
                                                          "                          (" & _
                                                             "@CODIGOEMPRESA, " & _
                                                             "@CHAVELCTOFISSAI, " & _
                                                             "@SEQ, " & _
                                                             "@CODIGOESTAB, " & _
                                                             "@DATALCTOFIS, " & _
                                                             "@VALORDESPESA, " & _
                                                             "@CODIGOANTECIPACAO, " & _
                                                             "@CODIGOCFOP, " & _
                                                             "@ALIQIMPOSTOCFOP, " & _
                                                             "@CODIGOOPERACAOFIS, " & _
                                                             "@BASECALCULOSUBTRIBUT, " & _
                                                             "@VALORSUBTRIBUT, " & _
                                                             "@BASECALCICMSPROP, " & _
                                                             "@VALORICMSPROP, " & _
                                                             "@SIGLAESTADO, " & _
                                                             "@CODIGOOBS, " & _
                                                             "@COMPLOBS, " & _
                                                             "@CODIGOPRODUTO, " & _
                                                             "@BCICMSEFETIVO, " & _
                                                             "@ALIQICMSEFETIVO, " & _
                                                             "@VALORICMSEFETIVO" & _
                                                                  ")"
                                Else
                                    ' The UPDATE rewrites every column, including the key columns
                                    ' with the same values they were found by.
                                    Ds_Sql = "UPDATE LCTOFISSAISUBTRIBUT SET CODIGOEMPRESA = @CODIGOEMPRESA" & _
                                                                            ", CHAVELCTOFISSAI = @CHAVELCTOFISSAI" & _
                                                                            ", SEQ = @SEQ" & _
                                                                            ", CODIGOESTAB = @CODIGOESTAB" & _
                                                                            ", DATALCTOFIS = @DATALCTOFIS" & _
                                                                            ", VALORDESPESA = @VALORDESPESA" & _
                                                                            ", CODIGOANTECIPACAO = @CODIGOANTECIPACAO" & _
                                                                            ", CODIGOCFOP = @CODIGOCFOP" & _
                                                                            ", ALIQIMPOSTOCFOP = @ALIQIMPOSTOCFOP" & _
                                                                            ", CODIGOOPERACAOFIS = @CODIGOOPERACAOFIS" & _
                                                                            ", BASECALCULOSUBTRIBUT = @BASECALCULOSUBTRIBUT" & _
                                                                            ", VALORSUBTRIBUT = @VALORSUBTRIBUT" & _
                                                                            ", BASECALCICMSPROP = @BASECALCICMSPROP" & _
                                                                            ", VALORICMSPROP = @VALORICMSPROP" & _
                                                                            ", SIGLAESTADO = @SIGLAESTADO" & _
                                                                            ", CODIGOOBS = @CODIGOOBS" & _
                                                                            ", COMPLOBS = @COMPLOBS" & _
                                                                            ", BCICMSEFETIVO = @BCICMSEFETIVO" & _
                                                                            ", ALIQICMSEFETIVO = @ALIQICMSEFETIVO" & _
                                                                            ", VALORICMSEFETIVO = @VALORICMSEFETIVO" & _
                                                                            ", CODIGOPRODUTO = @CODIGOPRODUTO" & _
                                                                            " WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CHAVELCTOFISSAI = @CHAVELCTOFISSAI AND SEQ = @SEQ"

                                End If


                                Dim cmdLctoFisSaiProd As DbCommand = Variaveis.ConexaoBancoDadosFireBird.CriarComando(Ds_Sql)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CODIGOEMPRESA",
                                                                                          Variaveis.Codigo_Empresa_Mivorio_Tributario,
                                                                                          dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CHAVELCTOFISSAI",
                                                                                          Cd_Chave_Lcto_Fis_Sai_Prod_SbTbr,
                                                                                          dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@SEQ",
                                                                                          Prog_ST,
                                                                                          dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CODIGOESTAB",
                                                                                      .Fields("CD_FILIAL_MIVORIO").Value,
                                                                                      dt)


                                ' The date is the header's DT_EMISSAO for grouped and non-grouped
                                ' exports alike.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@DATALCTOFIS",
                                                                                            Format(CDate(rs_ecf.Fields("DT_EMISSAO").Value),
                                                                                                 "dd-MM-yyyy"),
                                                                                          dt)

                                ' VL_DESPESAS_ACESSORIAS fills VALORDESPESA with two decimals.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@VALORDESPESA",
                                                                            Replace(Format(CDbl(.Fields("VL_DESPESAS_ACESSORIAS").Value),
                                                                                   "0.00"), ",", "."),
                                                          dt)


                                ' CD_ANTECIPACAO is bound unchanged.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CODIGOANTECIPACAO",
                                       .Fields("CD_ANTECIPACAO").Value,
                                         dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CODIGOCFOP",
                                                  Ds_Cfop, dt)

                                ' The ICMS rate goes through CStr, so it is not fixed to two
                                ' decimals.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@ALIQIMPOSTOCFOP",
                                   Replace(CStr(CDbl(.Fields("Al_ICMS").Value)), ",", "."),
                                     dt)

                                ' CodigoOperacaoFiscal was computed at the top of this row's loop
                                ' body, before the web-service check.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CODIGOOPERACAOFIS",
                                   CodigoOperacaoFiscal,
                                     dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@BASECALCULOSUBTRIBUT",
                                Replace(Format(CDbl(.Fields("VL_BASE_ICMS_SUBST").Value),
                                      "0.00"), ",", "."),
                                    dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@VALORSUBTRIBUT",
                                                Replace(Format(CDbl(.Fields("Vl_ICMS_SUBST").Value),
                                                      "0.00"), ",", "."),
                                          dt)

                                ' Own-ICMS base and value are always 0.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@BASECALCICMSPROP",
                                       "0",
                                  dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@VALORICMSPROP",
                                 "0",
                                  dt)

                                ' The state is the header origin state, not cut to 2 characters.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@SIGLAESTADO",
                                       rs_ecf.Fields("DS_UF_ORIGEM").Value,
                                   dt)

                                ' The observation code and its complement are NULL for every row.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CODIGOOBS",
                System.DBNull.Value,
                dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@COMPLOBS",
                System.DBNull.Value,
                dt)

                                ' The reduction percentage and the internal rate come from
                                ' TBL_MATERIAIS; ISNULL makes a NULL count as 0.
                                Dim pc_red_base_efet As Decimal = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Decimal)(
                                    String.Format("SELECT ISNULL(NR_PERCENTUAL_RED_ICMS, 0) FROM TBL_MATERIAIS WHERE CD_MATERIAL = {0}",
                                                  rsLctoFisSaiPrSbTbr_Itens.Fields("CD_MATERIAL").Value))

                                ' Each row runs two separate queries against TBL_MATERIAIS, with
                                ' CD_MATERIAL concatenated into the text.
                                Dim al_tot_ali_efet As Decimal = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Decimal)(
                                    String.Format("SELECT ISNULL(AL_ICMS_DENTRO_UF, 0) FROM TBL_MATERIAIS WHERE CD_MATERIAL = {0}",
                                                  rsLctoFisSaiPrSbTbr_Itens.Fields("CD_MATERIAL").Value))

                                ' Effective base is the net value minus the reduction share of it;
                                ' effective ICMS is the rate times that base. E.g. total 200,
                                ' discount 20, reduction 10 and rate 18 give base 180 - 18 = 162
                                ' and ICMS 29.16.
                                Dim vl_tot_base_efet = (rsLctoFisSaiPrSbTbr_Itens.Fields("VL_TOTAL").Value - rsLctoFisSaiPrSbTbr_Itens.Fields("VL_DESCONTO").Value) -
                                                       ((rsLctoFisSaiPrSbTbr_Itens.Fields("VL_TOTAL").Value - rsLctoFisSaiPrSbTbr_Itens.Fields("VL_DESCONTO").Value) *
                                                        (pc_red_base_efet / 100))

                                ' An internal rate of 0 gives an effective ICMS of 0, while the
                                ' effective base is still written.
                                Dim vl_tot_icms_efet = (al_tot_ali_efet / 100) * vl_tot_base_efet

                                ' The base is rounded only when formatted; the ICMS above uses the
                                ' unrounded base. Net 99.99 with reduction 33.33 gives base
                                ' 66.663333, written 66.66, and at rate 18 an ICMS of 11.9994,
                                ' written 12.00.
                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@BCICMSEFETIVO",
                                     Replace(Format(vl_tot_base_efet, "0.00"), ",", "."),
                                     dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@ALIQICMSEFETIVO",
                                     Replace(Format(al_tot_ali_efet, "0.00"), ",", "."),
                                     dt)

                                Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@VALORICMSEFETIVO",
                                    Replace(Format(vl_tot_icms_efet, "0.00"), ",", "."),
                                    dt)

                                If X_Atualiza_Produto_Referencia = False Then
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CODIGOPRODUTO",
                                           .Fields("CD_MATERIAL").Value,
                                           dt)
                                Else
                                    Call Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiProd, "@CODIGOPRODUTO",
                                                                                             Funcoes_Firebird.Get_Codigo_Produto_Firebird(.Fields("CD_REFERENCIA").Value),
                                                                                           dt)
                                End If


                                Call Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(cmdLctoFisSaiProd)

                            End If

                            .MoveNext()

                        Loop

                    End If

                    .Close()
                    rsLctoFisSaiPrSbTbr_Itens = Nothing

                End With

            End If

            ' Closed only now, after the last section that reads it.
            rs_ecf.Close()
            ' Set to Nothing after Close, so the Finally block's Nothing test skips it.
            rs_ecf = Nothing

            ' Outside web-service mode, the fiscal key and CD_STATUS_INTEGRACAO_MIVORIO = 2 are
            ' written back to TBL_PDV. If the header query returned no row, the key written is 0.
            If X_Integracao_WebService = False Then

                Variaveis.st_Status.Text = "Aguarde... Gravando Chave"
                System.Windows.Forms.Application.DoEvents()

                'Tabela do Sistema (Nota Saída)

                Variaveis.CnBanco.Execute(
                    "UPDATE DBO.TBL_PDV SET CD_CHAVE_MIVORIO_TRIBUTARIO = " & Cd_Chave_Lcto_Fis_Sai & ", CD_STATUS_INTEGRACAO_MIVORIO = 2 " & _
                    "WHERE CD_PDV = " & Cd_Lancamento)

            End If

            If resultado_delete > 0 Then
                Call Gravar_Log_Exportacao(False, Variaveis.Ds_Nome_Arquivo_Log,
                                   frm_Integracao_Mivorio_Tributario.TreeView,
                                   "Lançamento: " & Cd_Lancamento & " foi Reprocessado por Falha Anterior",
                                   System.Reflection.MethodBase.GetCurrentMethod().Name, "", False)
            End If


            ' Reached only on success. After a failure the status keeps the text of the step that
            ' failed.
            Variaveis.st_Status.Text = "Pronto."
            System.Windows.Forms.Application.DoEvents()


            ' Exit Sub leaves through the Finally block, which then finds rs_ecf already Nothing
            ' and closes Rs_Select.
            Exit Sub

        Catch ex As Exception
            ' In web-service mode the exception is swallowed: nothing is logged and the caller
            ' sees a normal return.
            If X_Integracao_WebService = False Then

                ' Stamped only on the failure path; a successful run computes no elapsed time.
                t_fimArquivo = Now
                t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
                ' TotalMinutes and TotalSeconds each hold the full elapsed time, so a 90-second
                ' run reads 1.500000 minutos e 90.000000 segundos.
                Dim tempoTotalArquivoSaida As String = (t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos")

                ' The log entry receives the exception message, the method name, and the start,
                ' end and elapsed times.
                Call Gravar_Log_Exportacao(False, Variaveis.Ds_Nome_Arquivo_Log,
                                         frm_Integracao_Mivorio_Tributario.TreeView,
                                         ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name,
                                         "Inicio: " & t_inicioArquivo.ToString() & _
                                         "  Fim: " & t_fimArquivo.ToString() & _
                                         " Tempo Decorido: " & tempoTotalArquivoSaida, False)

                Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine _
                                & "Retorno WebService: " & retorno_envio_cfe, "frm_Integracao_WS_Mivorio_Tributario")
            End If
        Finally
            ' Masking State with adStateOpen tests only the open bit. Only these two recordsets
            ' are handled here; the section recordsets are closed inside their own steps.
            If Rs_Select IsNot Nothing AndAlso (Rs_Select.State And ObjectStateEnum.adStateOpen) <> 0 Then Rs_Select.Close()
            If rs_ecf IsNot Nothing AndAlso (rs_ecf.State And ObjectStateEnum.adStateOpen) <> 0 Then rs_ecf.Close()
        End Try


#End Region

    End Sub

    ''' <summary>
    ''' Adds a named parameter to the adapter's SELECT command. The parameter is created by that
    ''' command, so it is of the provider's own type. No DbType is set, so the provider infers it
    ''' from the value. Parameters are appended, so using the same name twice adds two entries.
    ''' </summary>
    Private Shared Sub AdicionarParametroConsulta(ByVal adp As DbDataAdapter, ByVal nome As String, ByVal valor As Object)
        Dim parametro As DbParameter = adp.SelectCommand.CreateParameter()
        parametro.ParameterName = nome
        ' Nothing is not replaced with DBNull here. Callers that mean SQL NULL pass DBNull.Value
        ' themselves, as the state lookup does.
        parametro.Value = valor
        ' The parameter joins the SelectCommand, so it takes effect when Fill runs that command.
        adp.SelectCommand.Parameters.Add(parametro)
    End Sub

#End Region

End Class

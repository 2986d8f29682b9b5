' Copies one outgoing invoice from the SQL Server side, read through ADODB recordsets on CnBanco,
' into the Firebird tax tables reached through ConexaoBancoDadosFireBird. Each target row is first
' looked up by key and then inserted or updated. Control runs in a fixed order: configuration
' flags, people and products, the LCTOFISSAI header, the per-CFOP totals, and then the optional
' sections that hang off that header. The origin key Chave_Historico, the header key and the
' nature list filled by the CFOP loop are state shared by the later sections. On success the
' Firebird key is written back to TBL_NOTAS_EMITIDAS; any exception is logged instead.
Imports ADODB
Imports QAssinador
Imports TalneTix.BD
Imports Ninject
Imports TalneTix.IntegracaoTributario.ContextoIntegracaoExportacao
Imports TalneTix.Negocios
Imports TalneTix.Repositorio
Imports TalneTix.Repositorio.Faturamentos
Imports TalneTix.Repositorio.Exportacoes.Tributario
Imports TalneTix.Entities.Exportacoes.Tributario
Imports TalneTix.Entities.Faturamento.Enumeradores
Imports nMivorio.Utils
Imports nMivorio.Tools

Partial Public Class Mivorio_Tributario

#Region "Lançamentos Fiscais de Saída"

    ''' <summary>
    ''' Exports one outgoing "other" invoice to the Firebird tax tables: people, products, the
    ''' header, totals per CFOP and rate, and then the optional detail sections. Each section reads
    ''' by key before writing, so running it again for the same Cd_Lancamento updates rows instead
    ''' of adding them, except where a section always inserts. X_Exportacao_Unica and
    ''' X_Integracao_WebService are only passed on to the observations export.
    ''' </summary>
    Public Sub LctoFisSai_Outras_Notas_Saidas(Cd_Lancamento As Integer,
                                              X_Exportacao_Unica As Boolean,
                                              X_Integracao_WebService As Boolean,
                                              Optional ByVal dataInicialIntegracao As Date = Nothing,
                                              Optional ByVal dataFinalIntegracao As Date = Nothing)

        ' Ds_Cfop is shared by the CFOP totals, the RS annexes, PIS/COFINS and substitution. Each
        ' of those sections rebuilds it from its own current row before binding it, so a value
        ' left over from an earlier section does not reach a later write. It is declared before
        ' the Try, although nothing in the Catch reads it.
        Dim Ds_Cfop As String = ""
        Dim Substituicao_Tributaria As String = String.Empty
        ' Libera_Memoria runs before the Try block. An exception raised inside it therefore
        ' reaches the caller directly instead of being logged by the handler at the end of this
        ' method, and the timer below has not started yet.
        Call Libera_Memoria()

        ' The start time is kept for the elapsed time written to the log when the export fails.
        t_inicioArquivo = Now

        ' Every section of the export sits inside this one Try. A failure in any of them skips all
        ' later sections and the final write-back to TBL_NOTAS_EMITIDAS. Within this method, then,
        ' CD_STATUS_INTEGRACAO_MIVORIO is set to 2 only after every step has run without raising.
        Try
            Dim SQL As String = ""
            Dim Nr_Item_Lcto_Fis_Contabil As Long = 0
            Dim Nr_Item_Lcto_Fis_Sai_Item As Long = 0
            ' Holds the two-letter state computed for the person lookup, and the same value is
            ' passed to Get_Municipio_Firebird. On the 1058 path with a null DS_UF it keeps its
            ' initial empty text, so the municipality lookup then receives an empty state rather
            ' than a null.
            Dim Estado_Municipio_IBGE As String = ""
            Dim SQL_TRB As String
            ' These two flags and Atualiza_Cliente are the only configuration values copied into
            ' variables. Every other section reads its own flag straight from the configuration
            ' recordset when it is tested, which is why that recordset stays open for almost the
            ' whole method.
            Dim X_Integrar, X_Natureza_Ja_Cadastrada As Boolean
            ' Despite its name, this recordset is opened on the people view in the first step and
            ' released right after it. The product step builds its own grouped query text and
            ' hands it to CadastrarAtualizarProdutos instead of opening it here.
            Dim Registros_Notas_Fiscais_Itens As New ADODB.Recordset
            Dim Registros_Notas_Fiscais_Seguro As New ADODB.Recordset
            Dim Registros_Notas_Fiscais_Adicional_NCM As New ADODB.Recordset
            Dim Registros_Notas_Fiscais_total As New ADODB.Recordset
            Dim Registros_Notas_Fiscais_Anexos As New ADODB.Recordset
            Dim Registros_Notas_Fiscais_Itens_PIS_COFINS As New ADODB.Recordset
            Dim Registros_Notas_Fiscais_Subst_Tribut As New ADODB.Recordset
            Dim Registros_Notas_Fiscais_Centro_Custo As New ADODB.Recordset
            ' TbFilial is opened and closed inside the cost-centre loop, once for every
            ' accounting-table row of every nature and cost-centre row. Each pass closes it first
            ' when its State is 1, so it is never opened twice.
            Dim TbFilial As New ADODB.Recordset
            Dim Registros_Notas_Fiscais_C114 As New ADODB.Recordset
            ' Read from X_WEBSERVICE_ATUALIZA_CLIENTE and used in one place, the condition that
            ' guards the person INSERT or UPDATE.
            Dim Atualiza_Cliente As Boolean
            ' The Firebird key of the header row. The header step sets it, either as a newly
            ' generated key or as the key already stored for Chave_Historico, and it stays 0 when
            ' the header view has no row. The CFOP totals use it directly as CHAVELCTOFISSAI, the
            ' items export and the observations receive it, and the final UPDATE writes it to
            ' CD_CHAVE_MIVORIO_TRIBUTARIO.
            Dim Nr_Item_Lcto_Fis_Sai As Long = 0

            ' Status messages are set before each query or write so the step in progress is
            ' visible on the form while the export runs.
            st_Status.Text = "Aguarde... Carregando Configurações."
            ' DoEvents processes pending window messages so the status text repaints. It also lets
            ' other clicks on the form run while the export is in progress.
            System.Windows.Forms.Application.DoEvents()
            ' The configuration recordset stays open until near the end of the method, because
            ' every optional section tests its own X_WEBSERVICE_* flag on this row. Only the first
            ' row is read; no MoveNext is ever called on it, so a second configuration row for the
            ' same company is ignored.
            Dim Registros_Empresas_Configuracao_Exportacao As New ADODB.Recordset

            Registros_Empresas_Configuracao_Exportacao.ActiveConnection = CnBanco
            ' A client-side cursor makes RecordCount a real row count. A server cursor may report
            ' -1, which the test below would treat as "no configuration".
            Registros_Empresas_Configuracao_Exportacao.CursorLocation = CursorLocationEnum.adUseClient
            ' Two company codes are in use in this method. Codigo_Empresa filters the SQL Server
            ' views and is passed to the integration service, while
            ' Codigo_Empresa_Mivorio_Tributario is written to every Firebird row and used in every
            ' Firebird lookup.
            SQL = "Select * FROM DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE (CD_EMPRESA = " & Codigo_Empresa & ")"
            ' Client-side cursors are always static in ADO, so adOpenDynamic here still yields a
            ' read-only snapshot of the configuration row. Every ADO query in the method is opened
            ' with the same connection, cursor location, cursor type and lock type.
            Registros_Empresas_Configuracao_Exportacao.Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            SQL = String.Empty
            ' With no configuration the user gets a message and the method returns. Nothing is
            ' logged, and the invoice status is left unchanged.
            If Registros_Empresas_Configuracao_Exportacao.RecordCount <= 0 Then
                ' This is the only path in the method that shows a message box. Every other
                ' failure goes through the Catch to the export log, so a batch run is interrupted
                ' only by a missing configuration.
                MsgBox("Nenhuma Configuração de Exportação Localizada!" & vbNewLine &
                       "Verifique As Configurações de Exportação da Empresa Atual" & vbNewLine &
                       "[Menu / Gerenciador Empresa / Configuração Exportação Contábil].", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                ' Only the configuration recordset has been opened at this point; the others were
                ' created with New but not opened, so closing this one is the only cleanup needed
                ' before leaving.
                Registros_Empresas_Configuracao_Exportacao.Close()
                Registros_Empresas_Configuracao_Exportacao = Nothing
                Exit Sub
            End If
            ' CBool raises on a null field, so a configuration row with a null flag ends in the
            ' Catch and is logged.
            X_Integrar = CBool(Registros_Empresas_Configuracao_Exportacao.Fields("X_WEBSERVICE_ATUALIZA_PRODUTO_SAIDA").Value)
            X_Natureza_Ja_Cadastrada = CBool(Registros_Empresas_Configuracao_Exportacao.Fields("X_WEBSERVICE_SAIDA_PRODUTO_REFERENCIA").Value)
            Atualiza_Cliente = CBool(Registros_Empresas_Configuracao_Exportacao.Fields("X_WEBSERVICE_ATUALIZA_CLIENTE").Value)

            '---------------------------------------------------------------
            ' Valida se deve ser integrado automaticamente de acordo com os documentos selecionados
            If Not _integracaoContabilBancoDadosServico.ValidarIntegracaoOutrasNotas(Cd_Lancamento) Then Return

            '---------------------------------------------------------------
            'Importação/Atualização das pessoas (Cliente, Fornecedor e Funcionários)
            If Registros_Empresas_Configuracao_Exportacao.Fields("X_WEBSERVICE_SAIDA_PESSOA").Value = True Then
                st_Status.Text = "Aguarde... Gerando Pessoas."
                System.Windows.Forms.Application.DoEvents()

                ' Inside this With block every .Fields call reads the people view, up to the End
                ' With that follows the close, including the calls passed into the parameter
                ' bindings.
                With Registros_Notas_Fiscais_Itens
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ' Cd_Lancamento is an Integer, so concatenating it keeps this filter numeric.
                    ' The view supplies the registration, sequence, state, country, address,
                    ' contact and rural-producer fields that the lookup and the parameter bindings
                    ' below read.
                    SQL = "Select * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_PESSOAS WHERE CD_LANCAMENTO = " & Cd_Lancamento
                    .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    SQL = String.Empty
                    ' Only the first row of the people view is used, because no MoveNext is called
                    ' on it.
                    If .RecordCount > 0 Then
                        st_Status.Text = "Aguarde... Pesquisando Pessoas."
                        System.Windows.Forms.Application.DoEvents()

                        Dim verificarPessoaExportadaAnteriormente As Integer = 0

                        ' For country 1058 the state comes from DS_UF; for any other country it
                        ' comes from Get_Estado_Entidade_Firebird. The same rule is repeated for
                        ' @SIGLAESTADO further down, and the two must stay in step, because the
                        ' UPDATE matches on the parameter while this lookup matched on the
                        ' computed state. A null DS_UF is stored as NULL, so the lookup
                        ' searches SIGLAESTADO IS NULL.
                        If .Fields("CD_PAIS_BACEN").Value = 1058 Then
                            If Not IsDBNull(.Fields("DS_UF").Value) Then
                                ' Left keeps at most two characters of DS_UF, so a longer value
                                ' such as "ABC" becomes "AB" both here and in the @SIGLAESTADO
                                ' binding further down, which applies the same Left.
                                Estado_Municipio_IBGE = Left(.Fields("DS_UF").Value, 2)
                            End If
                            ' Single quotes are doubled so the values stay inside their SQL
                            ' literals. NR_SEQUENCIAL is concatenated unquoted and must therefore
                            ' be numeric.
                            SQL = String.Format("Select * FROM PESSOA WHERE INSCRFEDERAL = '{0}' AND SEQUENCIA = {1} AND {2}",
                                                               Replace(Convert.ToString(Registros_Notas_Fiscais_Itens.Fields("NR_CPFCNPJ").Value), "'", "''"),
                                                               Registros_Notas_Fiscais_Itens.Fields("NR_SEQUENCIAL").Value,
                                                               If(IsDBNull(.Fields("DS_UF").Value), "SIGLAESTADO IS NULL", "SIGLAESTADO = '" & Replace(Convert.ToString(Estado_Municipio_IBGE), "'", "''") & "'")
                                                           )
                        Else
                            ' For a foreign entity the state comes from
                            ' Get_Estado_Entidade_Firebird applied to the country code and is cut
                            ' to two characters. The quoted-literal form in this branch has no IS
                            ' NULL case, so the lookup always compares SIGLAESTADO with text.
                            Estado_Municipio_IBGE = Left(Get_Estado_Entidade_Firebird(.Fields("CD_PAIS_BACEN").Value), 2)
                            SQL = "SELECT * FROM PESSOA WHERE INSCRFEDERAL = '" & Replace(Convert.ToString(.Fields("NR_CPFCNPJ").Value), "'", "''") & "' AND SEQUENCIA = " _
                                & .Fields("NR_SEQUENCIAL").Value & " AND SIGLAESTADO = '" & Replace(Convert.ToString(Estado_Municipio_IBGE), "'", "''") & "'"
                        End If
                        ' ObterAdapter wraps the SELECT text. The same adapter, FillSchema and
                        ' Fill sequence is used for every Firebird existence check in this method,
                        ' and only the resulting row count and the schema are used afterwards.
                        Dim adaptador = ConexaoBancoDadosFireBird.ObterAdapter(SQL)

                        Dim dataSet As New DataSet
                        ' FillSchema loads PESSOA's column definitions even when Fill returns no
                        ' rows. The table is then passed to every AdicionarParametro call that
                        ' follows.
                        adaptador.FillSchema(dataSet, SchemaType.Source, "PESSOA")
                        ' Fill loads any matching rows into the table that FillSchema described.
                        ' Nothing from the found row is read; only the row count decides between
                        ' INSERT and UPDATE, and the table is passed on as schema.
                        adaptador.Fill(dataSet, "PESSOA")

                        Dim tabela = dataSet.Tables("PESSOA")

                        ' No match means INSERT with a newly generated code. A match means UPDATE
                        ' by registration, sequence and state, which rewrites every row with those
                        ' three values.
                        If tabela.Rows.Count <= 0 Then
                            ' Every placeholder in the VALUES list has a matching
                            ' AdicionarParametro call below. Adding a column means adding it to
                            ' the column list, to the VALUES list, to the UPDATE text if it should
                            ' be refreshed on re-export, and binding it in the parameter section
                            ' that both branches share.
                            SQL = "INSERT INTO PESSOA " &
                                  "( CODIGOPESSOA, " &
                                  "  NOMEPESSOA, " &
                                  "  INSCRFEDERAL, " &
                                  "  SEQUENCIA, " &
                                  "  CODIGOMUNIC, " &
                                  "  CODIGOATIVFEDERAL, " &
                                  "  FORMADUPLICATAPARCELA, " &
                                  "  CODIGOUSUARIO, " &
                                  "  DATAHORALCTO, " &
                                  "  ENDERECOPESSOA, " &
                                  "  BAIRROENDERPESSOA, " &
                                  "  SIGLAESTADO, " &
                                  "  CEPENDERPESSOA, " &
                                  "  INSCRMUNIC, " &
                                  "  SUFRAMA, " &
                                  "  EMAIL, " &
                                  "  PAGINAINTERNET, " &
                                  "  LOGRADPESSOA, " &
                                  "  COMPLENDERPESSOA, " &
                                  "  NUMENDERPESSOA, " &
                                  "  DDDFONE, " &
                                  "  NUMEROFONE, " &
                                  "  TIPOINSCR, " &
                                  "  PRODUTRURAL, " &
                                  "  INSCRPROD, " &
                                  "  INSCRESTAD, " &
                                  "  TIPOFORNECEDOR, " &
                                  "  ALIQSIMPLESNACIONAL) " &
                                  "VALUES " &
                                  "            (@CODIGOPESSOA, " &
                                  "             @NOMEPESSOA, " &
                                  "             @INSCRFEDERAL, " &
                                  "             @SEQUENCIA, " &
                                  "             @CODIGOMUNIC, " &
                                  "             @CODIGOATIVFEDERAL, " &
                                  "             @FORMADUPLICATAPARCELA, " &
                                  "             @CODIGOUSUARIO, " &
                                  "             @DATAHORALCTO, " &
                                  "             @ENDERECOPESSOA, " &
                                  "             @BAIRROENDERPESSOA, " &
                                  "             @SIGLAESTADO, " &
                                  "             @CEPENDERPESSOA, " &
                                  "             @INSCRMUNIC, " &
                                  "             @SUFRAMA, " &
                                  "             @EMAIL, " &
                                  "             @PAGINAINTERNET, " &
                                  "             @LOGRADPESSOA, " &
                                  "             @COMPLENDERPESSOA, " &
                                  "             @NUMENDERPESSOA, " &
                                  "             @DDDFONE, " &
                                  "             @NUMEROFONE, " &
                                  "             @TIPOINSCR, " &
                                  "             @PRODUTRURAL, " &
                                  "             @INSCRPROD, " &
                                  "             @INSCRESTAD, " &
                                  "             @TIPOFORNECEDOR, " &
                                  "             @ALIQSIMPLESNACIONAL)"
                        Else
                            ' The key columns appear in both SET and WHERE with the same
                            ' parameters, so they are written back unchanged. CODIGOPESSOA is not
                            ' in the SET list, so an existing person keeps its code.
                            SQL = "UPDATE PESSOA " &
                                  "SET NOMEPESSOA = @NOMEPESSOA, " &
                                  "INSCRFEDERAL = @INSCRFEDERAL, " &
                                  "SEQUENCIA = @SEQUENCIA, " &
                                  "CODIGOMUNIC = @CODIGOMUNIC, " &
                                  "CODIGOATIVFEDERAL = @CODIGOATIVFEDERAL, " &
                                  "FORMADUPLICATAPARCELA = @FORMADUPLICATAPARCELA, " &
                                  "CODIGOUSUARIO = @CODIGOUSUARIO, " &
                                  "DATAHORALCTO = @DATAHORALCTO, " &
                                  "ENDERECOPESSOA = @ENDERECOPESSOA, " &
                                  "BAIRROENDERPESSOA = @BAIRROENDERPESSOA, " &
                                  "SIGLAESTADO = @SIGLAESTADO, " &
                                  "CEPENDERPESSOA = @CEPENDERPESSOA, " &
                                  "INSCRMUNIC = @INSCRMUNIC, " &
                                  "SUFRAMA = @SUFRAMA, " &
                                  "EMAIL = @EMAIL, " &
                                  "PAGINAINTERNET = @PAGINAINTERNET, " &
                                  "LOGRADPESSOA = @LOGRADPESSOA, " &
                                  "COMPLENDERPESSOA = @COMPLENDERPESSOA, " &
                                  "NUMENDERPESSOA = @NUMENDERPESSOA, " &
                                  "DDDFONE = @DDDFONE, " &
                                  "NUMEROFONE = @NUMEROFONE, " &
                                  "TIPOINSCR = @TIPOINSCR, " &
                                  "PRODUTRURAL = @PRODUTRURAL, " &
                                  "INSCRPROD = @INSCRPROD, " &
                                  "TIPOFORNECEDOR = @TIPOFORNECEDOR, " &
                                  "ALIQSIMPLESNACIONAL = @ALIQSIMPLESNACIONAL, " &
                                  "INSCRESTAD = @INSCRESTAD " &
                                  "WHERE INSCRFEDERAL = @INSCRFEDERAL " &
                                  "AND SEQUENCIA = @SEQUENCIA " &
                                  "AND SIGLAESTADO IS NOT DISTINCT FROM @SIGLAESTADO"
                        End If


                        If Atualiza_Cliente Or verificarPessoaExportadaAnteriormente = 0 Then

                            ' The command is created from whichever text was chosen above, so the
                            ' set of placeholders it expects depends on that branch. Parameters
                            ' are then added one by one against the PESSOA schema held in tabela.
                            Dim comando = ConexaoBancoDadosFireBird.CriarComando(SQL)

                            ' @CODIGOPESSOA exists only in the INSERT text, so it is bound only
                            ' when no row was found.
                            If Not dataSet.Tables("PESSOA").Rows.Count > 0 Then
                                ' Get_Max_Pessoa_Firebird supplies the code for a new person. It
                                ' is called only on this path, so an existing person is never
                                ' given a new code by a later export of the same invoice.
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOPESSOA", Get_Max_Pessoa_Firebird, tabela)
                            End If

                            ' Each Left cuts text to its column width. A 60-character name, for
                            ' example, is stored as its first 50 characters; addresses keep 40,
                            ' districts 30, and e-mail and home page 100.
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@NOMEPESSOA", Left(.Fields("DS_ENTIDADE").Value, 50), tabela)
                            ' Registration and sequence are bound as read from the view. In the
                            ' UPDATE branch these same parameters also form the WHERE clause, so
                            ' they must equal the values the lookup above used, or the UPDATE
                            ' matches no row and nothing is changed.
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@INSCRFEDERAL", .Fields("NR_CPFCNPJ").Value, tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@SEQUENCIA", .Fields("NR_SEQUENCIAL").Value, tabela)
                            ' The municipality is resolved with the state computed for the lookup
                            ' above, not with the parameter bound to @SIGLAESTADO.
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOMUNIC", Get_Municipio_Firebird(.Fields("CD_RAIS").Value, Estado_Municipio_IBGE), tabela)
                            ' Activity code and invoice-split form are bound as null and the user
                            ' code as 0 for both new and existing people, so an UPDATE also clears
                            ' any values previously stored in those columns on the Firebird side.
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOATIVFEDERAL", DBNull.Value, tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@FORMADUPLICATAPARCELA", DBNull.Value, tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOUSUARIO", 0, tabela)
                            ' Dt_Servidor stamps the write time. The header step binds the same
                            ' value to DATAHORALCTOFIS, so a person and its header written in one
                            ' run carry the same time.
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@DATAHORALCTO", Dt_Servidor, tabela)
                            ' Each optional text field follows the same rule: a null in the view
                            ' becomes DBNull, otherwise the value is cut with Left to the width
                            ' used for that column.
                            If Not IsDBNull(.Fields("DS_ENDERECO").Value) Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ENDERECOPESSOA", Left(.Fields("DS_ENDERECO").Value, 40), tabela)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ENDERECOPESSOA", DBNull.Value, tabela)
                            End If
                            If Not IsDBNull(.Fields("DS_BAIRRO").Value) Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@BAIRROENDERPESSOA", Left(.Fields("DS_BAIRRO").Value, 30), tabela)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@BAIRROENDERPESSOA", DBNull.Value, tabela)
                            End If
                            If .Fields("CD_PAIS_BACEN").Value = 1058 Then
                                If Not IsDBNull(.Fields("DS_UF").Value) Then
                                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@SIGLAESTADO", Left(.Fields("DS_UF").Value, 2), tabela)
                                Else
                                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@SIGLAESTADO", DBNull.Value, tabela)
                                End If
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@SIGLAESTADO", Left(Get_Estado_Entidade_Firebird(.Fields("CD_PAIS_BACEN").Value), 2), tabela)
                            End If
                            If Not IsDBNull(.Fields("NR_CEP").Value) Then
                                ' FormatCepTributario formats the postal code first, and Left then
                                ' keeps at most 10 characters of the formatted result.
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CEPENDERPESSOA", Left(FormatCepTributario(.Fields("NR_CEP").Value), 10), tabela)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CEPENDERPESSOA", DBNull.Value, tabela)
                            End If
                            ' Municipal registration keeps at most 25 characters, and the SUFRAMA
                            ' registration just below keeps at most 9.
                            If Not IsDBNull(.Fields("NR_INSCMUNICIPAL").Value) Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@INSCRMUNIC", Left(.Fields("NR_INSCMUNICIPAL").Value, 25), tabela)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@INSCRMUNIC", DBNull.Value, tabela)
                            End If
                            If Not IsDBNull(.Fields("NR_IE_SUFRAMA").Value) Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@SUFRAMA", Left(.Fields("NR_IE_SUFRAMA").Value, 9), tabela)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@SUFRAMA", DBNull.Value, tabela)
                            End If
                            If Not IsDBNull(.Fields("DS_EMAIL").Value) Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@EMAIL", Left(.Fields("DS_EMAIL").Value, 100), tabela)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@EMAIL", DBNull.Value, tabela)
                            End If
                            If Not IsDBNull(.Fields("DS_HOME_PAGE").Value) Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@PAGINAINTERNET", Left(.Fields("DS_HOME_PAGE").Value, 100), tabela)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@PAGINAINTERNET", DBNull.Value, tabela)
                            End If
                            If Not IsDBNull(.Fields("DS_COMPLEMENTO").Value) Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@LOGRADPESSOA", Left(.Fields("DS_COMPLEMENTO").Value, 15), tabela)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@LOGRADPESSOA", DBNull.Value, tabela)
                            End If
                            If Not IsDBNull(.Fields("DS_COMPLEMENTO").Value) Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@COMPLENDERPESSOA", Left(.Fields("DS_COMPLEMENTO").Value, 20), tabela)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@COMPLENDERPESSOA", DBNull.Value, tabela)
                            End If
                            ' A non-numeric house number such as "S/N" is sent as null.
                            If IsNumeric(.Fields("NR_NUMERO").Value) Then ' O campo precisa ser numérico
                                ' IsNumeric accepts text such as "123", which is bound unchanged;
                                ' a value such as "12A" fails the test and is sent as null, as is
                                ' a null field.
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@NUMENDERPESSOA", .Fields("NR_NUMERO").Value, tabela)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@NUMENDERPESSOA", DBNull.Value, tabela)
                            End If
                            If IsNumeric(.Fields("NR_DDD").Value) Then ' O campo precisa ser númerico
                                ' Only the first three characters of the area code are kept.
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@DDDFONE", Mid(.Fields("NR_DDD").Value, 1, 3), tabela)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@DDDFONE", DBNull.Value, tabela)
                            End If
                            If Not IsDBNull(.Fields("NR_TELEFONE").Value) Then
                                ' Hyphens are removed and the first eight characters are kept,
                                ' only if the result is numeric. For example, "3333-4444" gives
                                ' "33334444", and "99999-8888" gives "99999888".
                                If IsNumeric(Mid(Replace(.Fields("NR_TELEFONE").Value, "-", ""), 1, 8)) Then 'O campo precisa ser númerico
                                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@NUMEROFONE", Mid(Replace(.Fields("NR_TELEFONE").Value, "-", ""), 1, 8), tabela)
                                Else
                                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@NUMEROFONE", DBNull.Value, tabela)
                                End If
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@NUMEROFONE", DBNull.Value, tabela)
                            End If
                            ' Only the masked 18-character form, as in "00.000.000/0000-00", gives
                            ' TIPOINSCR 2. Every other length gives 1, including an unmasked
                            ' 14-digit number.
                            If Len(.Fields("NR_CPFCNPJ").Value) = 18 Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@TIPOINSCR", 2, tabela)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@TIPOINSCR", 1, tabela)
                            End If
                            ' For a rural producer the state registration goes to INSCRPROD and
                            ' INSCRESTAD is null. For anyone else it is the other way round.
                            If .Fields("X_PRODUTOR_RURAL").Value = True Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@PRODUTRURAL", 1, tabela)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@PRODUTRURAL", 0, tabela)
                            End If
                            If .Fields("X_PRODUTOR_RURAL").Value = True Then
                                If Not IsDBNull(.Fields("NR_IE").Value) Then
                                    ' The state registration keeps at most 25 characters in
                                    ' whichever of the two columns receives it.
                                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@INSCRPROD", Left(.Fields("NR_IE").Value, 25), tabela)
                                Else
                                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@INSCRPROD", DBNull.Value, tabela)
                                End If
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@INSCRPROD", DBNull.Value, tabela)
                            End If
                            If .Fields("X_PRODUTOR_RURAL").Value = True Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@INSCRESTAD", DBNull.Value, tabela)
                            Else
                                If Not IsDBNull(.Fields("NR_IE").Value) Then
                                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@INSCRESTAD", Left(.Fields("NR_IE").Value, 25), tabela)
                                Else
                                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@INSCRESTAD", DBNull.Value, tabela)

                                End If
                            End If
                            ' TIPOFORNECEDOR is passed through from the view as it stands, and
                            ' ALIQSIMPLESNACIONAL is always written as 0, so an UPDATE also resets
                            ' any rate stored for an existing person.
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@TIPOFORNECEDOR", .Fields("TIPOFORNECEDOR").Value, tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ALIQSIMPLESNACIONAL", 0, tabela)

                            ' ExecutarComando runs the INSERT or UPDATE chosen above; this is the
                            ' single Firebird write of the people step.
                            ConexaoBancoDadosFireBird.ExecutarComando(comando)

                        End If
                    End If
                    ' The recordset is closed whether or not the people view returned a row.
                    .Close()
                End With
                Registros_Notas_Fiscais_Itens = Nothing
            End If
            '---------------------------------------------------------------
            '-- Cadastrar produtos
            '---------------------------------------------------------------
            If Registros_Empresas_Configuracao_Exportacao.Fields("X_WEBSERVICE_SAIDA_PRODUTO").Value = True Then

                ' Product registration is delegated entirely to CadastrarAtualizarProdutos; this
                ' method only builds the grouped query text and passes it with the two
                ' configuration flags.
                st_Status.Text = "Aguarde... Pesquisando Cadastro de Produtos - Itens."
                System.Windows.Forms.Application.DoEvents()

                ' Grouping by every selected column gives one row per distinct product record, so
                ' a material that appears on several lines is registered once. Any column added to
                ' the SELECT must also be added to the GROUP BY. ISNULL turns missing SPED credit
                ' or debit codes into empty text.
                SQL_TRB = "SELECT CD_MATERIAL, " &
                          "       DS_MATERIAL, " &
                          "       NR_CPFCNPJ_EMPRESA, " &
                          "       CD_NCM, " &
                          "       CD_GRUPO_MIVORIO_TRIBUTARIO, " &
                          "       DS_UNIDADE, " &
                          "       CD_TIPO_ITEM, " &
                          "       CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA, " &
                          "       CD_SITTRIBUTARIA_PIS_COFINS_SAIDA, " &
                          "       ISNULL(CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS, '') AS CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS, " &
                          "       ISNULL(CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS, '') AS CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS, " &
                          "       AL_PIS_DACON, " &
                          "       AL_COFINS_DACON, " &
                          "       CD_TIPO_APURACAO_DACON, " &
                          "       CD_MATERIAL_DACON, " &
                          "       X_GERA_DACON, " &
                          "       AL_PIS_DACON_ENTRADA, " &
                          "       AL_COFINS_DACON_ENTRADA, " &
                          "       CD_REFERENCIA, " &
                          "       DS_ABREVIATURA, " &
                          "       CD_CODBARRA, " &
                          "       CD_CONTA_CONTABIL_SPED, " &
                          "       UNIDADEMEDIDA, " &
                          "       CD_PLANO_CONTA_RECEITA_EFD, " &
                          "       CD_PLANO_CONTA_DESPESA_EFD " &
                          "FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ITENS " &
                          "WHERE CD_LANCAMENTO = " & Cd_Lancamento & " " &
                          "GROUP BY CD_MATERIAL, " &
                          "         DS_MATERIAL, " &
                          "         NR_CPFCNPJ_EMPRESA, " &
                          "         CD_NCM, " &
                          "         CD_GRUPO_MIVORIO_TRIBUTARIO, " &
                          "         DS_UNIDADE, " &
                          "         CD_TIPO_ITEM, " &
                          "         CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA, " &
                          "         CD_SITTRIBUTARIA_PIS_COFINS_SAIDA, " &
                          "         CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS, " &
                          "         CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS, " &
                          "         AL_PIS_DACON, " &
                          "         AL_COFINS_DACON, " &
                          "         CD_TIPO_APURACAO_DACON, " &
                          "         CD_MATERIAL_DACON, " &
                          "         X_GERA_DACON, " &
                          "         AL_PIS_DACON_ENTRADA, " &
                          "         AL_COFINS_DACON_ENTRADA, " &
                          "         CD_REFERENCIA, " &
                          "         DS_ABREVIATURA, " &
                          "         CD_CODBARRA, " &
                          "         CD_CONTA_CONTABIL_SPED, " &
                          "         UNIDADEMEDIDA, " &
                          "         CD_PLANO_CONTA_RECEITA_EFD, " &
                          "         CD_PLANO_CONTA_DESPESA_EFD"

                ' The same X_Natureza_Ja_Cadastrada flag later decides whether PIS/COFINS, DIFAL
                ' and substitution rows carry CD_MATERIAL or the code found by CD_REFERENCIA.
                ' Product registration and those sections must use the same choice.
                CadastrarAtualizarProdutos(SQL_TRB, X_Natureza_Ja_Cadastrada, X_Integrar)
            End If
            '-------------------------------------------------------------------------------------------------------------------
            'Inclusão no Lançamento Fiscal Saída DA SAIDA
            '------------------------------------------------------------------------------------------------------------------ 
            st_Status.Text = "Aguarde... Pesquisando Cabeçalho do Lançamento."
            System.Windows.Forms.Application.DoEvents()

            '---------------------------------------------------------------
            ' Buscar informações do Cabeçalho
            Dim frete As String = 9
            ' The header recordset stays open until near the end of the method. The CFOP totals,
            ' PIS/COFINS, DIFAL, substitution, receipt and items sections read DT_EMISSAO,
            ' CD_STATUS, DS_UF_ORIGEM or X_CUPOM_REFERENCIADO from its current row, so it must not
            ' be closed or moved before they run.
            Dim Registros_Lancamentos_Outros_Creditos As New ADODB.Recordset
            ' These defaults stay in place when the header view returns no rows. In that case the
            ' later lookups search CHAVEORIGEM "0", and the final UPDATE writes key 0 back to the
            ' invoice.
            Dim Chave_Historico As String = "0"
            ' Outras_Ipi and Isentas_Ipi are Strings that receive 0 or the results of
            ' Valida_CSTIPI. VB converts on assignment, and CDbl turns them back into numbers when
            ' they are bound to the header.
            Dim Outras_Ipi As String = "0"
            Dim Isentas_Ipi As String = "0"

            With Registros_Lancamentos_Outros_Creditos
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' The header view is filtered by the same Cd_Lancamento. Only its first row is
                ' used, because no MoveNext is called on this recordset anywhere in the method.
                SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_SAIDAS WHERE CD_LANCAMENTO = " & Cd_Lancamento
                .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                SQL = String.Empty
                ' With no header row the whole block is skipped, including the header write and
                ' the observations export, and the later sections then look up the default key
                ' "0".
                If .RecordCount > 0 Then
                    st_Status.Text = "Aguarde... Gerando Cabeçalho do Lançamento."
                    System.Windows.Forms.Application.DoEvents()

                    ' Chave_Historico is the only link between this invoice and its LCTOFISSAI
                    ' row. For example, lançamento 1234 gives "QEMP_SAI_OUT_1234". Every later
                    ' section looks the header key up again by this text, so changing the prefix
                    ' makes a re-export insert a second header instead of updating the first.
                    Chave_Historico = "QEMP_SAI_OUT_" & .Fields("CD_LANCAMENTO").Value
                    Outras_Ipi = 0
                    Isentas_Ipi = 0

                    ' The IPI split depends on the header. A zero IPI base calls Valida_CSTIPI in
                    ' mode 1, a total different from the base uses mode 2, and a total equal to
                    ' the base leaves both values at zero.
                    If .Fields("VL_BASE_IPI").Value = 0 Then

                        ' Valida_CSTIPI is called once per value with the field name, the document
                        ' type "NFO" and the mode; the two calls in each branch differ only in the
                        ' field name they ask for.
                        Outras_Ipi = Valida_CSTIPI(Cd_Lancamento, "Vl_OutrasIPI", "NFO", 1)
                        Isentas_Ipi = Valida_CSTIPI(Cd_Lancamento, "Vl_IsentasIPI", "NFO", 1)

                    ElseIf CDbl(.Fields("VL_TOTAL").Value) <> CDbl(.Fields("VL_BASE_IPI").Value) Then

                        Outras_Ipi = Valida_CSTIPI(Cd_Lancamento, "Vl_OutrasIPI", "NFO", 2)
                        Isentas_Ipi = Valida_CSTIPI(Cd_Lancamento, "Vl_IsentasIPI", "NFO", 2)

                    Else
                        Outras_Ipi = 0
                        Isentas_Ipi = 0
                    End If

                    ' Status 4 overrides whatever the block above computed. It has to stay after
                    ' that block, or the zeroing would be undone.
                    If .Fields("CD_STATUS").Value = 4 Then
                        Outras_Ipi = 0
                        Isentas_Ipi = 0
                    End If

                    ' Source freight codes are remapped: 0 becomes 1, 1 becomes 2, 2 becomes 0,
                    ' and 9 or any other value becomes 9. The variable is a String initialised to
                    ' "9", so an invoice with no header row also exports modality 9.
                    Select Case .Fields("CD_FRETE").Value
                        Case 0
                            frete = 1
                        Case 1
                            frete = 2
                        Case 2
                            frete = 0
                        Case 9
                            frete = 9
                        Case Else
                            frete = 9
                    End Select


                    '---------------------------------------------------------------
                    'Inclusão/Atualização do cabeçalho do lançamento fiscal saída
                    SQL = "SELECT * FROM LCTOFISSAI WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND CHAVEORIGEM = '" & Replace(Chave_Historico, "'", "''") & "'"

                    ' The lookup is by company and origin key only, not by invoice number or
                    ' series, so a header whose number changes on the SQL Server side is still
                    ' found and updated in place on a re-export.
                    Dim adaptador = ConexaoBancoDadosFireBird.ObterAdapter(SQL)

                    Dim dataSet As New DataSet
                    adaptador.FillSchema(dataSet, SchemaType.Source, "LCTOFISSAI")
                    adaptador.Fill(dataSet, "LCTOFISSAI")

                    Dim tabela = dataSet.Tables("LCTOFISSAI")

                    ' With no row for this company and origin key, a new header is inserted;
                    ' otherwise it is updated. The UPDATE text does not set CHAVELCTOFISSAI,
                    ' CODIGOHISTFIS or COMPLHIST. The history code and complementary text are
                    ' therefore written only on the first export, and later runs leave them
                    ' unchanged.
                    If tabela.Rows.Count <= 0 Then

                        ' The column list and the VALUES list must stay in the same order, column
                        ' for placeholder, because the INSERT pairs them by position.
                        SQL = "INSERT INTO LCTOFISSAI (" &
                              " CODIGOEMPRESA, " &
                              " CHAVELCTOFISSAI, " &
                              " CODIGOESTAB, " &
                              " CODIGOPESSOA, " &
                              " CONTRIBUINTE, " &
                              " ACRESCIMOFINANCEIRO, " &
                              " NUMERONF, " &
                              " NUMERONFFINAL, " &
                              " ESPECIENF, " &
                              " SERIENF, " &
                              " SUBSERIENF, " &
                              " DATALCTOFIS, " &
                              " VALORCONTABIL, " &
                              " BASECALCULOIPI, " &
                              " VALORIPI, " &
                              " ISENTASIPI, " &
                              " OUTRASIPI, " &
                              " SIGLAESTADOORIGEM, " &
                              " CODIGOHISTFIS, " &
                              " COMPLHIST, " &
                              " CODIGOTIPODCTOSINTEGRA, " &
                              " CDMODELO, " &
                              " VLRDESC, " &
                              " VLRABATNTRIB, " &
                              " VLRFRETE, " &
                              " VLRSEGURO, " &
                              " VLROUTRDESP, " &
                              " EMITENTENF, " &
                              " CHAVENFESAI, " &
                              " CHAVENFESAIREF, " &
                              " MODALIDADEFRETE, " &
                              " INDPAGTO, " &
                              " CDSITUACAO, " &
                              " CANCELADA, " &
                              " CONCILIADA, " &
                              " ADICIONALISS, " &
                              " CODIGOUSUARIO, " &
                              " DATAHORALCTOFIS, " &
                              " CHAVEORIGEM, " &
                              " ORIGEMDADO, " &
                              " FINALIDADEOPERACAO, " &
                              " MEIOPAGAMENTO, " &
                              " DATAPRESTACAOSERVICO " &
                              " )" &
                              "VALUES                 (@CODIGOEMPRESA, " &
                              "                        @CHAVELCTOFISSAI, " &
                              "                        @CODIGOESTAB, " &
                              "                        @CODIGOPESSOA, " &
                              "                        @CONTRIBUINTE, " &
                              "                        @ACRESCIMOFINANCEIRO, " &
                              "                        @NUMERONF, " &
                              "                        @NUMERONFFINAL, " &
                              "                        @ESPECIENF, " &
                              "                        @SERIENF, " &
                              "                        @SUBSERIENF, " &
                              "                        @DATALCTOFIS, " &
                              "                        @VALORCONTABIL, " &
                              "                        @BASECALCULOIPI, " &
                              "                        @VALORIPI, " &
                              "                        @ISENTASIPI, " &
                              "                        @OUTRASIPI, " &
                              "                        @SIGLAESTADOORIGEM, " &
                              "                        @CODIGOHISTFIS, " &
                              "                        @COMPLHIST, " &
                              "                        @CODIGOTIPODCTOSINTEGRA, " &
                              "                        @CDMODELO, " &
                              "                        @VLRDESC, " &
                              "                        @VLRABATNTRIB, " &
                              "                        @VLRFRETE, " &
                              "                        @VLRSEGURO, " &
                              "                        @VLROUTRDESP, " &
                              "                        @EMITENTENF, " &
                              "                        @CHAVENFESAI, " &
                              "                        @CHAVENFESAIREF, " &
                              "                        @MODALIDADEFRETE, " &
                              "                        @INDPAGTO, " &
                              "                        @CDSITUACAO, " &
                              "                        @CANCELADA, " &
                              "                        @CONCILIADA, " &
                              "                        @ADICIONALISS, " &
                              "                        @CODIGOUSUARIO, " &
                              "                        @DATAHORALCTOFIS, " &
                              "                        @CHAVEORIGEM, " &
                              "                        @ORIGEMDADO, " &
                              "                        @FINALIDADEOPERACAO, " &
                              "                        @MEIOPAGAMENTO, " &
                              "                        @DATAPRESTACAOSERVICO" &
                              ")"
                    Else
                        ' CODIGOEMPRESA and CHAVEORIGEM appear both in SET and in WHERE with the
                        ' same parameters, so the row keeps its identity while every other listed
                        ' column is overwritten on each export.
                        SQL = "UPDATE LCTOFISSAI SET " &
                              " CODIGOEMPRESA = @CODIGOEMPRESA, " &
                              " CODIGOESTAB = @CODIGOESTAB, " &
                              " CODIGOPESSOA = @CODIGOPESSOA, " &
                              " NUMERONF = @NUMERONF, " &
                              " NUMERONFFINAL = @NUMERONFFINAL, " &
                              " ESPECIENF = @ESPECIENF, " &
                              " SERIENF = @SERIENF, " &
                              " SUBSERIENF = @SUBSERIENF, " &
                              " DATALCTOFIS = @DATALCTOFIS, " &
                              " VALORCONTABIL = @VALORCONTABIL, " &
                              " BASECALCULOIPI = @BASECALCULOIPI, " &
                              " VALORIPI = @VALORIPI, " &
                              " ISENTASIPI = @ISENTASIPI, " &
                              " OUTRASIPI = @OUTRASIPI, " &
                              " CONTRIBUINTE = @CONTRIBUINTE, " &
                              " SIGLAESTADOORIGEM = @SIGLAESTADOORIGEM, " &
                              " CODIGOTIPODCTOSINTEGRA = @CODIGOTIPODCTOSINTEGRA, " &
                              " CDMODELO = @CDMODELO, " &
                              " ACRESCIMOFINANCEIRO = @ACRESCIMOFINANCEIRO, " &
                              " VLRDESC = @VLRDESC, " &
                              " VLRABATNTRIB = @VLRABATNTRIB, " &
                              " VLRFRETE = @VLRFRETE, " &
                              " VLRSEGURO = @VLRSEGURO, " &
                              " VLROUTRDESP = @VLROUTRDESP, " &
                              " EMITENTENF = @EMITENTENF, " &
                              " CHAVENFESAI = @CHAVENFESAI, " &
                              " CHAVENFESAIREF = @CHAVENFESAIREF, " &
                              " MODALIDADEFRETE = @MODALIDADEFRETE, " &
                              " INDPAGTO = @INDPAGTO, " &
                              " CDSITUACAO = @CDSITUACAO, " &
                              " CANCELADA = @CANCELADA, " &
                              " CONCILIADA = @CONCILIADA, " &
                              " ADICIONALISS = @ADICIONALISS, " &
                              " CODIGOUSUARIO = @CODIGOUSUARIO, " &
                              " DATAHORALCTOFIS = @DATAHORALCTOFIS, " &
                              " CHAVEORIGEM = @CHAVEORIGEM, " &
                              " ORIGEMDADO = @ORIGEMDADO, " &
                              " FINALIDADEOPERACAO = @FINALIDADEOPERACAO, " &
                              " MEIOPAGAMENTO = @MEIOPAGAMENTO, " &
                              " DATAPRESTACAOSERVICO = @DATAPRESTACAOSERVICO " &
                              "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CHAVEORIGEM = @CHAVEORIGEM "
                    End If

                    ' Parameters are added only after the branch is known, all against the
                    ' LCTOFISSAI schema loaded above.
                    Dim comando = ConexaoBancoDadosFireBird.CriarComando(SQL)

                    ' Only the INSERT branch binds the new key, the history code and the
                    ' complementary text. The UPDATE branch just reads the existing key into
                    ' Nr_Item_Lcto_Fis_Sai, which the observations call, the item export and the
                    ' final write-back all use.
                    If Not dataSet.Tables("LCTOFISSAI").Rows.Count > 0 Then
                        ' Se não encontrour na base, gera uma nova chave
                        Nr_Item_Lcto_Fis_Sai = Get_Max_Lcto_Fis_Sai_Firebird(Codigo_Empresa_Mivorio_Tributario)
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CHAVELCTOFISSAI", Nr_Item_Lcto_Fis_Sai, tabela)
                        ' A null CD_MENSAGEM is bound as DBNull, so the header is inserted without
                        ' a history code; otherwise the message code is stored as it stands.
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOHISTFIS", If(IsDBNull(.Fields("CD_MENSAGEM").Value), DBNull.Value, .Fields("CD_MENSAGEM").Value), tabela)

                        '---------------------------------------------------------------
                        'Inclusão do texto complementar do histórico contábil
                        Dim Ds_Obs_Ger As String = If(IsDBNull(.Fields("DS_OBS").Value) = True, "", .Fields("DS_OBS").Value)
                        ' Buscar Observação automática da Natureza de Operação/CFOP
                        Ds_Obs_Ger = String.Format("{0} {1}", Ds_Obs_Ger, BuscarObservacaoNatureza(Cd_Lancamento))
                        ' String.Format always puts a space between the two parts, so the Trim
                        ' test is what detects that both are empty. When DS_OBS is null but the
                        ' nature observation is not, the stored text starts with that space.
                        If Trim(Ds_Obs_Ger) <> "" Then
                            ' Text longer than 150 characters is cut to its first 150; for
                            ' example, a 180-character note loses its last 30 characters.
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@COMPLHIST", If(Ds_Obs_Ger.Length > 150, Ds_Obs_Ger.Substring(0, 150), Ds_Obs_Ger), tabela)
                        Else
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@COMPLHIST", DBNull.Value, tabela)
                        End If
                    Else
                        ' Se já exportada anteriormente, buscar a chave para atualizar
                        Nr_Item_Lcto_Fis_Sai = Get_Chave_Lcto_Fis_Sai_Firebird(Chave_Historico, Codigo_Empresa_Mivorio_Tributario)
                    End If

                    Dim referenciaDocumentoModelo As String = .Fields("NR_DOCUMENTO").Value

                    ' The Firebird company code is written here, and the UPDATE text also uses
                    ' this parameter in its WHERE clause.
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, tabela)
                    ' The establishment code comes from CD_FILIAL_MIVORIO on the header view.
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOESTAB", .Fields("CD_FILIAL_MIVORIO").Value, tabela)
                    ' The person is found by the same registration, sequence, state and rural flag
                    ' that the people step used. If that step is turned off, the person has to
                    ' exist already.
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOPESSOA", Get_Pessoa_Firebird(.Fields("NR_CPFCNPJ_FORNECEDOR").Value, .Fields("NR_SEQUENCIAL").Value, .Fields("CD_PAIS_BACEN").Value, .Fields("DS_UF_ORIGEM").Value, .Fields("X_PRODUTOR_RURAL").Value), tabela)
                    ' Start and end number receive the same document number, so each header row
                    ' describes exactly one invoice.
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@NUMERONF", .Fields("NR_DOCUMENTO").Value, tabela)
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@NUMERONFFINAL", .Fields("NR_DOCUMENTO").Value, tabela)
                    ' "NF/NFE" is sent as "NF"; every other species is sent unchanged.
                    If .Fields("DS_ESPECIE_NF").Value = "NF/NFE" Then
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ESPECIENF", "NF", tabela)
                    ElseIf Nr_Tipo_Empresa = 10 And .Fields("DS_ESPECIE_NF").Value = "NF/NFE" Then
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ESPECIENF", "NFE", tabela)
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ESPECIENF", .Fields("DS_ESPECIE_NF").Value, tabela)
                    End If
                    ' The DANFE series is bound unchanged, with no truncation or null check.
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@SERIENF", .Fields("NR_SERIE_DANFE").Value, tabela)

                    ' A null, empty or blank sub-series is sent as null; anything else keeps its
                    ' first two characters.
                    If Not IsDBNull(.Fields("DS_SUBSERIE").Value) AndAlso Not String.IsNullOrEmpty(.Fields("DS_SUBSERIE").Value) AndAlso Not String.IsNullOrWhiteSpace(.Fields("DS_SUBSERIE").Value) Then
                        If Trim(.Fields("DS_SUBSERIE").Value) <> "" Then
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@SUBSERIENF", Left(.Fields("DS_SUBSERIE").Value, 2), tabela)
                        Else
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@SUBSERIENF", DBNull.Value, tabela)
                        End If
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@SUBSERIENF", DBNull.Value, tabela)
                    End If

                    ' The date is sent as text in "dd-MM-yyyy" form, not as a date value.
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@DATALCTOFIS", Format(CDate(.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"), tabela)

                    ' Amounts are exported only for status 2 when the NF-e return code is not in
                    ' nrRetorno; any other invoice is sent with zeros. This test is repeated for
                    ' each monetary field here and in the CFOP totals, so a change to it must be
                    ' made in every copy.
                    If .Fields("CD_STATUS").Value = 2 AndAlso Not nrRetorno.Contains(.Fields("CD_STATUS_NFE_RETORNO").Value) Then
                        ' The contábil value comes from the integration service, computed from the
                        ' invoice and the SQL Server company code rather than taken from VL_TOTAL
                        ' on the view.
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALORCONTABIL", _integracaoContabilBancoDadosServico. _
                            CalcularValorContabilCabecalhoOutrasNotasVenda(Cd_Lancamento, Codigo_Empresa), tabela)
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALORCONTABIL", 0, tabela)
                    End If

                    If .Fields("CD_STATUS").Value = 2 AndAlso Not nrRetorno.Contains(.Fields("CD_STATUS_NFE_RETORNO").Value) Then
                        ' IPI base and IPI value are likewise computed by the integration service
                        ' from Cd_Lancamento, not read from the view.
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@BASECALCULOIPI", _integracaoContabilBancoDadosServico. _
                            CalcularBaseCalculoIpiOutrasNotasVenda(Cd_Lancamento), tabela)
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALORIPI", _integracaoContabilBancoDadosServico. _
                            CalcularIpiOutrasNotasVenda(Cd_Lancamento), tabela)
                        ' The strings set by the IPI split above are converted back to numbers
                        ' with CDbl here; a value of 0 from the defaults gives 0.0.
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ISENTASIPI", CDbl(Isentas_Ipi), tabela)
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@OUTRASIPI", CDbl(Outras_Ipi), tabela)
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALORCONTABIL", 0, tabela)
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@BASECALCULOIPI", 0, tabela)
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALORIPI", 0, tabela)
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ISENTASIPI", 0, tabela)
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@OUTRASIPI", 0, tabela)
                    End If

                    ' Only the exact text "ISENTO" marks a non-contributor. Any other
                    ' registration, in any letter case, is sent as "1".
                    If .Fields("NR_IE").Value = "ISENTO" Then
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CONTRIBUINTE", "0", tabela)
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CONTRIBUINTE", "1", tabela)
                    End If
                    ' The origin state is cut to two characters. The same DS_UF_ORIGEM field is
                    ' also passed to Get_Pessoa_Firebird above and bound, uncut, as SIGLAESTADO on
                    ' the substitution rows.
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@SIGLAESTADOORIGEM", Left(.Fields("DS_UF_ORIGEM").Value, 2), tabela)
                    If .Fields("CD_SINTEGRA").Value = "60" Then 'No modelo 60 das notas fiscais é enviado o código do modelo 2D
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOTIPODCTOSINTEGRA", .Fields("CD_SINTEGRA").Value, tabela)
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CDMODELO", "2D", tabela)
                    Else
                        ' CODIGOTIPODCTOSINTEGRA receives CD_SINTEGRA in both branches; only
                        ' CDMODELO differs, so "60" is stored with model "2D" and any other code
                        ' is stored as its own model.
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOTIPODCTOSINTEGRA", .Fields("CD_SINTEGRA").Value, tabela)
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CDMODELO", .Fields("CD_SINTEGRA").Value, tabela)
                    End If

                    ' ACRESCIMOFINANCEIRO is written as 0 on both insert and update, so any value
                    ' stored in Firebird is reset on re-export.
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ACRESCIMOFINANCEIRO", 0, tabela)
                    If .Fields("CD_STATUS").Value = 2 AndAlso Not nrRetorno.Contains(.Fields("CD_STATUS_NFE_RETORNO").Value) Then
                        ' The header discount is also computed by the integration service from
                        ' Cd_Lancamento.
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VLRDESC", _integracaoContabilBancoDadosServico.
                            CalcularValorDescontoCabecalhoOutrasNotas(Cd_Lancamento), tabela)
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VLRDESC", 0, tabela)
                    End If
                    ' CDbl followed by Replace produces text with a dot decimal. For example, 12,5
                    ' in a comma-decimal culture becomes "12.5".
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando,
                                                                 "@VLRABATNTRIB",
                                                                 If(.Fields("CD_STATUS").Value = 2 AndAlso
                                                                    Not nrRetorno.Contains(.Fields("CD_STATUS_NFE_RETORNO").Value),
                                                                    Replace(CDbl(.Fields("VL_ABTNAOTRIBUTADO").Value), ",", "."), 0),
                                                                 tabela)
                    If .Fields("CD_STATUS").Value = 2 AndAlso Not nrRetorno.Contains(.Fields("CD_STATUS_NFE_RETORNO").Value) Then
                        ' Freight, insurance and other expenses are bound as Double values, while
                        ' VLRABATNTRIB above is bound as dotted text.
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VLRFRETE", CDbl(.Fields("VL_FRETE").Value), tabela)
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VLRFRETE", 0, tabela)
                    End If
                    If .Fields("CD_STATUS").Value = 2 AndAlso Not nrRetorno.Contains(.Fields("CD_STATUS_NFE_RETORNO").Value) Then
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VLRSEGURO", CDbl(.Fields("VL_SEGURO").Value), tabela)
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VLRSEGURO", 0, tabela)
                    End If
                    If .Fields("CD_STATUS").Value = 2 AndAlso Not nrRetorno.Contains(.Fields("CD_STATUS_NFE_RETORNO").Value) Then
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VLROUTRDESP", CDbl(.Fields("VL_OUTRAS").Value), tabela)
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VLROUTRDESP", 0, tabela)
                    End If
                    ' Forma de emissão 0 is sent as "P"; every other value is sent as "T".
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@EMITENTENF", IIf(.Fields("NR_FORMA_EMISSAO").Value = 0, "P", "T"), tabela)
                    ' A null or blank access key is sent as null; otherwise at most 44 characters
                    ' are kept.
                    If Not IsDBNull(.Fields("NR_CHAVE_NFE").Value) AndAlso Not String.IsNullOrEmpty(.Fields("NR_CHAVE_NFE").Value) AndAlso Not String.IsNullOrWhiteSpace(.Fields("NR_CHAVE_NFE").Value) Then
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CHAVENFESAI", Left(.Fields("NR_CHAVE_NFE").Value, 44), tabela)
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CHAVENFESAI", DBNull.Value, tabela)
                    End If

                    ' An explicit referenced key wins. Without one, the key of the entry invoice
                    ' returned by BuscarCodigoNotaDevolucao is used, and with neither the field is
                    ' null. The lookup call runs even when the explicit key is present.
                    Dim codigoNotaReferenciada As String = BuscarCodigoNotaDevolucao(Cd_Lancamento)

                    If Not IsDBNull(.Fields("NR_CHAVE_NFE_REF").Value) AndAlso Not String.IsNullOrEmpty(.Fields("NR_CHAVE_NFE_REF").Value) AndAlso Not String.IsNullOrWhiteSpace(.Fields("NR_CHAVE_NFE_REF").Value) Then
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CHAVENFESAIREF", Left(.Fields("NR_CHAVE_NFE_REF").Value, 44), tabela)
                    ElseIf Not String.IsNullOrEmpty(codigoNotaReferenciada) Then
                        ' BuscarChaveNotaFiscalEntrada turns the referenced note code into an
                        ' access key, and at most 44 characters of that key are kept.
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CHAVENFESAIREF", Left(BuscarChaveNotaFiscalEntrada(codigoNotaReferenciada), 44), tabela)
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CHAVENFESAIREF", DBNull.Value, tabela)
                    End If

                    ' frete holds the remapped modality computed above and is bound as text.
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@MODALIDADEFRETE", frete, tabela)
                    ' Only the first character of CD_TIPO_PAGAMENTO is kept, so a code such as
                    ' "10" is sent as "1".
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@INDPAGTO", Left(.Fields("CD_TIPO_PAGAMENTO").Value, 1), tabela)
                    ' The service date is the emission date in the same "dd-MM-yyyy" text form as
                    ' DATALCTOFIS.
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@DATAPRESTACAOSERVICO", Format(CDate(.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"), tabela)

                    ' Status 2 with a return code outside nrRetorno gives "0". A code found in
                    ' nrRetorno gives "4" whatever the status, and anything else gives "2". For
                    ' example, status 2 with a listed return code is exported as situation "4",
                    ' cancelled "1", with every amount zeroed.
                    If .Fields("CD_STATUS").Value = 2 AndAlso Not nrRetorno.Contains(.Fields("CD_STATUS_NFE_RETORNO").Value) Then
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CDSITUACAO", "0", tabela)
                    ElseIf nrRetorno.Contains(.Fields("CD_STATUS_NFE_RETORNO").Value) Then
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CDSITUACAO", "4", tabela)
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CDSITUACAO", "2", tabela)
                    End If
                    ' CANCELADA is "1" exactly when the amounts above were zeroed, so the two
                    ' flags and the amounts always move together.
                    If .Fields("CD_STATUS").Value = 2 AndAlso Not nrRetorno.Contains(.Fields("CD_STATUS_NFE_RETORNO").Value) Then
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CANCELADA", "0", tabela)
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CANCELADA", "1", tabela)
                    End If
                    ' CONCILIADA is always written as "0", so an update resets any reconciliation
                    ' mark stored on the header.
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CONCILIADA", "0", tabela)
                    If Not IsDBNull(.Fields("DS_ADICIONALISS").Value) AndAlso Not String.IsNullOrEmpty(.Fields("DS_ADICIONALISS").Value) AndAlso Not String.IsNullOrWhiteSpace(.Fields("DS_ADICIONALISS").Value) Then
                        ' A non-blank additional ISS text keeps at most 50 characters; null, empty
                        ' or blank text is sent as null.
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ADICIONALISS", Left(.Fields("DS_ADICIONALISS").Value, 50), tabela)
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ADICIONALISS", DBNull.Value, tabela)
                    End If
                    ' The user code is fixed at 0 and the write time is Dt_Servidor, the same as
                    ' in the people step.
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOUSUARIO", 0, tabela)
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@DATAHORALCTOFIS", Dt_Servidor, tabela)
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CHAVEORIGEM", Chave_Historico, tabela)
                    ' ORIGEMDADO is always 3, and FINALIDADEOPERACAO comes from
                    ' buscarClassificacaoEntidade applied to the entity code on the header view.
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ORIGEMDADO", 3, tabela)
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@FINALIDADEOPERACAO", buscarClassificacaoEntidade(.Fields("CD_ENTIDADE").Value), tabela)

                    If Not IsDBNull(.Fields("NR_FORMA_PAGAMENTO_NFE").Value) Then
                        ' The NF-e payment form is bound as it stands, or as null when the field
                        ' is absent.
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@MEIOPAGAMENTO", .Fields("NR_FORMA_PAGAMENTO_NFE").Value, tabela)
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@MEIOPAGAMENTO", DBNull.Value, tabela)

                    End If

                    ' The header has to be written before every section below. Observations,
                    ' PIS/COFINS, DIFAL, substitution, referenced receipts and cost centres all
                    ' fetch CHAVELCTOFISSAI again through Chave_Historico, so running this later
                    ' would leave them without a header to attach to.
                    ConexaoBancoDadosFireBird.ExecutarComando(comando)

                    ' The observations are exported only when a header row exists. They receive
                    ' the header key just set or found, the emission date and both export flags,
                    ' and they run after the header write so that the key already exists in
                    ' Firebird.
                    LctoFisSai_Outras_Notas_Saidas_Observacoes(Cd_Lancamento,
                                                            Nr_Item_Lcto_Fis_Sai,
                                                            .Fields("DT_EMISSAO").Value,
                                                            X_Exportacao_Unica,
                                                            X_Integracao_WebService)

                End If
            End With
            'Fim da inclusão no Lançamento Fiscal Saída DA SAIDA
            '-------------------------------------------------------------------------------------------------------------------

            '-------------------------------------------------------------------------------------------------------------------
            'Inclusão no Lançamento Fiscal Saída DA NF SAIDA
            '------------------------------------------------------------------------------------------------------------------ 

            st_Status.Text = "Aguarde... Pesquisando Totais por Natureza - CFOP."
            System.Windows.Forms.Application.DoEvents()

            ' Each pass of the loop sets both values in exactly one of the two If blocks below,
            ' because the ICMS base either equals the contábil value or differs from it, so no
            ' value carries over from the previous grouping.
            Dim outrasIpiTotal As String = "0"
            Dim isentasIpiTotal As String = "0"
            ' icmsSTTotal starts as the text "0" and is rebuilt for each grouping row before it is
            ' used in the lookup.
            Dim icmsSTTotal As String = "0"

            st_Status.Text = "Aguarde... Gerando Totais por Natureza - CFOP."
            System.Windows.Forms.Application.DoEvents()
            ' The nature list is rebuilt on every call. Only the CFOP loop below fills it, and the
            ' RS annex and cost-centre sections read it, so those sections must stay after this
            ' loop.
            Variaveis.Lista_NaturezaCFOPCTB = New List(Of NaturezaCFOP)
            Variaveis.Lista_NaturezaCFOPCTB.Clear()

            ' BuscarTributarioServico is built with a BancoContexto from the IoC kernel and
            ' returns the invoice's taxes grouped by CFOP and ICMS rate. Each record drives one
            ' LCTOFISSAICFOP lookup and one write, and one entry in the nature list.
            Dim daosImpostoTotal = (New BuscarTributarioServico(IoC.Kernel.Get(Of BancoContexto)())) _
                .BuscarImpostosAgrupadosCfopAliquotaIcmsOutrasNotasSaida(Cd_Lancamento)

            ' itera todos registros
            If daosImpostoTotal.Count > 0 Then
                For Each dadosImposto In daosImpostoTotal

                    ' caso valor base ICMS for igual a valor contabil faz tratamento
                    If dadosImposto.ValorBaseIcms = dadosImposto.ValorContabil Then
                        ' An ICMS base equal to the contábil value means nothing is split off into
                        ' outras or isentas for this grouping.
                        outrasIpiTotal = 0
                        isentasIpiTotal = 0
                    End If

                    ' caso valor base ICMS for diferente
                    If dadosImposto.ValorBaseIcms <> dadosImposto.ValorContabil Then

                        ' Worked example: contábil 1000 with ICMS base 800. Internal code 1 gives
                        ' outras 200 and isentas 0. Any other code gives isentas 200 for company
                        ' types other than 10. For type 10, isentas is contábil minus ICMS ST, so
                        ' ST 50 gives 950.
                        If dadosImposto.CodigoInternoFiscalBaseIcms = 1 Then

                            outrasIpiTotal = dadosImposto.ValorContabil - dadosImposto.ValorBaseIcms
                            isentasIpiTotal = 0

                        Else
                            If Nr_Tipo_Empresa <> 10 Then
                                isentasIpiTotal = (dadosImposto.ValorContabil - dadosImposto.ValorBaseIcms)
                                outrasIpiTotal = 0
                            Else
                                isentasIpiTotal = (dadosImposto.ValorContabil - dadosImposto.ValorIcmsSt)
                                outrasIpiTotal = 0

                            End If
                        End If
                    End If

                    ' contabiliza item para incrementar a sequencia de exportação
                    Nr_Item_Lcto_Fis_Sai_Item += 1

                    ' The nature code drops dots, appends the accounting extension, then drops
                    ' spaces. For example, "5.102" with extension " A" becomes "5102A". The
                    ' PIS/COFINS and substitution sections build the code the same way, and all
                    ' three must agree so the rows line up by CFOP.
                    Ds_Cfop = Replace(dadosImposto.DescricaoCfop, ".", "")

                    ' A payment-form extension always wins. Without one, à vista uses the cash
                    ' extension, and prazo or outros use the general extension. Any other payment
                    ' type gets no suffix at all.
                    If Not IsNothing(dadosImposto.DescricaoExtensaoContabilFormaPagamento) Then
                        ' The payment-form extension is appended as it stands; any spaces it
                        ' contains are removed with the rest at the end.
                        Ds_Cfop = Ds_Cfop & dadosImposto.DescricaoExtensaoContabilFormaPagamento
                    Else
                        Select Case dadosImposto.CodigoTipoPagamento

                            Case TipoPagamento.AVISTA
                                Ds_Cfop = Ds_Cfop & dadosImposto.DescricaoExtensaoContabilAVista

                            Case TipoPagamento.PRAZO,
                                  TipoPagamento.OUTROS
                                Ds_Cfop = Ds_Cfop & dadosImposto.DescricaoExtensaoContabil

                        End Select
                    End If

                    Ds_Cfop = Replace(Ds_Cfop, " ", "")


                    ' Despite its name, icmsSTTotal holds the ICMS rate plus the FCP percentage,
                    ' formatted with two decimals and a dot. For example, 18 plus 2 gives "20.00".
                    ' This value is the ALIQIMPOSTO used in the lookup, and it is 0 when the
                    ' header status is not 2.
                    If Registros_Lancamentos_Outros_Creditos.Fields("CD_STATUS").Value = 2 Then
                        ' CalcularPercentualFcp is called with the items table, its key column,
                        ' the invoice and the grouping's item code, and its result is added to the
                        ' ICMS rate before formatting.
                        icmsSTTotal = Replace(Format(Convert.ToDouble(dadosImposto.AliquotaIcms + CalcularPercentualFcp("TBL_NOTAS_EMITIDAS_ITENS", "CD_NOTA", Cd_Lancamento, dadosImposto.CodigoItem)), "0.00"), ",", ".")
                    Else
                        icmsSTTotal = 0
                    End If

                    ' Unlike the later sections, which look the key up again through
                    ' Chave_Historico, the CFOP totals use the key already held in
                    ' Nr_Item_Lcto_Fis_Sai.
                    Dim chaveLancamento As Long = Nr_Item_Lcto_Fis_Sai

                    ' The rate text is passed through ConverterValorParaTipagemPostgreSql with
                    ' Decimal as the target type, and the result is read back with CDbl for the
                    ' lookup below.
                    icmsSTTotal = ConexaoBancoDadosFireBird.ConverterValorParaTipagemPostgreSql(GetType(Decimal), icmsSTTotal)

                    ' A row is identified by company, header key, CFOP and rate. The rate used in
                    ' this lookup is computed separately from the one bound to @ALIQIMPOSTO, and
                    ' both must give the same number, or a re-export inserts a new row instead of
                    ' updating. The Replace runs over the whole statement, so a comma anywhere in
                    ' the CFOP text would also become a dot.
                    SQL = String.Format("SELECT * FROM LCTOFISSAICFOP WHERE CODIGOEMPRESA = {0} AND CHAVELCTOFISSAI = {1} AND CODIGOCFOP = '{2}' AND ALIQIMPOSTO = {3:0.00}", Codigo_Empresa_Mivorio_Tributario, chaveLancamento, Replace(Ds_Cfop, "'", "''"), CDbl(icmsSTTotal)).Replace(",", ".")

                    Dim adaptador = ConexaoBancoDadosFireBird.ObterAdapter(SQL)

                    Dim dataSet As New DataSet
                    adaptador.FillSchema(dataSet, SchemaType.Source, "LCTOFISSAICFOP")
                    adaptador.Fill(dataSet, "LCTOFISSAICFOP")

                    Dim tabela = dataSet.Tables("LCTOFISSAICFOP")

                    ' Each CFOP and rate pair gets its own row. Two groupings that produce the
                    ' same CFOP text and rate land on the same row, and the second write updates
                    ' what the first inserted.
                    If tabela.Rows.Count <= 0 Then
                        'Inclusão do registro de ICMS da natureza "Inclui Registro de Impostos ICMS por Natureza"

                        SQL = "INSERT INTO LCTOFISSAICFOP ( " &
                              " CODIGOEMPRESA, " &
                              " CHAVELCTOFISSAI, " &
                              " CODIGOCFOP, " &
                              " ALIQIMPOSTO, " &
                              " TIPOIMPOSTO, " &
                              " DATALCTOFIS, " &
                              " CODIGOESTAB, " &
                              " VALORCONTABILIMPOSTO, " &
                              " BASECALCULOIMPOSTO, " &
                              " VALORIMPOSTO, " &
                              " ISENTASIMPOSTO, " &
                              " OUTRASIMPOSTO, " &
                              " VALOREXVALORADICIONAL, " &
                              " CODIGOTABCTBFIS" &
                              " )" &
                              "VALUES                 ( " &
                              "@CODIGOEMPRESA, " &
                              "@CHAVELCTOFISSAI, " &
                              "@CODIGOCFOP, " &
                              "@ALIQIMPOSTO, " &
                              "@TIPOIMPOSTO, " &
                              "@DATALCTOFIS, " &
                              "@CODIGOESTAB, " &
                              "@VALORCONTABILIMPOSTO, " &
                              "@BASECALCULOIMPOSTO, " &
                              "@VALORIMPOSTO, " &
                              "@ISENTASIMPOSTO, " &
                              "@OUTRASIMPOSTO, " &
                              "@VALOREXVALORADICIONAL, " &
                              "@CODIGOTABCTBFIS)"
                    Else
                        ' The UPDATE rewrites all columns, including its four key columns, with
                        ' the same parameters that its WHERE clause matches on.
                        SQL = "UPDATE LCTOFISSAICFOP " &
                              "SET CODIGOEMPRESA = @CODIGOEMPRESA, " &
                              "CHAVELCTOFISSAI = @CHAVELCTOFISSAI, " &
                              "CODIGOCFOP = @CODIGOCFOP, " &
                              "ALIQIMPOSTO = @ALIQIMPOSTO, " &
                              "TIPOIMPOSTO = @TIPOIMPOSTO, " &
                              "DATALCTOFIS = @DATALCTOFIS, " &
                              "CODIGOESTAB = @CODIGOESTAB, " &
                              "VALORCONTABILIMPOSTO = @VALORCONTABILIMPOSTO, " &
                              "BASECALCULOIMPOSTO = @BASECALCULOIMPOSTO, " &
                              "VALORIMPOSTO = @VALORIMPOSTO, " &
                              "ISENTASIMPOSTO = @ISENTASIMPOSTO, " &
                              "OUTRASIMPOSTO = @OUTRASIMPOSTO, " &
                              "CODIGOTABCTBFIS = @CODIGOTABCTBFIS, " &
                              "VALOREXVALORADICIONAL = @VALOREXVALORADICIONAL " &
                              "WHERE CODIGOEMPRESA = @CODIGOEMPRESA " &
                              "AND CHAVELCTOFISSAI = @CHAVELCTOFISSAI " &
                              "AND CODIGOCFOP = @CODIGOCFOP " &
                              "AND ALIQIMPOSTO = @ALIQIMPOSTO"
                    End If

                    Dim comando = ConexaoBancoDadosFireBird.CriarComando(SQL)

                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CHAVELCTOFISSAI", chaveLancamento, tabela)
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOCFOP", Ds_Cfop, tabela)
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, tabela)

                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CHAVELCTOFISSAI", chaveLancamento, tabela)
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOCFOP", Ds_Cfop, tabela)
                    ' A tax type of zero from the grouping is sent as "1"; any other type is sent
                    ' as it stands.
                    If dadosImposto.NumeroTipoImpostoIntegrado = 0.0 Then
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@TIPOIMPOSTO", "1", tabela)
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@TIPOIMPOSTO", dadosImposto.NumeroTipoImpostoIntegrado, tabela)
                    End If


                    If Registros_Lancamentos_Outros_Creditos.Fields("CD_STATUS").Value = 2 AndAlso Not nrRetorno.Contains(dadosImposto.CodigoStatusNfeRetorno) Then
                        ' In a culture with a decimal comma, Format gives "20,00". The Replace
                        ' turns it into "20.00" so the value matches the dotted rate used in the
                        ' lookup.
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ALIQIMPOSTO", Replace(Format(Convert.ToDouble(dadosImposto.AliquotaIcms) + Convert.ToDouble(dadosImposto.PortentagemFcp), "0.00"), ",", "."), tabela)
                    Else
                        ' When the header is not in the exported state, the rate column is written
                        ' as 0.
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ALIQIMPOSTO", 0, tabela)
                    End If

                    If Registros_Lancamentos_Outros_Creditos.Fields("CD_STATUS").Value = 2 AndAlso Not nrRetorno.Contains(dadosImposto.CodigoStatusNfeRetorno) Then
                        ' The ICMS base is formatted to two decimals with a dot; for example, 800
                        ' becomes "800.00".
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@BASECALCULOIMPOSTO", Replace(Format(Convert.ToDouble(dadosImposto.ValorBaseIcms), "0.00"), ",", "."), tabela)
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@BASECALCULOIMPOSTO", 0, tabela)
                    End If

                    If Registros_Lancamentos_Outros_Creditos.Fields("CD_STATUS").Value = 2 AndAlso Not nrRetorno.Contains(dadosImposto.CodigoStatusNfeRetorno) Then
                        ' The tax value adds ICMS and FCP on ICMS; for example, 144 plus 16 gives
                        ' "160.00".
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALORIMPOSTO", Replace(Format(Convert.ToDouble(dadosImposto.ValorIcms) + Convert.ToDouble(dadosImposto.ValorFcpIcms), "0.00"), ",", "."), tabela)
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALORIMPOSTO", 0, tabela)
                    End If

                    If Registros_Lancamentos_Outros_Creditos.Fields("CD_STATUS").Value = 2 AndAlso Not nrRetorno.Contains(dadosImposto.CodigoStatusNfeRetorno) Then
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ISENTASIMPOSTO", Replace(outrasIpiTotal.RemoverPontosTracosParentesesBarra(), ",", "."), tabela)
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ISENTASIMPOSTO", 0, tabela)
                    End If

                    If Registros_Lancamentos_Outros_Creditos.Fields("CD_STATUS").Value = 2 AndAlso Not nrRetorno.Contains(dadosImposto.CodigoStatusNfeRetorno) Then
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@OUTRASIMPOSTO", Replace(CStr(Math.Round(CDbl(isentasIpiTotal) + Convert.ToDouble(dadosImposto.ValorFcpSt), 2)), ",", "."), tabela)
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@OUTRASIMPOSTO", 0, tabela)
                    End If

                    ' Company types other than 10 add FCP ST to the contábil value. Type 10 does
                    ' the same only when the group credits ICMS ST; otherwise it subtracts ICMS ST
                    ' first. For example, 1000 with ST 50 and FCP ST 5 gives 1005 in the first
                    ' case and 955 in the second.
                    If Registros_Lancamentos_Outros_Creditos.Fields("CD_STATUS").Value = 2 AndAlso Not nrRetorno.Contains(dadosImposto.CodigoStatusNfeRetorno) Then
                        If Nr_Tipo_Empresa <> 10 Then
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALORCONTABILIMPOSTO", Replace(Format(Convert.ToDouble(dadosImposto.ValorContabil + dadosImposto.ValorFcpSt), "0.00"), ",", "."), tabela)
                        Else
                            If (dadosImposto.CreditaIcmsSt = True) Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALORCONTABILIMPOSTO", Replace(Format(Convert.ToDouble(dadosImposto.ValorContabil + dadosImposto.ValorFcpSt), "0.00"), ",", "."), tabela)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALORCONTABILIMPOSTO", Replace(Format(Convert.ToDouble((dadosImposto.ValorContabil - dadosImposto.ValorIcmsSt) + dadosImposto.ValorFcpSt), "0.00"), ",", "."), tabela)
                            End If
                        End If
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALORCONTABILIMPOSTO", 0, tabela)
                    End If

                    ' The fiscal date comes from the header view, not from the grouping, so every
                    ' CFOP row of the invoice carries the same date.
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@DATALCTOFIS", Format(CDate(Registros_Lancamentos_Outros_Creditos.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"), tabela)
                    ' The establishment comes from the grouping record, so groupings from
                    ' different branches carry their own code.
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOESTAB", dadosImposto.CodigoFilialMivorio, tabela)

                    ' VALOREXVALORADICIONAL is always written as "0".
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALOREXVALORADICIONAL", "0", tabela)

                    ' A lookup result of "9999999" is sent as null. The nature list below still
                    ' stores the raw result, so the annex and cost-centre sections receive that
                    ' value unchanged.
                    Dim CodigoCFOP = Get_CFOP_Firebird(Codigo_Empresa_Mivorio_Tributario, dadosImposto.CodigoFilialMivorio.Value, Ds_Cfop)
                    ' Get_CFOP_Firebird is called with the company, the grouping's branch and the
                    ' built CFOP text. The same lookup is repeated for the bound value and again
                    ' for the nature list.
                    If CodigoCFOP = "9999999" Then
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOTABCTBFIS", DBNull.Value, tabela)
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOTABCTBFIS", Get_CFOP_Firebird(Codigo_Empresa_Mivorio_Tributario, dadosImposto.CodigoFilialMivorio.Value, Ds_Cfop), tabela)
                    End If

                    ' The nature is recorded before the command runs. If the command throws, the
                    ' whole export stops in the Catch anyway, so the list is never read in that
                    ' state.
                    Lista_NaturezaCFOPCTB.Add(New NaturezaCFOP() With {
                                              .CodigoCFOP = Ds_Cfop,
                                              .CodigoTABCTBFISVLRContabil = Get_CFOP_Firebird(Codigo_Empresa_Mivorio_Tributario, dadosImposto.CodigoFilialMivorio.Value, Ds_Cfop)
                                          })

                    ' The row is written after its nature has been added to the list; the annex
                    ' and cost-centre sections later walk that list in the same order.
                    ConexaoBancoDadosFireBird.ExecutarComando(comando)

                Next
            End If

            '-------------------------------------------------------------------------------------------------------------------
            'Envio da Cobrança do Documento de Saída (Web Service)
            '-------------------------------------------------------------------------------------------------------------------
            If Registros_Empresas_Configuracao_Exportacao.Fields("X_WEBSERVICE_SAIDA_COBRANCA").Value = True Then
                ' This status text is not followed by DoEvents, so it may not be repainted before
                ' the collection export starts.
                st_Status.Text = "Aguarde... Pesquisando Dados da Cobrança."

                ' The invoice is reloaded as an OutrasNotas entity through FaturamentoRepositorio
                ' instead of being read from the recordsets above.
                Dim lancamento = (New FaturamentoRepositorio).ObterLancamentoFiscal(Of TalneTix.Entities.Faturamento.OutrasNotas.OutrasNotas)(Cd_Lancamento)
                ' The connection number comes from the integration form's text box through
                ' ToInteger, with 0 as the fallback passed to it.
                Dim integracaoDuplicatas = New DuplicatasSaidaExportacao(lancamento, Codigo_Usuario, ToInteger(frm_Integracao_Mivorio_Tributario.txtConexao.Text, 0))
                integracaoDuplicatas.Integrar(True)
            End If

            '-------------------------------------------------------------------------------------------------------------------
            'Envio dos Itens do Documento de Saída (Web Service)
            '-------------------------------------------------------------------------------------------------------------------
            If Registros_Empresas_Configuracao_Exportacao.Fields("X_WEBSERVICE_SAIDA_ITENS").Value = True Then
                st_Status.Text = "Aguarde... Pesquisando Detalhamento Itens."

                ' This reads X_CUPOM_REFERENCIADO from the header recordset. With an empty header
                ' view, ADO raises on this field access and the export ends in the Catch. The
                ' optional dates are used only here.
                IntegrarProdutosSaida(Cd_Lancamento, Nr_Item_Lcto_Fis_Sai, X_Natureza_Ja_Cadastrada, Registros_Lancamentos_Outros_Creditos.Fields("X_CUPOM_REFERENCIADO").Value, dataInicialIntegracao, dataFinalIntegracao, Chave_Historico)
            End If
            '-------------------------------------------------------------------------------------------------------------------
            'Inclusão do detalhamento dos anexos por natureza (somente RS)
            '-------------------------------------------------------------------------------------------------------------------
            If frm_Principal.st_UF.Text.ToUpper = "RS" Then
                ' The state test uses the main form's state label in upper case, so "rs" also
                ' qualifies; the section has no configuration flag of its own.
                st_Status.Text = "Aguarde... Pesquisando Detalhamento Itens (Anexo)."
                System.Windows.Forms.Application.DoEvents()
                ' The annex query does not depend on the nature, so each annex row is visited once
                ' for every nature in the list.
                For Each Nt As NaturezaCFOP In Lista_NaturezaCFOPCTB
                    With Registros_Notas_Fiscais_Anexos
                        ' State 1 means the recordset is still open from the previous nature; it
                        ' has to be closed before it can be opened again.
                        If Registros_Notas_Fiscais_Anexos.State = 1 Then Registros_Notas_Fiscais_Anexos.Close()
                        .ActiveConnection = CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient
                        ' Only the listed annex columns are fetched. They are ordered by
                        ' CD_LANCAMENTO, which is the same value on every row of this query.
                        SQL = "SELECT CD_LANCAMENTO, DT_EMISSAO, CD_GRUPO_MIVORIO_TRIBUTARIO, CD_FILIAL_MIVORIO, DT_ENTRADA, VL_TOTAL, DS_CFOP, CD_TIPO_ANEXO, ID_CME_ANEXO, NR_CODIGO_ANEXO, DS_ANEXO FROM dbo.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ITENS_CME_ANEXO WHERE CD_LANCAMENTO = " & Cd_Lancamento &
                              " ORDER BY CD_LANCAMENTO"
                        .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                        SQL = String.Empty
                        If .RecordCount > 0 Then
                            .MoveFirst()
                            st_Status.Text = "Aguarde... Gerando Detalhamento Itens (Anexo)."
                            System.Windows.Forms.Application.DoEvents()

                            While Not .EOF
                                Call Get_Dados_Tabela_CTB(Nt.CodigoTABCTBFISVLRContabil, Codigo_Empresa_Mivorio_Tributario)
                                ' The annex CFOP drops dots and spaces but gets no payment
                                ' extension, so "5.102" becomes "5102" even when the totals stored
                                ' "5102A".
                                Ds_Cfop = Replace(Registros_Notas_Fiscais_Anexos.Fields("DS_CFOP").Value, ".", "")
                                Ds_Cfop = Replace(Ds_Cfop, " ", "")

                                Dim chaveLancamento As Long = Get_Chave_Lcto_Fis_Sai_Firebird(Chave_Historico, Codigo_Empresa_Mivorio_Tributario)

                                ' CODIGOCFOP is concatenated without quotes, so this lookup relies
                                ' on the CFOP text being made of digits only.
                                SQL = "SELECT * FROM LCTOFISSAIANEXORS WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND CHAVELCTOFISSAI = " & chaveLancamento & " AND CODIGOCFOP = " & Ds_Cfop

                                Dim adaptador = ConexaoBancoDadosFireBird.ObterAdapter(SQL)

                                Dim dataSet As New DataSet
                                adaptador.FillSchema(dataSet, SchemaType.Source, "LCTOFISSAIANEXORS")
                                adaptador.Fill(dataSet, "LCTOFISSAIANEXORS")

                                Dim tabela = dataSet.Tables("LCTOFISSAIANEXORS")

                                If tabela.Rows.Count <= 0 Then
                                    SQL = "INSERT INTO LCTOFISSAIANEXORS (" &
                                          " CODIGOEMPRESA, " &
                                          " TIPOANEXO, " &
                                          " CODIGOANEXO, " &
                                          " CODIGOCFOP, " &
                                          " DATALCTOFIS, " &
                                          " CODIGOESTAB, " &
                                          " CHAVELCTOFISSAI, " &
                                          " VALORDEBITO, " &
                                          " OBSERVACAO)" &
                                          "VALUES                        (@CODIGOEMPRESA, " &
                                          "                               @TIPOANEXO, " &
                                          "                               @CODIGOANEXO, " &
                                          "                               @CODIGOCFOP, " &
                                          "                               @DATALCTOFIS, " &
                                          "                               @CODIGOESTAB, " &
                                          "                               @CHAVELCTOFISSAI, " &
                                          "                               @VALORDEBITO, " &
                                          "                               @OBSERVACAO)"
                                End If

                                Dim comando = ConexaoBancoDadosFireBird.CriarComando(SQL)

                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, tabela)
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CHAVELCTOFISSAI", chaveLancamento, tabela)
                                ' Annex type, annex code and establishment come straight from the
                                ' current annex row.
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@TIPOANEXO", Registros_Notas_Fiscais_Anexos.Fields("CD_TIPO_ANEXO").Value, tabela)
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOANEXO", Registros_Notas_Fiscais_Anexos.Fields("NR_CODIGO_ANEXO").Value, tabela)
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOCFOP", Ds_Cfop, tabela)
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOESTAB", Registros_Notas_Fiscais_Anexos.Fields("CD_FILIAL_MIVORIO").Value, tabela)
                                ' The fiscal date here comes from the annex row's own DT_EMISSAO
                                ' rather than from the header.
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@DATALCTOFIS", Format(CDate(Registros_Notas_Fiscais_Anexos.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"), tabela)
                                ' The total is formatted with two decimals and a dot, so 1234.5
                                ' becomes "1234.50".
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALORDEBITO", Replace(Format(CDbl(Registros_Notas_Fiscais_Anexos.Fields("VL_TOTAL").Value), "0.00"), ",", "."), tabela)
                                ' OBSERVACAO is always written as null.
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@OBSERVACAO", DBNull.Value, tabela)

                                ConexaoBancoDadosFireBird.ExecutarComando(comando)

                                .MoveNext()
                            End While
                        End If
                    End With
                Next

                Registros_Notas_Fiscais_Anexos.Close()
                Registros_Notas_Fiscais_Anexos = Nothing
            End If

            '-------------------------------------------------------------------------------------------------------------------
            'Envio do PIS COFINS do Documento de Saída (Web Service)
            '-------------------------------------------------------------------------------------------------------------------
            If Registros_Empresas_Configuracao_Exportacao.Fields("X_WEBSERVICE_SAIDA_PIS_COFINS").Value = True Then
                st_Status.Text = "Aguarde... Pesquisando Detalhamento Itens PIS E COFINS"
                System.Windows.Forms.Application.DoEvents()

                With Registros_Notas_Fiscais_Itens_PIS_COFINS
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ' Only rows flagged X_CONTABILIDADE = 1 are exported, ordered by material.
                    SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_PISCOFINS" _
                        & " WHERE X_CONTABILIDADE = 1" _
                        & " AND CD_LANCAMENTO = " & Cd_Lancamento _
                        & " ORDER BY CD_MATERIAL"
                    .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    SQL = String.Empty
                    If .RecordCount > 0 Then
                        .MoveFirst()
                        st_Status.Text = "Aguarde... Gerando Detalhamento Itens PIS E COFINS"

                        System.Windows.Forms.Application.DoEvents()
                        While Not .EOF

                            Nr_Item_Lcto_Fis_Contabil += 1
                            ' The CFOP is built as in the totals loop, but the payment type is
                            ' tested here by its numeric codes 0, 1 and 2 instead of the
                            ' TipoPagamento names; codes 1 and 2 both take the general extension.
                            Ds_Cfop = Replace(.Fields("DS_CFOP").Value, ".", "")
                            If Not IsDBNull(.Fields("DS_EXTENSAO_CONTABIL_FR_PGTO").Value) Then
                                Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL_FR_PGTO").Value
                            Else
                                Select Case .Fields("CD_TIPO_PAGAMENTO").Value
                                    Case 0
                                        Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                                    Case 1
                                        Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL").Value
                                    Case 2
                                        Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL").Value
                                End Select
                            End If
                            Ds_Cfop = Replace(Ds_Cfop, " ", "")

                            ' The header key is fetched again by Chave_Historico for every item.
                            Dim chaveLancamento As Long = Get_Chave_Lcto_Fis_Sai_Firebird(Chave_Historico, Codigo_Empresa_Mivorio_Tributario)

                            ' Each PIS/COFINS row is identified by CD_ITEM as SEQ under the header
                            ' key, giving one row per invoice item.
                            SQL = "SELECT * FROM LCTOFISSAIPISCOFINS WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND CHAVELCTOFISSAI = " & chaveLancamento & " AND SEQ = " & .Fields("CD_ITEM").Value
                            Dim adaptador = ConexaoBancoDadosFireBird.ObterAdapter(SQL)

                            Dim dataSet As New DataSet
                            adaptador.FillSchema(dataSet, SchemaType.Source, "LCTOFISSAIPISCOFINS")
                            adaptador.Fill(dataSet, "LCTOFISSAIPISCOFINS")

                            Dim tabela = dataSet.Tables("LCTOFISSAIPISCOFINS")

                            If tabela.Rows.Count <= 0 Then
                                SQL = "INSERT INTO LCTOFISSAIPISCOFINS ( " &
                                      " CODIGOEMPRESA, " &
                                      " CHAVELCTOFISSAI, " &
                                      " SEQ, " &
                                      " CODIGOESTAB, " &
                                      " DATALCTOFIS, " &
                                      " CODIGOPRODUTO, " &
                                      " CODIGOCFOP, " &
                                      " RECEITAPISCOFINS, " &
                                      " BASECALCULOPISCOFINS, " &
                                      " QUANTIDADE, " &
                                      " CDSITUATRIBUTPIS, " &
                                      " ALIQPIS, " &
                                      " VALORPIS, " &
                                      " CDSITUATRIBUTCOFINS, " &
                                      " ALIQCOFINS, " &
                                      " VALORCOFINS, " &
                                      " TIPODEBITO, " &
                                      " TIPODEBITOPIS" &
                                      ")" &
                                      "VALUES                          (" &
                                      "@CODIGOEMPRESA, " &
                                      "@CHAVELCTOFISSAI, " &
                                      "@SEQ, " &
                                      "@CODIGOESTAB, " &
                                      "@DATALCTOFIS, " &
                                      "@CODIGOPRODUTO, " &
                                      "@CODIGOCFOP, " &
                                      "@RECEITAPISCOFINS, " &
                                      "@BASECALCULOPISCOFINS, " &
                                      "@QUANTIDADE, " &
                                      "@CDSITUATRIBUTPIS, " &
                                      "@ALIQPIS, " &
                                      "@VALORPIS, " &
                                      "@CDSITUATRIBUTCOFINS, " &
                                      "@ALIQCOFINS, " &
                                      "@VALORCOFINS, " &
                                      "@TIPODEBITO," &
                                      "@TIPODEBITOPIS)"
                            Else
                                ' The UPDATE also sets its key columns to the same values it
                                ' matches on.
                                SQL = "UPDATE LCTOFISSAIPISCOFINS SET " &
                                      "CODIGOEMPRESA = @CODIGOEMPRESA, " &
                                      "CHAVELCTOFISSAI = @CHAVELCTOFISSAI, " &
                                      "SEQ = @SEQ, " &
                                      "CODIGOESTAB = @CODIGOESTAB, " &
                                      "DATALCTOFIS = @DATALCTOFIS, " &
                                      "CODIGOPRODUTO = @CODIGOPRODUTO, " &
                                      "CODIGOCFOP = @CODIGOCFOP, " &
                                      "RECEITAPISCOFINS = @RECEITAPISCOFINS, " &
                                      "BASECALCULOPISCOFINS = @BASECALCULOPISCOFINS, " &
                                      "QUANTIDADE = @QUANTIDADE, " &
                                      "CDSITUATRIBUTPIS = @CDSITUATRIBUTPIS, " &
                                      "ALIQPIS = @ALIQPIS, " &
                                      "VALORPIS = @VALORPIS, " &
                                      "CDSITUATRIBUTCOFINS = @CDSITUATRIBUTCOFINS, " &
                                      "ALIQCOFINS = @ALIQCOFINS, " &
                                      "VALORCOFINS = @VALORCOFINS, " &
                                      "TIPODEBITO = @TIPODEBITO," &
                                      "TIPODEBITOPIS = @TIPODEBITOPIS " &
                                      "WHERE CODIGOEMPRESA = @CODIGOEMPRESA " &
                                      "AND CHAVELCTOFISSAI = @CHAVELCTOFISSAI " &
                                      "AND SEQ = @SEQ"
                            End If

                            Dim comando = ConexaoBancoDadosFireBird.CriarComando(SQL)


                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CHAVELCTOFISSAI", chaveLancamento, tabela)
                            ' SEQ reuses the item number, matching the lookup above.
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@SEQ", .Fields("CD_ITEM").Value, tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOESTAB", .Fields("CD_FILIAL_MIVORIO").Value, tabela)
                            ' The fiscal date comes from the header recordset, not from the
                            ' PIS/COFINS row.
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@DATALCTOFIS", Format(CDate(Registros_Lancamentos_Outros_Creditos.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"), tabela)
                            If X_Natureza_Ja_Cadastrada = False Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOPRODUTO", .Fields("CD_MATERIAL").Value, tabela)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOPRODUTO", Get_Codigo_Produto_Firebird(.Fields("CD_REFERENCIA").Value), tabela)
                            End If
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOCFOP", Ds_Cfop, tabela)

                            ' For the monophasic case, the base field carries the quantity, and
                            ' QUANTIDADE is quantity times unit capacity. For example, 10 × 0.5
                            ' gives "5.0000". In both branches the receipt value falls back to
                            ' VL_BASE_PIS when VL_RECEITA_PIS_COFINS is zero or negative.
                            If .Fields("CD_SITTRIBUTARIA_PIS_COFINS_SAIDA").Value = 3 Then 'Se Tributação Igual a Monofasico (4.1.94.03 Tributário)
                                ' For example, a receipt value of 0 with VL_BASE_PIS 250.5 sends
                                ' "250.5000".
                                If CDbl(.Fields("VL_RECEITA_PIS_COFINS").Value) > 0 Then
                                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@RECEITAPISCOFINS", Replace(Format(CDbl(.Fields("VL_RECEITA_PIS_COFINS").Value), "0.0000"), ",", "."), tabela)
                                Else
                                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@RECEITAPISCOFINS", Replace(Format(CDbl(.Fields("VL_BASE_PIS").Value), "0.0000"), ",", "."), tabela)
                                End If
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@BASECALCULOPISCOFINS", Replace(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "0.0000"), ",", "."), tabela)
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@QUANTIDADE", Replace(Format(CDbl(.Fields("NR_QUANTIDADE").Value) * CDbl(.Fields("NR_CAPACIDADE_UNIDADE").Value), "0.0000"), ",", "."), tabela)
                            Else
                                If CDbl(.Fields("VL_RECEITA_PIS_COFINS").Value) > 0 Then
                                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@RECEITAPISCOFINS", Replace(Format(CDbl(.Fields("VL_RECEITA_PIS_COFINS").Value), "0.0000"), ",", "."), tabela)
                                Else
                                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@RECEITAPISCOFINS", Replace(Format(CDbl(.Fields("VL_BASE_PIS").Value), "0.0000"), ",", "."), tabela)
                                End If
                                ' Outside the monophasic case the base is VL_BASE_PIS with four
                                ' decimals, and QUANTIDADE is the text "0".
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@BASECALCULOPISCOFINS", Replace(Format(CDbl(.Fields("VL_BASE_PIS").Value), "0.0000"), ",", "."), tabela)
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@QUANTIDADE", "0", tabela)
                            End If

                            ' CST codes for PIS and COFINS are taken as they stand from the view.
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CDSITUATRIBUTPIS", .Fields("CST_PIS_SAIDA").Value, tabela)
                            ' Replace turns the field into text with a dot decimal, so 1,65 is
                            ' sent as "1.65".
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ALIQPIS", Replace(.Fields("AL_PIS").Value, ",", "."), tabela)
                            ' PIS and COFINS values use the same comma-to-dot Replace as the
                            ' rates.
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALORPIS", Replace(.Fields("VL_PIS").Value, ",", "."), tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CDSITUATRIBUTCOFINS", .Fields("CST_COFINS_SAIDA").Value, tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ALIQCOFINS", Replace(.Fields("AL_COFINS").Value, ",", "."), tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALORCOFINS", Replace(.Fields("VL_COFINS").Value, ",", "."), tabela)
                            If Not IsDBNull(.Fields("CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS").Value) Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@TIPODEBITO", .Fields("CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS").Value, tabela)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@TIPODEBITO", "4.3.05.00", tabela)
                            End If

                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@TIPODEBITOPIS", If(IsDBNull(.Fields("CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS").Value), "4.3.05.00", .Fields("CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS").Value), tabela)

                            ConexaoBancoDadosFireBird.ExecutarComando(comando)

                            .MoveNext()
                        End While
                    End If
                    ' The recordset is closed and released whether or not it had rows.
                    .Close()
                    Registros_Notas_Fiscais_Itens_PIS_COFINS = Nothing
                End With

            End If

            '-------------------------------------------------------------------------------------------------------------------
            'Envio do DIFAL do Documento de Saída (Web Service)
            '-------------------------------------------------------------------------------------------------------------------
            If Funcoes.Busca_Count("SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_DIFAL", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_STATUS = 2 ") > 0 Then
                ' The DIFAL section has no configuration flag; it runs whenever Busca_Count finds
                ' rows for this invoice with CD_STATUS = 2.
                st_Status.Text = "Aguarde... Pesquisando Detalhamento DIFAL. "
                System.Windows.Forms.Application.DoEvents()
                ' SEQ is the row's position in the view output. The query has no ORDER BY, so a
                ' re-export updates by position rather than by product.
                Dim NrSeq = 1
                With New ADODB.Recordset
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    If .State = 1 Then .Close()
                    ' The count above filters on CD_STATUS = 2, but this query does not, so once
                    ' the count is positive every DIFAL row of the invoice is exported.
                    SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_DIFAL WHERE CD_LANCAMENTO = " & Cd_Lancamento
                    .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    SQL = String.Empty
                    If .RecordCount > 0 Then
                        .MoveFirst()
                        While Not .EOF
                            ' The header key is looked up again through Chave_Historico for every
                            ' DIFAL row.
                            Dim chaveLancamento As Long = Get_Chave_Lcto_Fis_Sai_Firebird(Chave_Historico, Codigo_Empresa_Mivorio_Tributario)

                            SQL = "SELECT * FROM LCTOFISSAIDIFAL " &
                                    " WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario &
                                    " AND CHAVELCTOFISSAI = " & chaveLancamento &
                                    " AND SEQ = " & NrSeq

                            Dim adaptador = ConexaoBancoDadosFireBird.ObterAdapter(SQL)

                            Dim dataSet As New DataSet
                            adaptador.FillSchema(dataSet, SchemaType.Source, "LCTOFISSAIDIFAL")
                            adaptador.Fill(dataSet, "LCTOFISSAIDIFAL")

                            Dim tabela = dataSet.Tables("LCTOFISSAIDIFAL")

                            If tabela.Rows.Count <= 0 Then
                                SQL = "INSERT INTO LCTOFISSAIDIFAL ( " &
                                      " CODIGOEMPRESA, " &
                                      " CHAVELCTOFISSAI, " &
                                      " SEQ, " &
                                      " CODIGOESTAB,  " &
                                      " DATALCTOFIS," &
                                      " CODIGOPRODUTO, " &
                                      " SIGLAESTADODEST, " &
                                      " VLRBCUFDEST, " &
                                      " PERCFCPUFDEST, " &
                                      " ALIQICMSUFDEST, " &
                                      " ALIQICMSINT, " &
                                      " PERCPARTICMSINT, " &
                                      " VLRICMSFCPUFDEST, " &
                                      " VLRICMSINTUFDEST, " &
                                      " VLRICMSINTUFREM) " &
                                      " VALUES (@CODIGOEMPRESA, " &
                                      "         @CHAVELCTOFISSAI, " &
                                      "         @SEQ, " &
                                      "         @CODIGOESTAB, " &
                                      "         @DATALCTOFIS, " &
                                      "         @CODIGOPRODUTO, " &
                                      "         @SIGLAESTADODEST, " &
                                      "         @VLRBCUFDEST, " &
                                      "         @PERCFCPUFDEST, " &
                                      "         @ALIQICMSUFDEST, " &
                                      "         @ALIQICMSINT, " &
                                      "         @PERCPARTICMSINT, " &
                                      "         @VLRICMSFCPUFDEST, " &
                                      "         @VLRICMSINTUFDEST, " &
                                      "         @VLRICMSINTUFREM)"

                            Else

                                ' Unlike the PIS/COFINS and substitution updates, this UPDATE
                                ' leaves the key columns out of SET.
                                SQL = "UPDATE LCTOFISSAIDIFAL SET CODIGOESTAB = @CODIGOESTAB, " &
                                " DATALCTOFIS = @DATALCTOFIS, " &
                                " CODIGOPRODUTO = @CODIGOPRODUTO, " &
                                " SIGLAESTADODEST = @SIGLAESTADODEST, " &
                                " VLRBCUFDEST = @VLRBCUFDEST, " &
                                " PERCFCPUFDEST = @PERCFCPUFDEST, " &
                                " ALIQICMSUFDEST = @ALIQICMSUFDEST, " &
                                " ALIQICMSINT = @ALIQICMSINT, " &
                                " PERCPARTICMSINT = @PERCPARTICMSINT, " &
                                " VLRICMSFCPUFDEST = @VLRICMSFCPUFDEST, " &
                                " VLRICMSINTUFDEST = @VLRICMSINTUFDEST, " &
                                " VLRICMSINTUFREM = @VLRICMSINTUFREM " &
                                " WHERE (CODIGOEMPRESA = @CODIGOEMPRESA)" &
                                " AND (CHAVELCTOFISSAI = @CHAVELCTOFISSAI) " &
                                " AND (SEQ = @SEQ) "
                            End If

                            Dim comando = ConexaoBancoDadosFireBird.CriarComando(SQL)

                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CHAVELCTOFISSAI", chaveLancamento, tabela)
                            ' NrSeq is bound as SEQ, the same value the lookup above searched for.
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@SEQ", NrSeq, tabela)

                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOESTAB", .Fields("CD_FILIAL_MIVORIO").Value, tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@DATALCTOFIS", Format(CDate(Registros_Lancamentos_Outros_Creditos.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"), tabela)

                            If X_Natureza_Ja_Cadastrada = False Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOPRODUTO", .Fields("CD_MATERIAL").Value, tabela)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOPRODUTO", Get_Codigo_Produto_Firebird(.Fields("CD_REFERENCIA").Value), tabela)
                            End If

                            ' The destination state is bound as read, without truncation.
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@SIGLAESTADODEST", .Fields("DS_UF").Value, tabela)
                            ' Every DIFAL value is rounded to two decimals and sent with a dot, so
                            ' 150.456 becomes "150.46".
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VLRBCUFDEST", Replace(Format(CDbl(.Fields("VL_BC_ICMS_UF_DEST").Value), "0.00"), ",", "."), tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@PERCFCPUFDEST", Replace(Format(CDbl(.Fields("PR_ICMS_FCP_UF_DEST").Value), "0.00"), ",", "."), tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ALIQICMSUFDEST", Replace(Format(CDbl(.Fields("PR_ICMS_INTERNA_UF_DEST").Value), "0.00"), ",", "."), tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ALIQICMSINT", Replace(Format(CDbl(.Fields("PR_ICMS_INTEREST_UFS_ENVOL").Value), "0.00"), ",", "."), tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@PERCPARTICMSINT", Replace(Format(CDbl(.Fields("PR_ICMS_PARTILHA").Value), "0.00"), ",", "."), tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VLRICMSFCPUFDEST", Replace(Format(CDbl(.Fields("VL_ICMS_RELATIVO_FCP_UF_DEST").Value), "0.00"), ",", "."), tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VLRICMSINTUFDEST", Replace(Format(CDbl(.Fields("VL_ICMS_UF_DEST").Value), "0.00"), ",", "."), tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VLRICMSINTUFREM", Replace(Format(CDbl(.Fields("VL_ICMS_UF_REMET").Value), "0.00"), ",", "."), tabela)

                            ConexaoBancoDadosFireBird.ExecutarComando(comando)

                            ' NrSeq advances only after a row is written, so numbering runs 1, 2,
                            ' 3 in reading order.
                            NrSeq += 1
                            .MoveNext()
                        End While
                    End If
                    NrSeq = 1
                    .Close()
                End With
            End If

            '-------------------------------------------------------------------------------------------------------------------
            'Inclusão do detalhamento das substituições tributárias da nota (LCTOFISSAISUBTRIBUT)
            '------------------------------------------------------------------------------------------------------------------
            If Registros_Empresas_Configuracao_Exportacao.Fields("X_WEBSERVICE_SAIDA_ST").Value = True Then
                st_Status.Text = "Aguarde... Pesquisando Detalhamento Susb. Tributária "
                System.Windows.Forms.Application.DoEvents()
                With Registros_Notas_Fiscais_Subst_Tribut
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ' Only rows with X_CONTABILIDADE = 1 are read, and the section runs only when
                    ' X_WEBSERVICE_SAIDA_ST is set.
                    SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_SAIDAS_SUBSTITUICAO_TRIBUTARIA" _
                          & " WHERE X_CONTABILIDADE = 1" _
                          & " AND CD_LANCAMENTO = " & Cd_Lancamento
                    .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    SQL = String.Empty
                    If .RecordCount > 0 Then
                        .MoveFirst()

                        While Not .EOF
                            ' The status text is set again for every substitution row.
                            st_Status.Text = "Aguarde... Gerando Detalhamento Susb. Tributária "
                            System.Windows.Forms.Application.DoEvents()

                            ' The fiscal operation is resolved per row from CD_OPERACAO_FISCAL
                            ' before the row is written.
                            Dim codSubtrib = ObterVerificarOperacaoFiscalCadastrada(Cd_Lancamento, .Fields("CD_OPERACAO_FISCAL").Value.ToString.ToLongNew())

                            Dim numeroItem = CLng(.Fields("CD_ITEM").Value)

                            Ds_Cfop = Replace(.Fields("DS_CFOP").Value, ".", "")

                            If Not IsDBNull(.Fields("DS_EXTENSAO_CONTABIL_FR_PGTO").Value) Then
                                Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL_FR_PGTO").Value
                            Else
                                Select Case .Fields("CD_TIPO_PAGAMENTO").Value
                                    Case 0
                                        Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                                    Case 1
                                        Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL").Value
                                    Case 2
                                        Ds_Cfop = Ds_Cfop & .Fields("DS_EXTENSAO_CONTABIL").Value
                                End Select
                            End If
                            Ds_Cfop = Replace(Ds_Cfop, " ", "")

                            Dim chaveLancamento As Long = Get_Chave_Lcto_Fis_Sai_Firebird(Chave_Historico, Codigo_Empresa_Mivorio_Tributario)

                            ' Substitution rows are identified by CD_ITEM as SEQ under the header
                            ' key, like the PIS/COFINS rows.
                            SQL = "SELECT * FROM LCTOFISSAISUBTRIBUT WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND CHAVELCTOFISSAI = " & chaveLancamento & " AND SEQ = " & .Fields("CD_ITEM").Value

                            Dim adaptador = ConexaoBancoDadosFireBird.ObterAdapter(SQL)

                            Dim dataSet As New DataSet
                            adaptador.FillSchema(dataSet, SchemaType.Source, "LCTOFISSAISUBTRIBUT")
                            adaptador.Fill(dataSet, "LCTOFISSAISUBTRIBUT")

                            Dim tabela = dataSet.Tables("LCTOFISSAISUBTRIBUT")

                            If tabela.Rows.Count <= 0 Then
                                SQL = "INSERT INTO LCTOFISSAISUBTRIBUT ( " &
                                      " CODIGOEMPRESA, " &
                                      " CHAVELCTOFISSAI, " &
                                      " SEQ, " &
                                      " CODIGOESTAB, " &
                                      " DATALCTOFIS, " &
                                      " VALORDESPESA, " &
                                      " CODIGOANTECIPACAO, " &
                                      " CODIGOCFOP, " &
                                      " ALIQIMPOSTOCFOP, " &
                                      " CODIGOOPERACAOFIS, " &
                                      " BASECALCULOSUBTRIBUT, " &
                                      " VALORSUBTRIBUT, " &
                                      " BASECALCICMSPROP, " &
                                      " VALORICMSPROP, " &
                                      " SIGLAESTADO, " &
                                      " CODIGOOBS, " &
                                      " COMPLOBS, " &
                                      " CODIGOPRODUTO, " &
                                      "  VALORSTRETIDOANT, " &
                                      " BCSTRETIDOANT, " &
                                      " ALIQICMSSUPORT, " &
                                      " ALIQICMSEFETIVO, " &
                                      " REDUCAOBCICMSEFETIVO, " &
                                      " VALORICMSEFETIVO, " &
                                      " BCICMSEFETIVO" &
                                      ")" &
                                      "VALUES                          (" &
                                      "@CODIGOEMPRESA, " &
                                      "@CHAVELCTOFISSAI, " &
                                      "@SEQ, " &
                                      "@CODIGOESTAB, " &
                                      "@DATALCTOFIS, " &
                                      "@VALORDESPESA, " &
                                      "@CODIGOANTECIPACAO, " &
                                      "@CODIGOCFOP, " &
                                      "@ALIQIMPOSTOCFOP, " &
                                      "@CODIGOOPERACAOFIS, " &
                                      "@BASECALCULOSUBTRIBUT, " &
                                      "@VALORSUBTRIBUT, " &
                                      "@BASECALCICMSPROP, " &
                                      "@VALORICMSPROP, " &
                                      "@SIGLAESTADO, " &
                                      "@CODIGOOBS, " &
                                      "@COMPLOBS, " &
                                      "@CODIGOPRODUTO, " &
                                      " @VALORSTRETIDOANT," &
                                      " @BCSTRETIDOANT," &
                                      " @ALIQICMSSUPORT," &
                                      " @ALIQICMSEFETIVO," &
                                      " @REDUCAOBCICMSEFETIVO," &
                                      " @VALORICMSEFETIVO," &
                                      " @BCICMSEFETIVO)"
                            Else
                                ' The vbNewLine breaks inside this text are only whitespace to the
                                ' SQL parser.
                                SQL = "UPDATE LCTOFISSAISUBTRIBUT SET " &
                                      "CODIGOEMPRESA = @CODIGOEMPRESA, " &
                                      "CHAVELCTOFISSAI = @CHAVELCTOFISSAI, " &
                                      "SEQ = @SEQ, " &
                                      "CODIGOESTAB = @CODIGOESTAB, " &
                                      "DATALCTOFIS = @DATALCTOFIS, " &
                                      "VALORDESPESA = @VALORDESPESA, " &
                                      "CODIGOANTECIPACAO = @CODIGOANTECIPACAO, " &
                                      "CODIGOCFOP = @CODIGOCFOP, " &
                                      "ALIQIMPOSTOCFOP = @ALIQIMPOSTOCFOP, " &
                                      "CODIGOOPERACAOFIS = @CODIGOOPERACAOFIS, " &
                                      "BASECALCULOSUBTRIBUT = @BASECALCULOSUBTRIBUT, " &
                                      "VALORSUBTRIBUT = @VALORSUBTRIBUT, " &
                                      "BASECALCICMSPROP = @BASECALCICMSPROP, " &
                                      "VALORICMSPROP = @VALORICMSPROP, " &
                                      "SIGLAESTADO = @SIGLAESTADO, " &
                                      "CODIGOOBS = @CODIGOOBS, " & vbNewLine &
                                      "          ALIQICMSSUPORT = @ALIQICMSSUPORT," & vbNewLine &
                                      "          ALIQICMSEFETIVO = @ALIQICMSEFETIVO," & vbNewLine &
                                      "          REDUCAOBCICMSEFETIVO = @REDUCAOBCICMSEFETIVO," & vbNewLine &
                                      "          VALORICMSEFETIVO = @VALORICMSEFETIVO," & vbNewLine &
                                      "          BCICMSEFETIVO = @BCICMSEFETIVO," &
                                      "COMPLOBS = @COMPLOBS, " &
                                      "BCSTRETIDOANT = @BCSTRETIDOANT, " &
                                      "VALORSTRETIDOANT = @VALORSTRETIDOANT, " &
                                      "CODIGOPRODUTO = @CODIGOPRODUTO " &
                                      "WHERE CODIGOEMPRESA = @CODIGOEMPRESA " &
                                      "AND CHAVELCTOFISSAI = @CHAVELCTOFISSAI " &
                                      "AND SEQ = @SEQ"
                            End If

                            Dim comando = ConexaoBancoDadosFireBird.CriarComando(SQL)

                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CHAVELCTOFISSAI", chaveLancamento, tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@SEQ", .Fields("CD_ITEM").Value, tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOESTAB", .Fields("CD_FILIAL_MIVORIO").Value, tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@DATALCTOFIS", Format(CDate(Registros_Lancamentos_Outros_Creditos.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"), tabela)
                            ' Accessory expenses are formatted to two decimals with a dot.
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALORDESPESA", Replace(Format(CDbl(.Fields("VL_DESPESAS_ACESSORIAS").Value), "0.00"), ",", "."), tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOANTECIPACAO", .Fields("CD_ANTECIPACAO").Value, tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOCFOP", Replace(Ds_Cfop, ".", ""), tabela)
                            ' The CFOP rate is Al_ICMS as text with its comma replaced by a dot.
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ALIQIMPOSTOCFOP", Replace(.Fields("Al_ICMS").Value, ",", "."), tabela)
                            ' codSubtrib is the fiscal-operation code resolved for this row before
                            ' the write.
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOOPERACAOFIS", codSubtrib, tabela)
                            ' Company types other than 10 always send the ST base and value, with
                            ' a null value sent as 0. Type 10 sends them only when
                            ' X_CREDITA_ICMS_ST = 1 and zeros otherwise, matching the contábil
                            ' rule in the CFOP totals.
                            If Nr_Tipo_Empresa <> 10 Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@BASECALCULOSUBTRIBUT", Replace(Format(CDbl(.Fields("VL_BASE_ICMS_SUBST").Value), "0.00"), ",", "."), tabela)
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALORSUBTRIBUT", Replace(Format(CDbl(If(IsDBNull(.Fields("Vl_ICMS_SUBST").Value), 0, .Fields("Vl_ICMS_SUBST").Value)), "0.00"), ",", "."), tabela)
                            Else
                                If (.Fields("X_CREDITA_ICMS_ST").Value = 1) Then
                                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@BASECALCULOSUBTRIBUT", Replace(Format(CDbl(.Fields("VL_BASE_ICMS_SUBST").Value), "0.00"), ",", "."), tabela)
                                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALORSUBTRIBUT", Replace(Format(CDbl(.Fields("Vl_ICMS_SUBST").Value), "0.00"), ",", "."), tabela)
                                Else
                                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@BASECALCULOSUBTRIBUT", Replace(Format(CDbl(0), "0.00"), ",", "."), tabela)
                                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALORSUBTRIBUT", Replace(Format(CDbl(0), "0.00"), ",", "."), tabela)
                                End If
                            End If
                            ' The retained ST base is read through the recordset's name, which is
                            ' the same recordset that .Fields refers to here; both retained values
                            ' are bound unformatted.
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@BCSTRETIDOANT", Registros_Notas_Fiscais_Subst_Tribut.Fields("VL_BASE_ICMS_SUBST_RETIDO").Value, tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALORSTRETIDOANT", .Fields("VL_ICMS_SUBST_RETIDO").Value, tabela)
                            ' PR_ST and NR_PERCENTUAL_RED_ICMS are bound as read, without
                            ' formatting.
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ALIQICMSSUPORT", .Fields("PR_ST").Value, tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@REDUCAOBCICMSEFETIVO", .Fields("NR_PERCENTUAL_RED_ICMS").Value, tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALORFCPSTRETIDOANT", .Fields("VL_FCP_ST_RET").Value, tabela)
                            ' The effective-ICMS base, rate and value are fixed at "0.00", and the
                            ' proportional base and value at "0".
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@BCICMSEFETIVO", "0.00", tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ALIQICMSEFETIVO", "0.00", tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALORICMSEFETIVO", "0.00", tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@BASECALCICMSPROP", "0", tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALORICMSPROP", "0", tabela)
                            ' The state is the header's origin state, bound without truncation.
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@SIGLAESTADO", Registros_Lancamentos_Outros_Creditos.Fields("DS_UF_ORIGEM").Value, tabela)
                            ' Observation code and complement are always written as null.
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOOBS", DBNull.Value, tabela)
                            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@COMPLOBS", DBNull.Value, tabela)
                            If X_Natureza_Ja_Cadastrada = False Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOPRODUTO", .Fields("CD_MATERIAL").Value, tabela)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOPRODUTO", Get_Codigo_Produto_Firebird(.Fields("CD_REFERENCIA").Value), tabela)
                            End If
                            ConexaoBancoDadosFireBird.ExecutarComando(comando)

                            .MoveNext()
                        End While
                    End If
                    .Close()
                End With
                Registros_Notas_Fiscais_Subst_Tribut = Nothing
            End If


            '-------------------------------------------------------------------------------------------------------------------
            'Inclusão do detalhamento dos Cupons Referênciados
            '----------------------------------------------------------------------------------------------------------------

            st_Status.Text = "Aguarde... Pesquisando Detalhamento C114 - Cupons Referenciados "
            System.Windows.Forms.Application.DoEvents()

            With Registros_Notas_Fiscais_C114
                ' Receipt rows are keyed by Nr_Seq_Cupom, which counts 1, 2, 3 in the order the
                ' join returns them. A re-export updates rows by position, not by receipt.
                Dim Nr_Seq_Cupom = 1
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                If .State = 1 Then Registros_Notas_Fiscais_C114.Close()
                ' Referenced receipts come from joining the C110 and C114 views on CD_NOTA. No
                ' rows means no receipt records are written.
                SQL = "SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_C110" &
                          " INNER JOIN DBO.SEL_EXPORTA_SPED_FISCAL_C114 " &
                          " ON DBO.SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_C110.CD_NOTA = DBO.SEL_EXPORTA_SPED_FISCAL_C114.CD_NOTA" &
                          " WHERE DBO.SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_C110.CD_NOTA =  " & Cd_Lancamento
                .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                SQL = String.Empty
                If .RecordCount > 0 Then
                    .MoveFirst()
                    While Not .EOF
                        st_Status.Text = "Aguarde... Gerando Detalhamento C114 - Cupons Referenciados "
                        System.Windows.Forms.Application.DoEvents()
                        Dim chaveLancamento As Long = Get_Chave_Lcto_Fis_Sai_Firebird(Chave_Historico, Codigo_Empresa_Mivorio_Tributario)

                        ' The printer code is looked up by company, by the receipt row's branch
                        ' and by its series.
                        Dim codigoECF As String = Get_Chave_ECF_Firebird(Codigo_Empresa_Mivorio_Tributario, .Fields("CD_FILIAL_MIVORIO").Value, .Fields("NR_SERIE").Value)

                        Dim dataSet As New DataSet
                        ' A code of 0 sends the branch that registers the fiscal printer before
                        ' the receipt row is written. CDbl raises on a non-numeric code, which
                        ' ends the export in the Catch.
                        If (CDbl(codigoECF) = 0) Then

                            Dim TbECF As New ADODB.Recordset

                            ' Inside this With block every ".Fields" refers to TbECF, not to the
                            ' receipt recordset. That is why the outer printer code is read
                            ' through Registros_Notas_Fiscais_C114.Fields by name at the next SQL.
                            With TbECF
                                .ActiveConnection = CnBanco
                                .CursorLocation = CursorLocationEnum.adUseClient
                                ' The printer view is queried by the CD_IMPRESSORA of the receipt
                                ' row.
                                SQL = "SELECT * FROM DBO.SEL_EXPORTA_MIVORIO_OUTRAS_NOTAS_C114 WHERE CD_IMPRESSORA = " & Registros_Notas_Fiscais_C114.Fields("CD_IMPRESSORA").Value
                                .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                                SQL = String.Empty
                                If .RecordCount > 0 Then

                                    ' Firebird printers are matched by company, series and
                                    ' establishment.
                                    SQL = "SELECT * FROM IMPRESSORAFISCAL WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND NUMEROSERIE = '" & Replace(Convert.ToString(TbECF.Fields("NR_SERIE").Value), "'", "''") & "' AND CODIGOESTAB = " & TbECF.Fields("CD_FILIAL_MIVORIO").Value

                                    Dim adaptador = ConexaoBancoDadosFireBird.ObterAdapter(SQL)

                                    dataSet = New DataSet
                                    adaptador.FillSchema(dataSet, SchemaType.Source, "IMPRESSORAFISCAL")
                                    adaptador.Fill(dataSet, "IMPRESSORAFISCAL")
                                    Dim tabelaImpressora = dataSet.Tables("IMPRESSORAFISCAL")

                                    If tabelaImpressora.Rows.Count <= 0 Then
                                        SQL = "INSERT INTO IMPRESSORAFISCAL ( " &
                                          " CODIGOEMPRESA, " &
                                          " CODIGOIMPRESSORAFISCAL, " &
                                          " CODIGOESTAB, " &
                                          " DESCRIMPRESSORAFISCAL, " &
                                          " NUMEROSERIE, " &
                                          " TIPOIMPRESSORAFISCAL, " &
                                          " INCREMENTOREDUCAOZ, " &
                                          " DETALHAFORMAPGTO, " &
                                          " NRCAIXA, " &
                                          " CDMODELO" &
                                          ")" &
                                          "VALUES                       (@CODIGOEMPRESA, " &
                                          "                              @CODIGOIMPRESSORAFISCAL, " &
                                          "                              @CODIGOESTAB, " &
                                          "                              @DESCRIMPRESSORAFISCAL, " &
                                          "                              @NUMEROSERIE, " &
                                          "                              @TIPOIMPRESSORAFISCAL, " &
                                          "                              @INCREMENTOREDUCAOZ, " &
                                          "                              @DETALHAFORMAPGTO, " &
                                          "                              @NRCAIXA, " &
                                          "                              @CDMODELO)"

                                        ' For a new printer the code is generated before the
                                        ' parameters are bound, so @CODIGOIMPRESSORAFISCAL and the
                                        ' receipt row below both get the new value.
                                        codigoECF = Get_Max_ECF_Firebird(Codigo_Empresa_Mivorio_Tributario, .Fields("CD_FILIAL_MIVORIO").Value)
                                    Else
                                        ' The UPDATE is keyed by company, printer code and
                                        ' establishment, using the code read again just below.
                                        SQL = "UPDATE IMPRESSORAFISCAL " &
                                          "SET CODIGOEMPRESA = @CODIGOEMPRESA, " &
                                          "CODIGOIMPRESSORAFISCAL = @CODIGOIMPRESSORAFISCAL, " &
                                          "CODIGOESTAB = @CODIGOESTAB, " &
                                          "DESCRIMPRESSORAFISCAL = @DESCRIMPRESSORAFISCAL, " &
                                          "NUMEROSERIE = @NUMEROSERIE, " &
                                          "TIPOIMPRESSORAFISCAL = @TIPOIMPRESSORAFISCAL, " &
                                          "INCREMENTOREDUCAOZ = @INCREMENTOREDUCAOZ, " &
                                          "DETALHAFORMAPGTO = @DETALHAFORMAPGTO, " &
                                          "NRCAIXA = @NRCAIXA, " &
                                          "CDMODELO = @CDMODELO " &
                                          "WHERE CODIGOEMPRESA = @CODIGOEMPRESA " &
                                          "AND CODIGOIMPRESSORAFISCAL = @CODIGOIMPRESSORAFISCAL " &
                                          "AND CODIGOESTAB = @CODIGOESTAB"

                                        ' For an existing printer the code is read again by
                                        ' establishment and series, and that value is the one
                                        ' bound below.
                                        codigoECF = Get_Chave_ECF_Firebird(Codigo_Empresa_Mivorio_Tributario, .Fields("CD_FILIAL_MIVORIO").Value, .Fields("NR_SERIE").Value)
                                    End If

                                    Dim comandoInsertImpressoraFiscal = ConexaoBancoDadosFireBird.CriarComando(SQL)

                                    ConexaoBancoDadosFireBird.AdicionarParametro(comandoInsertImpressoraFiscal, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, tabelaImpressora)
                                    ConexaoBancoDadosFireBird.AdicionarParametro(comandoInsertImpressoraFiscal, "@CODIGOIMPRESSORAFISCAL", codigoECF, tabelaImpressora)
                                    ConexaoBancoDadosFireBird.AdicionarParametro(comandoInsertImpressoraFiscal, "@CODIGOESTAB", .Fields("CD_FILIAL_MIVORIO").Value, tabelaImpressora)
                                    ConexaoBancoDadosFireBird.AdicionarParametro(comandoInsertImpressoraFiscal, "@DESCRIMPRESSORAFISCAL", .Fields("DS_IMPRESSORA").Value, tabelaImpressora)
                                    ConexaoBancoDadosFireBird.AdicionarParametro(comandoInsertImpressoraFiscal, "@NUMEROSERIE", .Fields("NR_SERIE").Value, tabelaImpressora)
                                    ' Printer type and model are fixed at "2D", and the
                                    ' Z-reduction increment and payment detailing at "0".
                                    ConexaoBancoDadosFireBird.AdicionarParametro(comandoInsertImpressoraFiscal, "@TIPOIMPRESSORAFISCAL", "2D", tabelaImpressora)
                                    ConexaoBancoDadosFireBird.AdicionarParametro(comandoInsertImpressoraFiscal, "@DETALHAFORMAPGTO", "0", tabelaImpressora)
                                    ConexaoBancoDadosFireBird.AdicionarParametro(comandoInsertImpressoraFiscal, "@INCREMENTOREDUCAOZ", "0", tabelaImpressora)
                                    ' The cash-register number comes from the printer view.
                                    ConexaoBancoDadosFireBird.AdicionarParametro(comandoInsertImpressoraFiscal, "@NRCAIXA", .Fields("NR_CAIXA").Value, tabelaImpressora)
                                    ConexaoBancoDadosFireBird.AdicionarParametro(comandoInsertImpressoraFiscal, "@CDMODELO", "2D", tabelaImpressora)

                                    ConexaoBancoDadosFireBird.ExecutarComando(comandoInsertImpressoraFiscal)

                                End If
                                .Close()
                            End With
                            TbECF = Nothing
                        End If

                        SQL = "SELECT * FROM LCTOFISSAISPEDC114 WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND CHAVELCTOFISSAI = " & chaveLancamento & " AND SEQ = " & Nr_Seq_Cupom
                        Dim adaptador1 = ConexaoBancoDadosFireBird.ObterAdapter(SQL)

                        dataSet = New DataSet
                        adaptador1.FillSchema(dataSet, SchemaType.Source, "LCTOFISSAISPEDC114")
                        adaptador1.Fill(dataSet, "LCTOFISSAISPEDC114")
                        Dim tabelaCupom = dataSet.Tables("LCTOFISSAISPEDC114")

                        If tabelaCupom.Rows.Count <= 0 Then
                            SQL = "INSERT INTO LCTOFISSAISPEDC114 (" &
                                  "CODIGOEMPRESA, " &
                                  "	CHAVELCTOFISSAI, " &
                                  " SEQ, " &
                                  " CODIGOESTAB, " &
                                  " DATALCTOFIS, " &
                                  " NUMERONF, " &
                                  " DATADOCREF, " &
                                  " CDMODELO,  " &
                                  " CODIGOIMPRESSORAFISCAL," &
                                  " CODIGOINFCOMPL, " &
                                  " COMPLINFCOMPL)" &
                                  "  VALUES (@CODIGOEMPRESA, " &
                                  "@CHAVELCTOFISSAI, " &
                                  "@SEQ, " &
                                  "@CODIGOESTAB, " &
                                  "@DATALCTOFIS, " &
                                  "@NUMERONF, " &
                                  "@DATADOCREF, " &
                                  "@CDMODELO, " &
                                  "@CODIGOIMPRESSORAFISCAL, " &
                                  "@CODIGOINFCOMPL, " &
                                  "@COMPLINFCOMPL)"
                        Else
                            ' This UPDATE leaves the key columns out of SET.
                            SQL = "UPDATE LCTOFISSAISPEDC114 SET " &
                                  " CODIGOESTAB = @CODIGOESTAB, " &
                                  " DATALCTOFIS = @DATALCTOFIS, " &
                                  " NUMERONF = @NUMERONF, " &
                                  " DATADOCREF = @DATADOCREF, " &
                                  " CDMODELO = @CDMODELO, " &
                                  " CODIGOIMPRESSORAFISCAL = @CODIGOIMPRESSORAFISCAL, " &
                                  " CODIGOINFCOMPL = @CODIGOINFCOMPL, " &
                                  " COMPLINFCOMPL = @COMPLINFCOMPL" &
                                  " WHERE (CODIGOEMPRESA = @CODIGOEMPRESA)" &
                                  " AND (CHAVELCTOFISSAI = @CHAVELCTOFISSAI) " &
                                  " AND (SEQ = @SEQ) "
                        End If
                        Dim comando = ConexaoBancoDadosFireBird.CriarComando(SQL)

                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, tabelaCupom)
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CHAVELCTOFISSAI", chaveLancamento, tabelaCupom)
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@SEQ", Nr_Seq_Cupom, tabelaCupom)
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOESTAB", .Fields("CD_FILIAL_MIVORIO").Value, tabelaCupom)
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@DATALCTOFIS", Format(CDate(Registros_Lancamentos_Outros_Creditos.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"), tabelaCupom)
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@NUMERONF", .Fields("NR_DOCUMENTO").Value, tabelaCupom)
                        ' DATADOCREF is the receipt date, in the same text form as the other
                        ' dates.
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@DATADOCREF", Format(CDate(.Fields("DT_CUPOM_FISCAL").Value), "dd-MM-yyyy"), tabelaCupom)
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CDMODELO", "2D", tabelaCupom)
                        ' codigoECF is either the code found at the start of this row or the one
                        ' set in the printer branch.
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOIMPRESSORAFISCAL", codigoECF, tabelaCupom)
                        ' The message code comes from the joined row, and the message text is
                        ' bound just below.
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOINFCOMPL", .Fields("CD_MENSAGEM").Value, tabelaCupom)
                        ' The complementary text is cut to its first 300 characters.
                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@COMPLINFCOMPL", Mid(.Fields("DS_MENSAGEM").Value, 1, 300), tabelaCupom)

                        ConexaoBancoDadosFireBird.ExecutarComando(comando)

                        Nr_Seq_Cupom += 1

                        .MoveNext()
                    End While
                End If
                .Close()
                Registros_Notas_Fiscais_Subst_Tribut = Nothing
            End With

            '------------------------------------------------------------------------------------------------------------------
            'Inclusão do detalhamento de rateio por centro de custo contábil (a partir do CTB 1.14)
            '------------------------------------------------------------------------------------------------------------------
            If Registros_Empresas_Configuracao_Exportacao.Fields("X_WEBSERVICE_SAIDA_CENTRO_CUSTO").Value = True Then
                st_Status.Text = "Aguarde... Pesquisando Centro de Custo "
                System.Windows.Forms.Application.DoEvents()

                ' The cost-centre query is the same for every nature, so each cost-centre row is
                ' processed once per nature in the list.
                For Each Nt As NaturezaCFOP In Lista_NaturezaCFOPCTB

                    With Registros_Notas_Fiscais_Centro_Custo
                        If Registros_Notas_Fiscais_Centro_Custo.State = 1 Then Registros_Notas_Fiscais_Centro_Custo.Close()
                        .ActiveConnection = CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient
                        SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_CENTRO_CUSTO WHERE CD_LANCAMENTO = " & Cd_Lancamento
                        .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                        SQL = String.Empty
                        Dim CdConta As String = ""
                        Dim ListaCodigoCCcodigos As New List(Of Integer)
                        If Registros_Notas_Fiscais_Centro_Custo.RecordCount > 0 Then
                            .MoveFirst()
                            While Not .EOF

                                ' Lista_TabelaCTBFis is read right after this call, which receives
                                ' the nature's account-table code.
                                Call Get_Dados_Tabela_CTB(Nt.CodigoTABCTBFISVLRContabil, Codigo_Empresa_Mivorio_Tributario)
                                Dim Valor_Receita As String = String.Empty
                                For Each Ct As TabelaCTBFis In Lista_TabelaCTBFis

                                    With TbFilial
                                        If TbFilial.State = 1 Then TbFilial.Close()
                                        .ActiveConnection = CnBanco
                                        .CursorLocation = CursorLocationEnum.adUseClient
                                        SQL = "SELECT CD_FILIAL_MIVORIO, SUM(VL_CUSTO) AS VL_CUSTO FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_CENTRO_CUSTO WHERE CD_LANCAMENTO = " & Cd_Lancamento & " GROUP BY CD_FILIAL_MIVORIO "
                                        .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                                        SQL = String.Empty
                                    End With

                                    ' An accounting-table row is used only when its account is not
                                    ' blank and the account's management-entry code, found through
                                    ' two Firebird helpers, compares greater than "0".
                                    If Trim(Ct.ContaCTB) <> "" AndAlso Get_Codigo_Conta_CTB_Lancamento_Gerencial_Firebird(Get_Codigo_Conta_CTB_Firebird(Ct.ContaCTB, Codigo_Empresa_Mivorio_Tributario), Codigo_Empresa_Mivorio_Tributario) > "0" Then

                                        Dim codigoLctoFisCCcusto As Long = Get_Chave_Lcto_Fis_Sai_Firebird(Chave_Historico, Codigo_Empresa_Mivorio_Tributario)
                                        CdConta = codigoLctoFisCCcusto
                                        CdConta = ("MS" & CdConta.PadLeft(10, "0"c))

                                        ' The existence check is by company, header key and cost
                                        ' centre.
                                        SQL = "SELECT * FROM LCTOFISSAICCUSTOTABCTB WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND CHAVELCTOFISSAI = " & codigoLctoFisCCcusto & " AND CODIGOCENTROCUSTO = " & .Fields("CD_CENTRO_CUSTO").Value
                                        Dim adaptador = ConexaoBancoDadosFireBird.ObterAdapter(SQL)

                                        Dim dataSet = New DataSet
                                        adaptador.FillSchema(dataSet, SchemaType.Source, "LCTOFISSAICCUSTOTABCTB")
                                        adaptador.Fill(dataSet, "LCTOFISSAICCUSTOTABCTB")
                                        Dim tabelaCCusto = dataSet.Tables("LCTOFISSAICCUSTOTABCTB")

                                        ' This is always an INSERT. The row read just before it
                                        ' only supplies the column schema to the parameter calls.
                                        SQL = "INSERT INTO LCTOFISSAICCUSTOTABCTB ( " &
                                              " CODIGOEMPRESA, " &
                                              " CHAVELCTOFISSAI, " &
                                              "  CODIGOTABCTBFIS, " &
                                              " SEQ, " &
                                              " CODIGOCENTROCUSTO, " &
                                              " PERCENTUAL)" &
                                              "VALUES                             (@CODIGOEMPRESA, " &
                                              "                                    @CHAVELCTOFISSAI, " &
                                              "                                     @CODIGOTABCTBFIS," &
                                              "                                     @SEQ, " &
                                              "                                    @CODIGOCENTROCUSTO, " &
                                              "                                    @PERCENTUAL)"

                                        Dim comando = ConexaoBancoDadosFireBird.CriarComando(SQL)

                                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, tabelaCCusto)
                                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CHAVELCTOFISSAI", codigoLctoFisCCcusto, tabelaCCusto)
                                        ' The nature's account-table code and the SEQ of the
                                        ' accounting-table row identify which table entry the
                                        ' split belongs to.
                                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOTABCTBFIS", Nt.CodigoTABCTBFISVLRContabil, tabelaCCusto)
                                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@SEQ", Ct.SEQ, tabelaCCusto)
                                        ' The cost centre comes from the current cost-centre row.
                                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOCENTROCUSTO", .Fields("CD_CENTRO_CUSTO").Value, tabelaCCusto)
                                        ' The split percentage is passed as a Double taken from
                                        ' NR_PERCENTUAL.
                                        ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@PERCENTUAL", CDbl(.Fields("NR_PERCENTUAL").Value), tabelaCCusto)

                                        ConexaoBancoDadosFireBird.ExecutarComando(comando)

                                    End If
                                Next

                                .MoveNext()
                            End While
                        End If
                    End With
                Next

                Registros_Notas_Fiscais_Centro_Custo.Close()
                Registros_Notas_Fiscais_Centro_Custo = Nothing
            End If

            ' The header recordset is closed only here, after every section that reads its row has
            ' run.
            Registros_Lancamentos_Outros_Creditos.Close()
            Registros_Lancamentos_Outros_Creditos = Nothing

            ' State 1 means open, so the check skips Close on an already closed recordset.
            If Registros_Empresas_Configuracao_Exportacao.State = 1 Then Registros_Empresas_Configuracao_Exportacao.Close()
            Registros_Empresas_Configuracao_Exportacao = Nothing

            st_Status.Text = "Aguarde... Gravando Chave"
            System.Windows.Forms.Application.DoEvents()
            ' ---------------------------------------------------------------
            CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET CD_CHAVE_MIVORIO_TRIBUTARIO = " & Nr_Item_Lcto_Fis_Sai & ", CD_STATUS_INTEGRACAO_MIVORIO = 2 WHERE CD_NOTA = " & Cd_Lancamento)
            ' The referenced note is recorded only after the invoice has been marked as exported.
            InserirNotaReferenciadaOutrasSaidas(CStr(Cd_Lancamento))

            st_Status.Text = "Pronto."
            System.Windows.Forms.Application.DoEvents()

        Catch e As Exception
            ' An exception is logged, not rethrown, so the caller cannot tell success from failure
            ' except through the log. Both figures are totals of the same interval: 90 seconds
            ' reads "1.500000 minutos e 90.000000 segundos".
            t_fimArquivo = Now
            ' Subtract gives the TimeSpan elapsed since the start time stored at the top of the
            ' method.
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            Dim Tempo_Exportacao_Arquivo As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"
            ' The log entry records the message, the method name and the timing. The status bar
            ' keeps the text of the step that failed.
            Call Gravar_Log_Exportacao(False,
                                       Ds_Nome_Arquivo_Log,
                                       frm_Integracao_Mivorio_Tributario.TreeView,
                                       e.Message,
                                       System.Reflection.MethodBase.GetCurrentMethod.Name,
                                       "Inicio: " & t_inicioArquivo.ToString _
                                       & "  Fim: " & t_fimArquivo.ToString _
                                       & " Tempo Decorido: " & Tempo_Exportacao_Arquivo,
                                       False)
        End Try
    End Sub

#End Region

End Class

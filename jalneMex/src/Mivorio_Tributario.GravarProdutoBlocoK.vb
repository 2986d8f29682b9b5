' Copies material records from the source database into the PRODUTO table reached through
' ConexaoBancoDadosFireBird. The produced material, and optionally a consumed material, are read
' through the shared ADODB connection CnBanco. For each source row the code looks for an existing
' product by code or by reference, then builds an INSERT or an UPDATE with named parameters. The
' parameters are filled from the row, with fixed fallbacks for missing tax fields. In reference
' mode a newly created product gets a code from Funcoes_Firebird.Get_Max_Produto_Firebird, which
' is returned through the ByRef argument and written back to TBL_MATERIAIS. It relies on the
' class-level CnBanco, Codigo_Empresa_Mivorio_Tributario, Dt_Servidor and st_Status being set
' before the call.
Imports ADODB
Imports nMivorio.Configuracoes
Imports Mivorio.Empresarial.BD.Funcoes
Imports nMivorio.Utils.Extensoes
Imports Mivorio.Empresarial.Utilitarios.Logging
Imports Mivorio.Empresarial.Utilitarios.Utilidade
Imports System.Data.Common

Partial Public Class Mivorio_Tributario

    ''' <summary>
    ''' Ds_Referencia_Produto is both input and output: it is only overwritten when a new product is
    ''' inserted in reference mode. integrarProdutoPorReferencia decides whether
    ''' Cod_Material_Produzir is matched against CD_MATERIAL or CD_REFERENCIA in the source query.
    ''' Failures do not propagate to the caller, because the Catch block reports them and returns.
    ''' </summary>
    Private Sub GravarProdutoBlocoK(ByVal parametrosBlocoKConsumo As ParametrosBlocoKConsumo, ByRef Ds_Referencia_Produto As String, Optional ByVal integrarProdutoPorReferencia As Boolean = False)

        ' This one recordset drives the whole loop. Both the success path and the Finally block
        ' close it.
        Dim rs_registro As New ADODB.Recordset

        Try

            Dim Ds_Sql_Produto As String = ""
            Dim Ds_Sql_Materiais_Consumo As String = ""

            ' A client-side cursor makes RecordCount reliable after Open, and the check below
            ' depends on that count.
            rs_registro.ActiveConnection = CnBanco
            rs_registro.CursorLocation = CursorLocationEnum.adUseClient

            ' A default (Nothing) consumed-material code leaves this clause empty. With a code,
            ' the query returns up to two materials: the produced one plus the consumed one, each
            ' handled by the same loop.
            If parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Consumo <> Nothing Then Ds_Sql_Materiais_Consumo = String.Format(" OR CD_MATERIAL = {0}", parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Consumo)

            If Not integrarProdutoPorReferencia Then
                ' The material code is used unquoted, so this branch expects Cod_Material_Produzir
                ' to be numeric.
                Ds_Sql_Produto = "SELECT * FROM DBO.SEL_MATERIAIS WHERE CD_MATERIAL =  " & parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir & Ds_Sql_Materiais_Consumo

            Else
                ' Apostrophes are doubled so the reference can sit inside a SQL string literal.
                ' The consumed-material clause, when present, still matches by CD_MATERIAL, not by
                ' reference.
                Ds_Sql_Produto = "SELECT * FROM DBO.SEL_MATERIAIS WHERE CD_REFERENCIA =  '" & Replace(CStr(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir), "'", "''") & "'" & Ds_Sql_Materiais_Consumo

            End If

            rs_registro.Open(Ds_Sql_Produto, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            ' The variable is cleared so it can be reused for the per-row PRODUTO queries below.
            Ds_Sql_Produto = String.Empty

            If rs_registro.RecordCount > 0 Then
                rs_registro.MoveFirst()
                ' DoEvents lets the form repaint the status text before the loop, which may take a
                ' while.
                st_Status.Text = "Aguarde... Gerando Cadastro de Produtos - Itens."
                Application.DoEvents()

                Do While Not rs_registro.EOF

                    ' When the integration goes through the web service, nothing is written for
                    ' any row. The loop still advances through MoveNext at the bottom.
                    If Not parametrosBlocoKConsumo.IntegracaoWebService Then

                        If Not parametrosBlocoKConsumo.SaidaProdutoReferencia Then
                            ' In code mode an existing product is found by CODIGOPRODUTO equal to
                            ' the source CD_MATERIAL.
                            Ds_Sql_Produto = "SELECT * FROM PRODUTO WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND CODIGOPRODUTO = " & rs_registro.Fields("CD_MATERIAL").Value

                        Else
                            If Not IsDBNull(rs_registro.Fields("CD_REFERENCIA").Value) Then
                                ' In reference mode the existing product is found by
                                ' REFERENPRODUTO, using the same apostrophe doubling as the source
                                ' query.
                                Ds_Sql_Produto = "SELECT * FROM PRODUTO WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND REFERENPRODUTO = '" & Replace(rs_registro.Fields("CD_REFERENCIA").Value, "'", "''") & "'"
                            Else
                                ' A source row with no reference looks up the literal reference
                                ' '-1' instead. In most cases that finds nothing, so the row is
                                ' treated as new and inserted.
                                Ds_Sql_Produto = "SELECT * FROM PRODUTO WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND REFERENPRODUTO = '-1'"
                            End If
                        End If

                        ' FillSchema runs before Fill so dtProdutos carries the column metadata of
                        ' PRODUTO even when no row matches. The same table is passed to every
                        ' AdicionarParametro call below.
                        Dim dbAdapter_Topicos As System.Data.Common.DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(Ds_Sql_Produto)

                        Dim ds_Produto As New DataSet
                        dbAdapter_Topicos.FillSchema(ds_Produto, SchemaType.Source, "PRODUTO")
                        dbAdapter_Topicos.Fill(ds_Produto, "PRODUTO")
                        Dim dtProdutos As DataTable = ds_Produto.Tables("PRODUTO")
                        ' The row count decides everything that follows. Zero means INSERT, a new
                        ' code in reference mode and a write-back to TBL_MATERIAIS; any positive
                        ' count means UPDATE.
                        Dim ld_registros As Long = dtProdutos.Rows.Count
                        If ld_registros <= 0 Then
                            ' Every column listed here has a matching named parameter that is
                            ' added below. Adding a column requires both a placeholder here and a
                            ' matching AdicionarParametro call.
                            Ds_Sql_Produto = "INSERT INTO PRODUTO ( CODIGOPRODUTO, " &
                                                                  " CODIGOEMPRESA, " &
                                                                  " DESCRPRODUTO, " &
                                                                  " REFERENPRODUTO, " &
                                                                  " CODIGOGRUPOPRODUTO, " &
                                                                  " CODIGONCM, " &
                                                                  " UNIDADEMEDIDA, " &
                                                                  " INDICADORTIPO, " &
                                                                  " DACON, " &
                                                                  " DNF, " &
                                                                  " DATAATUALIZACAO, " &
                                                                  " TIPOCREDITO, " &
                                                                  " TIPODEBITO, " &
                                            " TIPOCREDITOCOFINS, " &
                                            " TIPODEBITOCOFINS, " &
                                                                  " CSTENTRADA, " &
                                                                  " CSTSAIDA, " &
                                                                  " CSTCOFINSSAIDA, " &
                                                                  " CSTCOFINSENTRADA, " &
                                            " DACONALIQPISENT, " &
                                            " DACONALIQCOFINSENT, " &
                                            " DACONALIQPISSAI, " &
                                            " DACONALIQCOFINSSAI, " &
                                            " DACONTIPORECEITA, " &
                                            " DACONCODIGOESPEC, " &
                                            " CODBARRA, " &
                                            " CONTACTB)" &
                                            "VALUES              (@CODIGOPRODUTO, " &
                                                                  " @CODIGOEMPRESA, " &
                                                                  " @DESCRPRODUTO, " &
                                                                  " @REFERENPRODUTO, " &
                                                                  " @CODIGOGRUPOPRODUTO, " &
                                                                  " @CODIGONCM, " &
                                                                  " @UNIDADEMEDIDA, " &
                                                                  " @INDICADORTIPO, " &
                                                                  " @DACON, " &
                                                                  " @DNF, " &
                                                                  " @DATAATUALIZACAO, " &
                                                                  " @TIPOCREDITO, " &
                                                                  " @TIPODEBITO, " &
                                            " @TIPOCREDITOCOFINS, " &
                                            " @TIPODEBITOCOFINS, " &
                                                                  " @CSTENTRADA, " &
                                                                  " @CSTSAIDA, " &
                                                                  " @CSTCOFINSSAIDA, " &
                                                                  " @CSTCOFINSENTRADA, " &
                                            " @DACONALIQPISENT, " &
                                            " @DACONALIQCOFINSENT, " &
                                            " @DACONALIQPISSAI, " &
                                            " @DACONALIQCOFINSSAI, " &
                                            " @DACONTIPORECEITA, " &
                                            " @DACONCODIGOESPEC, " &
                                            " @CODBARRA, " &
                                            " @CONTACTB)"

                        Else

                            ' The SET list does not change CODIGOPRODUTO, so an update never
                            ' renumbers an existing product.
                            Ds_Sql_Produto = "UPDATE PRODUTO SET CODIGOEMPRESA = @CODIGOEMPRESA, DESCRPRODUTO = @DESCRPRODUTO, REFERENPRODUTO = @REFERENPRODUTO, CODIGOGRUPOPRODUTO = @CODIGOGRUPOPRODUTO, CODIGONCM = @CODIGONCM, UNIDADEMEDIDA = @UNIDADEMEDIDA, INDICADORTIPO = @INDICADORTIPO, CODBARRA = @CODBARRA,DNF = @DNF, DATAATUALIZACAO = @DATAATUALIZACAO, DACON = @DACON,TIPOCREDITO = @TIPOCREDITO,TIPODEBITO = @TIPODEBITO,TIPOCREDITOCOFINS = @TIPOCREDITOCOFINS,TIPODEBITOCOFINS = @TIPODEBITOCOFINS,CSTENTRADA = @CSTENTRADA,CSTSAIDA = @CSTSAIDA,CSTCOFINSENTRADA = @CSTCOFINSENTRADA,CSTCOFINSSAIDA = @CSTCOFINSSAIDA,DACONALIQCOFINSENT = @DACONALIQCOFINSENT,DACONALIQPISENT = @DACONALIQPISENT,DACONALIQPISSAI = @DACONALIQPISSAI,DACONALIQCOFINSSAI = @DACONALIQCOFINSSAI,DACONTIPORECEITA = @DACONTIPORECEITA, DACONCODIGOESPEC = @DACONCODIGOESPEC, CONTACTB = @CONTACTB WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CODIGOPRODUTO = @CODIGOPRODUTO "

                        End If

                        If ld_registros > 0 Then
                            ' This replacement only matches the trailing WHERE condition of the
                            ' UPDATE, because the INSERT text has no "CODIGOPRODUTO = " in it.
                            ' Existing products are therefore always updated by company plus
                            ' REFERENPRODUTO. For example, in code mode material 1234 is stored
                            ' with reference "1234", and the update targets REFERENPRODUTO =
                            ' '1234'.
                            Ds_Sql_Produto = Replace(Ds_Sql_Produto, "CODIGOPRODUTO = @CODIGOPRODUTO ", "REFERENPRODUTO = @REFERENPRODUTO ")
                        End If

                        ' This value stays "0" unless a new product is inserted in reference mode.
                        ' Only that case later writes it back to TBL_MATERIAIS.
                        Dim Ds_Referencia_Produto_Saida As String = "0"

                        ' New products are always inserted. Existing ones are rewritten only when
                        ' AtualizaProdutoSaida is set; otherwise the row is left untouched.
                        If parametrosBlocoKConsumo.AtualizaProdutoSaida = True Or ld_registros = 0 Then

                            Dim cmdMovimento_Itens As DbCommand = ConexaoBancoDadosFireBird.CriarComando(Ds_Sql_Produto)

                            If Not parametrosBlocoKConsumo.SaidaProdutoReferencia Then
                                ' In code mode the product code and the reference both come from
                                ' CD_MATERIAL. The reference is cut to 60 characters.
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@CODIGOPRODUTO", rs_registro.Fields("CD_MATERIAL").Value, dtProdutos)
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@REFERENPRODUTO", Left(rs_registro.Fields("CD_MATERIAL").Value, 60), dtProdutos)

                            Else
                                If ld_registros <= 0 Then
                                    ' A new product in reference mode takes its code from
                                    ' Get_Max_Produto_Firebird for this company rather than from
                                    ' the source material code.
                                    Ds_Referencia_Produto_Saida = Funcoes_Firebird.Get_Max_Produto_Firebird(Codigo_Empresa_Mivorio_Tributario)
                                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@CODIGOPRODUTO", Ds_Referencia_Produto_Saida, dtProdutos)
                                    ' The generated code is handed back to the caller through the
                                    ' ByRef parameter, even when the source row has its own
                                    ' reference. When the query returns two rows, the caller sees
                                    ' the code from the last row that was inserted.
                                    Ds_Referencia_Produto = Ds_Referencia_Produto_Saida

                                    If Not IsDBNull(rs_registro.Fields("CD_REFERENCIA").Value) Then
                                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@REFERENPRODUTO", rs_registro.Fields("CD_REFERENCIA").Value, dtProdutos)
                                        ' The source reference is kept as the value written back
                                        ' to TBL_MATERIAIS, so the later UPDATE there stores the
                                        ' same reference it already had.
                                        Ds_Referencia_Produto_Saida = rs_registro.Fields("CD_REFERENCIA").Value

                                    Else
                                        ' With no source reference, the generated code doubles as
                                        ' the reference. For example, a generated code "57"
                                        ' becomes REFERENPRODUTO "57" and is then stored as
                                        ' CD_REFERENCIA of the material.
                                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@REFERENPRODUTO", Ds_Referencia_Produto, dtProdutos)
                                        Ds_Referencia_Produto_Saida = Ds_Referencia_Produto
                                    End If

                                Else
                                    ' Updating an existing product by reference needs only
                                    ' @REFERENPRODUTO, since the rewritten WHERE clause and the
                                    ' SET list never use @CODIGOPRODUTO.
                                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@REFERENPRODUTO", rs_registro.Fields("CD_REFERENCIA").Value, dtProdutos)

                                End If

                            End If

                            ' A missing barcode is written as NULL rather than an empty string.
                            If Not IsDBNull(rs_registro.Fields("CD_CODBARRA").Value) Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@CODBARRA", rs_registro.Fields("CD_CODBARRA").Value, dtProdutos)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@CODBARRA", DBNull.Value, dtProdutos)
                            End If


                            ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, dtProdutos)
                            ' The description is cut to 120 characters before it is bound.
                            ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@DESCRPRODUTO", Left(rs_registro.Fields("DS_MATERIAL").Value, 120), dtProdutos)

                            ' The group code must be numeric and positive to be used. A value of
                            ' 0, a negative number, a non-numeric text or NULL all fall back to
                            ' group "99".
                            If IsNumeric(rs_registro.Fields("CD_GRUPO_MIVORIO_TRIBUTARIO").Value) Then
                                If rs_registro.Fields("CD_GRUPO_MIVORIO_TRIBUTARIO").Value > 0 Then
                                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@CODIGOGRUPOPRODUTO", rs_registro.Fields("CD_GRUPO_MIVORIO_TRIBUTARIO").Value, dtProdutos)
                                Else
                                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@CODIGOGRUPOPRODUTO", "99", dtProdutos)

                                End If
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@CODIGOGRUPOPRODUTO", "99", dtProdutos)

                            End If

                            If Not IsDBNull(rs_registro.Fields("CD_NCM").Value) Then
                                ' The NCM digits are split by position into the dotted form. For
                                ' example, "84713012" becomes "8471" & "." & "30" & "." & "12" =
                                ' "8471.30.12".
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@CODIGONCM", Mid(rs_registro.Fields("CD_NCM").Value, 1, 4) & "." &
                                            Mid(rs_registro.Fields("CD_NCM").Value, 5, 2) & "." & Mid(rs_registro.Fields("CD_NCM").Value, 7, 2), dtProdutos)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@CODIGONCM", DBNull.Value, dtProdutos)

                            End If

                            ' The unit abbreviation is cut to 10 characters.
                            ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@UNIDADEMEDIDA", Left(rs_registro.Fields("DS_ABREVIATURA").Value, 10), dtProdutos)
                            ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@INDICADORTIPO", rs_registro.Fields("CD_TIPO_ITEM").Value, dtProdutos)
                            ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@DNF", 0, dtProdutos) 'Se gravar numero unico da nota fiscal de entrada nao pode alterar no produto e deve voltar a ser sempre zero (0).
                            ' Each insert or update stamps the product with Dt_Servidor, which
                            ' must already be set on the class.
                            ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@DATAATUALIZACAO", Dt_Servidor, dtProdutos)

                            ' Only an explicit False gives 0; any other value of X_GERA_DACON
                            ' gives 1.
                            If rs_registro.Fields("X_GERA_DACON").Value = False Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@DACON", 0, dtProdutos)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@DACON", 1, dtProdutos)
                            End If

                            ' One source column feeds both the PIS and the COFINS credit type, so
                            ' the two columns always receive the same value.
                            If Not IsDBNull(rs_registro.Fields("CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS").Value) Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@TIPOCREDITO", rs_registro.Fields("CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS").Value, dtProdutos)
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@TIPOCREDITOCOFINS", rs_registro.Fields("CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS").Value, dtProdutos)

                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@TIPOCREDITO", "4.3.07.00", dtProdutos)
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@TIPOCREDITOCOFINS", "4.3.07.00", dtProdutos)

                            End If

                            ' The debit type follows the same pattern as the credit type: one
                            ' source column for both taxes.
                            If Not IsDBNull(rs_registro.Fields("CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS").Value) Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@TIPODEBITO", rs_registro.Fields("CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS").Value, dtProdutos)
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@TIPODEBITOCOFINS", rs_registro.Fields("CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS").Value, dtProdutos)

                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@TIPODEBITO", "4.3.05.00", dtProdutos)
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@TIPODEBITOCOFINS", "4.3.05.00", dtProdutos)

                            End If

                            ' The entry CST is shared by PIS and COFINS. It falls back to 50 when
                            ' the source has no value.
                            If Not IsDBNull(rs_registro.Fields("CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA").Value) Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@CSTENTRADA", rs_registro.Fields("CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA").Value, dtProdutos)
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@CSTCOFINSENTRADA", rs_registro.Fields("CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA").Value, dtProdutos)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@CSTENTRADA", 50, dtProdutos)
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@CSTCOFINSENTRADA", 50, dtProdutos)

                            End If

                            ' The exit CST is shared by PIS and COFINS. It falls back to 1 when
                            ' the source has no value.
                            If Not IsDBNull(rs_registro.Fields("CD_SITTRIBUTARIA_PIS_COFINS_SAIDA").Value) Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@CSTSAIDA", rs_registro.Fields("CD_SITTRIBUTARIA_PIS_COFINS_SAIDA").Value, dtProdutos)
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@CSTCOFINSSAIDA", rs_registro.Fields("CD_SITTRIBUTARIA_PIS_COFINS_SAIDA").Value, dtProdutos)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@CSTSAIDA", 1, dtProdutos)
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@CSTCOFINSSAIDA", 1, dtProdutos)

                            End If

                            If Not IsDBNull(rs_registro.Fields("AL_PIS_DACON").Value) Then
                                ' The rate is bound as text with four decimals and a dot separator
                                ' whatever the regional settings. For example, 1.65 formats as
                                ' "1,6500" under a comma locale and becomes "1.6500". The other
                                ' three rates below use the same conversion.
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@DACONALIQPISSAI", Replace(Format(CDbl(rs_registro.Fields("AL_PIS_DACON").Value), "0.0000"), ",", "."), dtProdutos)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@DACONALIQPISSAI", DBNull.Value, dtProdutos)
                            End If
                            If Not IsDBNull(rs_registro.Fields("AL_COFINS_DACON").Value) Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@DACONALIQCOFINSSAI", Replace(Format(CDbl(rs_registro.Fields("AL_COFINS_DACON").Value), "0.0000"), ",", "."), dtProdutos)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@DACONALIQCOFINSSAI", DBNull.Value, dtProdutos)
                            End If

                            ' Unlike the CST fields, a missing rate has no default and is written
                            ' as NULL. The same holds for the revenue type, specific code and
                            ' account below.
                            If Not IsDBNull(rs_registro.Fields("AL_COFINS_DACON_ENTRADA").Value) Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@DACONALIQCOFINSENT", Replace(Format(CDbl(rs_registro.Fields("AL_COFINS_DACON_ENTRADA").Value), "0.0000"), ",", "."), dtProdutos)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@DACONALIQCOFINSENT", DBNull.Value, dtProdutos)
                            End If

                            If Not IsDBNull(rs_registro.Fields("AL_PIS_DACON_ENTRADA").Value) Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@DACONALIQPISENT", Replace(Format(CDbl(rs_registro.Fields("AL_PIS_DACON_ENTRADA").Value), "0.0000"), ",", "."), dtProdutos)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@DACONALIQPISENT", DBNull.Value, dtProdutos)
                            End If

                            If Not IsDBNull(rs_registro.Fields("CD_TIPO_APURACAO_DACON").Value) Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@DACONTIPORECEITA", rs_registro.Fields("CD_TIPO_APURACAO_DACON").Value, dtProdutos)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@DACONTIPORECEITA", DBNull.Value, dtProdutos)
                            End If

                            If Not IsDBNull(rs_registro.Fields("CD_MATERIAL_DACON").Value) Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@DACONCODIGOESPEC", rs_registro.Fields("CD_MATERIAL_DACON").Value, dtProdutos)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@DACONCODIGOESPEC", DBNull.Value, dtProdutos)
                            End If

                            If Not IsDBNull(rs_registro.Fields("CD_CONTA_CONTABIL_SPED").Value) Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@CONTACTB", rs_registro.Fields("CD_CONTA_CONTABIL_SPED").Value, dtProdutos)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(cmdMovimento_Itens, "@CONTACTB", System.DBNull.Value, dtProdutos)
                            End If

                            ' The command runs once per source row. Nothing groups the rows, so
                            ' rows already written stay written if a later one fails.
                            ConexaoBancoDadosFireBird.ExecutarComando(cmdMovimento_Itens)

                            ' The write-back runs only after a successful insert in reference
                            ' mode. Existing products and code mode leave TBL_MATERIAIS unchanged.
                            If parametrosBlocoKConsumo.SaidaProdutoReferencia = True Then
                                If ld_registros <= 0 Then
                                    ' This runs on CnBanco, not on the Firebird connection, so the
                                    ' product insert and this update are separate operations.
                                    CnBanco.Execute("UPDATE TBL_MATERIAIS SET CD_REFERENCIA = '" & Replace(Ds_Referencia_Produto_Saida, "'", "''") & "' WHERE CD_MATERIAL = " & rs_registro.Fields("CD_MATERIAL").Value)
                                End If
                            End If

                        End If

                    End If

                    ' MoveNext sits outside every condition, so each row advances the loop whether
                    ' it was written, skipped or belongs to web-service mode.
                    rs_registro.MoveNext()
                Loop
            End If


            rs_registro.Close()
            ' Clearing the reference here makes the Finally block skip the close on the normal
            ' path.
            rs_registro = Nothing

        Catch ex As Exception
            ' The error message and the method name are passed to Trata_Erros with the form name.
            ' The exception ends here, so the caller cannot tell that some rows were not written.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "frm_Integracao_Mivorio_Tributario")

        Finally
            ' This close only takes effect when an exception was raised while the recordset was
            ' still open.
            If rs_registro IsNot Nothing AndAlso rs_registro.State = ObjectStateEnum.adStateOpen Then
                rs_registro.Close()
            End If

        End Try

    End Sub

End Class

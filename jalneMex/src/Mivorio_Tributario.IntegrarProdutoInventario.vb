' Writes one product into the PRODUTO table through ConexaoBancoDadosFireBird for the company in
' Codigo_Empresa_Mivorio_Tributario, inserting it when no matching row exists and otherwise
' updating it when atualizaProdutoSaida allows. The existing row is looked up either by product
' code (CodigoMaterial) or, when integraProdutoReferencia is set, by reference code, and that same
' choice decides which key the UPDATE matches on and which code a new row receives. The SQL text
' and its parameter list are built in step, so optional EFD account columns appear in the
' statement only when the matching parameters are also added. Empty tax fields fall back to fixed
' defaults, and several Natureza values overwrite fields on the passed object before they are
' written.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.compilerservices
Imports System.Data.SqlClient
Imports System.text
Imports ADODB
Imports System.Data.Common

Partial Public Class Mivorio_Tributario

    ''' <summary>
    ''' Returns String.Empty when the product was written or deliberately left alone, and the
    ''' exception message followed by a blank line when any step throws, so callers treat a
    ''' non-empty result as failure. produto is dereferenced throughout and must not be Nothing.
    ''' </summary>
    Public Function IntegrarProdutoInventario(ByVal produto As Mivorio.Empresarial.Dominio.ObjetosDeValor.IntegracaoTributarioProdutoInventario,
                                              ByVal integraProdutoReferencia As Boolean,
                                              ByVal atualizaProdutoSaida As Boolean) As String

        ' DoEvents lets the form repaint the status label before the blocking database calls that
        ' follow.
        Variaveis.st_Status.Text = "Aguarde... Gerando Cadastro de Produtos - Itens."
        Application.DoEvents()

        Dim sql As String = ""

        Dim Comando As DbCommand

        Dim sErros As New StringBuilder

        Try

            ' In code mode CodigoMaterial is concatenated without quotes, so it must be numeric
            ' text for the query to parse. In reference mode the reference is quoted with embedded
            ' single quotes doubled, so O'X becomes 'O''X'.
            If (Not integraProdutoReferencia) Then
                sql = "SELECT * FROM PRODUTO WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND CODIGOPRODUTO = " & produto.CodigoMaterial
            Else
                If (Not String.IsNullOrEmpty(produto.CodigoReferencia)) Then
                    sql = "SELECT * FROM PRODUTO WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND REFERENPRODUTO = '" & Replace(produto.CodigoReferencia, "'", "''") & "'"
                Else
                    ' With no reference, the lookup searches for the literal reference '-1', and
                    ' whatever it returns still decides between insert and update below.
                    sql = "SELECT * FROM PRODUTO WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND REFERENPRODUTO = '-1'"
                End If
            End If

            Dim da As DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(sql)

            Dim ds As New DataSet()

            ' FillSchema runs before Fill so the PRODUTO table carries the source column
            ' definitions even when no row matches; that table is then passed to every
            ' AdicionarParametro call.
            da.FillSchema(ds, SchemaType.Source, "PRODUTO")

            da.Fill(ds, "PRODUTO")

            Dim Rows As DataTable = ds.Tables("PRODUTO"),
                RowCount As Long = Rows.Rows.Count()

            ' No matching row means an INSERT; one or more rows means an UPDATE.
            If RowCount <= 0 Then

                sql = String.Format("INSERT INTO PRODUTO ( CODIGOPRODUTO,  CODIGOEMPRESA,  DESCRPRODUTO,  REFERENPRODUTO,  CODIGOGRUPOPRODUTO,  CODIGONCM,  UNIDADEMEDIDA,  INDICADORTIPO,  DACON,  DNF,  DATAATUALIZACAO,  TIPOCREDITO,  TIPODEBITO,  CSTENTRADA,  CSTSAIDA,  DACONALIQPISENT,  DACONALIQCOFINSENT,  DACONALIQPISSAI,  DACONALIQCOFINSSAI,  DACONTIPORECEITA,  DACONCODIGOESPEC,  CODBARRA, CSTCOFINSENTRADA, CSTCOFINSSAIDA, TIPODEBITOCOFINS, TIPOCREDITOCOFINS,  CONTACTB {0} {1} )" & vbCrLf & _
                                    "                        VALUES              (@CODIGOPRODUTO, @CODIGOEMPRESA, @DESCRPRODUTO, @REFERENPRODUTO, @CODIGOGRUPOPRODUTO, @CODIGONCM, @UNIDADEMEDIDA, @INDICADORTIPO, @DACON, @DNF, @DATAATUALIZACAO, @TIPOCREDITO, @TIPODEBITO, @CSTENTRADA, @CSTSAIDA, @DACONALIQPISENT, @DACONALIQCOFINSENT, @DACONALIQPISSAI, @DACONALIQCOFINSSAI, @DACONTIPORECEITA, @DACONCODIGOESPEC, @CODBARRA, @CSTCOFINSENTRADA, @CSTCOFINSSAIDA, @TIPODEBITOCOFINS, @TIPOCREDITOCOFINS, @CONTACTB {2}{3})", _
                                    If(produto.CodigoDespesaEFD.HasValue, ",CONTACTBEFDDES", ""), _
                                    If(produto.CodigoReceitaEFD.HasValue, ",CONTACTBEFDREC", ""), _
                                    If(produto.CodigoDespesaEFD.HasValue, ",@CONTACTBEFDDES", ""), _
                                    If(produto.CodigoReceitaEFD.HasValue, ",@CONTACTBEFDREC", ""))

            Else
                ' @CODIGOEMPRESA is used both in SET and in WHERE, so one parameter serves both.
                ' The optional EFD assignments go after the last SET item and before WHERE.
                sql = String.Format("UPDATE PRODUTO SET CODIGOEMPRESA = @CODIGOEMPRESA, DESCRPRODUTO = @DESCRPRODUTO, REFERENPRODUTO = @REFERENPRODUTO, CODIGOGRUPOPRODUTO = @CODIGOGRUPOPRODUTO, CODIGONCM = @CODIGONCM, UNIDADEMEDIDA = @UNIDADEMEDIDA, INDICADORTIPO = @INDICADORTIPO, CODBARRA = @CODBARRA, DNF = @DNF, DATAATUALIZACAO = @DATAATUALIZACAO, " & vbCrLf & _
                                    "                                            DACON = @DACON, TIPOCREDITO = @TIPOCREDITO, TIPODEBITO = @TIPODEBITO, CSTENTRADA = @CSTENTRADA, CSTSAIDA = @CSTSAIDA, DACONALIQCOFINSENT = @DACONALIQCOFINSENT, DACONALIQPISENT = @DACONALIQPISENT, DACONALIQPISSAI = @DACONALIQPISSAI, DACONALIQCOFINSSAI = @DACONALIQCOFINSSAI, DACONTIPORECEITA = @DACONTIPORECEITA, DACONCODIGOESPEC = @DACONCODIGOESPEC, CONTACTB = @CONTACTB, CSTCOFINSSAIDA = @CSTCOFINSSAIDA, CSTCOFINSENTRADA = @CSTCOFINSENTRADA, TIPOCREDITOCOFINS = @TIPOCREDITOCOFINS, TIPODEBITOCOFINS = @TIPODEBITOCOFINS  {0} {1}" & vbCrLf & _
                                    "                                        WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CODIGOPRODUTO = @CODIGOPRODUTO ", _
                                    If(produto.CodigoDespesaEFD.HasValue, ",CONTACTBEFDDES = @CONTACTBEFDDES", ""), _
                                    If(produto.CodigoReceitaEFD.HasValue, ",CONTACTBEFDREC = @CONTACTBEFDREC", ""))

            End If

            ' In reference mode an existing row is matched by reference instead of code. The WHERE
            ' clause becomes REFERENPRODUTO = @REFERENPRODUTO, and the only CODIGOPRODUTO text in
            ' the UPDATE is that clause, so no @CODIGOPRODUTO parameter is needed on this path.
            If integraProdutoReferencia And RowCount > 0 Then
                sql = sql.Replace("CODIGOPRODUTO", "REFERENPRODUTO")
            End If

            Dim proximoCodigoProduto As String = "0"

            ' The command runs for every insert, but an existing row is updated only when
            ' atualizaProdutoSaida is True; otherwise nothing is written and the method still
            ' returns String.Empty.
            If atualizaProdutoSaida Or RowCount = 0 Then

                Comando = ConexaoBancoDadosFireBird.CriarComando(sql)

                ' Code mode keys the row by CodigoMaterial and stores the same code, cut to at
                ' most 60 characters, as its reference.
                If (Not integraProdutoReferencia) Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@CODIGOPRODUTO", produto.CodigoMaterial, Rows)
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@REFERENPRODUTO", Left(produto.CodigoMaterial, 60), Rows)
                Else
                    If RowCount <= 0 Then
                        ' A new row in reference mode takes the code returned by
                        ' Get_Max_Produto_Firebird as CODIGOPRODUTO. Its reference is
                        ' CodigoReferencia when given; otherwise it is that same new code.
                        ' proximoCodigoProduto ends up holding whichever reference was stored.
                        proximoCodigoProduto = Funcoes_Firebird.Get_Max_Produto_Firebird(Codigo_Empresa_Mivorio_Tributario)
                        ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@CODIGOPRODUTO", proximoCodigoProduto, Rows)
                        Dim proximoCodigoProdutoReferencia As String = proximoCodigoProduto
                        If Not String.IsNullOrEmpty(produto.CodigoReferencia) Then
                            ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@REFERENPRODUTO", produto.CodigoReferencia, Rows)
                            proximoCodigoProduto = produto.CodigoReferencia
                        Else
                            ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@REFERENPRODUTO", proximoCodigoProdutoReferencia, Rows)
                            proximoCodigoProduto = proximoCodigoProdutoReferencia
                        End If
                    Else
                        ' An update in reference mode only needs the reference, because the
                        ' rewritten WHERE clause matches on it.
                        ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@REFERENPRODUTO", produto.CodigoReferencia, Rows)
                    End If
                End If

                ' An empty or missing bar code is stored as NULL rather than an empty string.
                If (Not String.IsNullOrEmpty(produto.CodigoBarras)) Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@CODBARRA", produto.CodigoBarras, Rows)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@CODBARRA", DBNull.Value, Rows)
                End If

                ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, Rows)
                ' Description and unit are cut to at most 120 and 10 characters; Left returns
                ' shorter strings whole.
                ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@DESCRPRODUTO", Left(produto.DescricaoMaterial, 120), Rows)

                If produto.CodigoGrupoMivorio.HasValue Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@CODIGOGRUPOPRODUTO", produto.CodigoGrupoMivorio, Rows)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@CODIGOGRUPOPRODUTO", "99", Rows)
                End If

                If Not produto.CodigoNCM Is Nothing Then
                    ' Eight-digit NCM text gains dots after the fourth and sixth characters:
                    ' "12345678" becomes "1234.56.78". Shorter text still gets both dots, because
                    ' Mid past the end returns "", so "1234" becomes "1234..".
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@CODIGONCM", Mid(produto.CodigoNCM, 1, 4) & "." & Mid(produto.CodigoNCM, 5, 2) & "." & Mid(produto.CodigoNCM, 7, 2), Rows)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@CODIGONCM", DBNull.Value, Rows)
                End If

                ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@UNIDADEMEDIDA", Left(produto.DescricaoAbreviaturaUnidade, 10), Rows)

                ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@INDICADORTIPO", produto.TipoItem, Rows)

                ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@DNF", 0, Rows)
                ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@DATAATUALIZACAO", Dt_Servidor, Rows)
                If Not produto.GeraDacon Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@DACON", 0, Rows)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@DACON", 1, Rows)
                End If
                ' TIPOCREDITO and TIPODEBITO are added here, before the Natureza overrides below.
                ' They therefore carry the Sped values as passed in, while the COFINS columns can
                ' carry the Natureza values.
                If (Not String.IsNullOrEmpty(produto.CodigoTabelaSpedCreditoPisCofins)) Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@TIPOCREDITO", produto.CodigoTabelaSpedCreditoPisCofins, Rows)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@TIPOCREDITO", "4.3.07.00", Rows)
                End If
                If (Not String.IsNullOrEmpty(produto.CodigoTabelaSpedDebitoPisCofins)) Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@TIPODEBITO", produto.CodigoTabelaSpedDebitoPisCofins, Rows)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@TIPODEBITO", "4.3.05.00", Rows)
                End If

                ' A non-empty Natureza code overwrites the Sped field on the caller's object
                ' before the COFINS parameter is read, so the change stays visible to the caller
                ' after the method returns.
                If (Not String.IsNullOrEmpty(produto.CodigoTabelaCreditoPisCofinsNatureza)) Then
                    produto.CodigoTabelaSpedCreditoPisCofins = produto.CodigoTabelaCreditoPisCofinsNatureza
                End If

                If (Not String.IsNullOrEmpty(produto.CodigoTabelaSpedCreditoPisCofins)) Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@TIPOCREDITOCOFINS", produto.CodigoTabelaSpedCreditoPisCofins, Rows)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@TIPOCREDITOCOFINS", "4.3.07.00", Rows)
                End If

                If (Not String.IsNullOrEmpty(produto.CodigoTabelaDebitoPisCofinsNatureza)) Then
                    produto.CodigoTabelaSpedDebitoPisCofins = produto.CodigoTabelaDebitoPisCofinsNatureza
                End If

                If (Not String.IsNullOrEmpty(produto.CodigoTabelaSpedDebitoPisCofins)) Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@TIPODEBITOCOFINS", produto.CodigoTabelaSpedDebitoPisCofins, Rows)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@TIPODEBITOCOFINS", "4.3.05.00", Rows)
                End If

                ' Each CST pair follows the same order: the Natureza value, when present, replaces
                ' the regular field on produto, and then the regular field is written. When both
                ' are empty, fixed defaults are used (50 for entry and 1 for exit).
                If produto.CodigoCstPisEntradaNatureza.HasValue Then
                    produto.CodigoSituacaoTributariaPisCofinsEntrada = produto.CodigoCstPisEntradaNatureza
                End If

                If produto.CodigoSituacaoTributariaPisCofinsEntrada.HasValue Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@CSTENTRADA", produto.CodigoSituacaoTributariaPisCofinsEntrada, Rows)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@CSTENTRADA", 50, Rows)
                End If

                If produto.CodigoCstPisSaidaNatureza.HasValue Then
                    produto.CodigoSituacaoTributariaPisCofinsSaida = produto.CodigoCstPisSaidaNatureza
                End If

                If produto.CodigoSituacaoTributariaPisCofinsSaida.HasValue Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@CSTSAIDA", produto.CodigoSituacaoTributariaPisCofinsSaida, Rows)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@CSTSAIDA", 1, Rows)
                End If

                If produto.CodigoCstCofinsEntradaNatureza.HasValue Then
                    produto.CodigoCstCofinsEntrada = produto.CodigoCstCofinsEntradaNatureza
                End If

                If produto.CodigoCstCofinsEntrada.HasValue Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@CSTCOFINSENTRADA", produto.CodigoCstCofinsEntrada, Rows)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@CSTCOFINSENTRADA", 50, Rows)
                End If

                If produto.CodigoCstCofinsSaidaNatureza.HasValue Then
                    produto.CodigoCstCofinsSaida = produto.CodigoCstCofinsSaidaNatureza
                End If

                If produto.CodigoCstCofinsSaida.HasValue Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@CSTCOFINSSAIDA", produto.CodigoCstCofinsSaida, Rows)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@CSTCOFINSSAIDA", 1, Rows)
                End If

                If produto.AliquotaPisDacon.HasValue Then
                    ' Rates are formatted to four decimals and any comma is turned into a dot, so
                    ' 1.65 becomes "1,6500" under a comma-decimal culture and is sent as "1.6500".
                    ' Missing rates are sent as NULL.
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@DACONALIQPISSAI", Replace(Format(produto.AliquotaPisDacon, "0.0000"), ",", "."), Rows)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@DACONALIQPISSAI", DBNull.Value, Rows)
                End If

                If produto.AliquotaCofinsDacon.HasValue Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@DACONALIQCOFINSSAI", Replace(Format(produto.AliquotaCofinsDacon, "0.0000"), ",", "."), Rows)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@DACONALIQCOFINSSAI", DBNull.Value, Rows)
                End If

                If produto.AliquotaCofinsDaconEntrada.HasValue Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@DACONALIQCOFINSENT", Replace(Format(produto.AliquotaCofinsDaconEntrada, "0.0000"), ",", "."), Rows)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@DACONALIQCOFINSENT", DBNull.Value, Rows)
                End If

                If produto.AliquotaPisDaconEntrada.HasValue Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@DACONALIQPISENT", Replace(Format(produto.AliquotaPisDaconEntrada, "0.0000"), ",", "."), Rows)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@DACONALIQPISENT", DBNull.Value, Rows)
                End If

                If produto.TipoApuracaoDacon.HasValue Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@DACONTIPORECEITA", produto.TipoApuracaoDacon, Rows)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@DACONTIPORECEITA", DBNull.Value, Rows)
                End If

                ' Convert.ToInt32 throws on non-numeric text. That exception lands in the Catch,
                ' and its message is returned instead of writing the row.
                If produto.CodigomaterialDacon IsNot Nothing AndAlso produto.CodigomaterialDacon <> String.Empty Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@DACONCODIGOESPEC", Convert.ToInt32(produto.CodigomaterialDacon), Rows)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@DACONCODIGOESPEC", DBNull.Value, Rows)
                End If

                If produto.CodigoContaContabilSped.HasValue Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@CONTACTB", produto.CodigoContaContabilSped, Rows)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@CONTACTB", DBNull.Value, Rows)
                End If

                ' These two parameters are added under exactly the same HasValue tests that put
                ' their names into the SQL text, so the statement and its parameters stay matched.
                If produto.CodigoDespesaEFD.HasValue Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@CONTACTBEFDDES", produto.CodigoDespesaEFD, Rows)
                End If

                If produto.CodigoReceitaEFD.HasValue Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comando, "@CONTACTBEFDREC", produto.CodigoReceitaEFD, Rows)
                End If

                ' This single execution performs either the INSERT or the UPDATE built above.
                ConexaoBancoDadosFireBird.ExecutarComando(Comando)

                If integraProdutoReferencia AndAlso RowCount <= 0 Then
                    ' Only a newly inserted product in reference mode writes its stored reference
                    ' back to TBL_MATERIAIS for CodigoMaterial. This goes through CnBanco, a
                    ' different object from the ConexaoBancoDadosFireBird used above, so a failure
                    ' here happens after PRODUTO has already been written.
                    CnBanco.Execute("UPDATE TBL_MATERIAIS SET CD_REFERENCIA = '" & Replace(proximoCodigoProduto, "'", "''") & "' WHERE CD_MATERIAL = " & produto.CodigoMaterial)
                End If

            End If

            Return String.Empty

        Catch ex As Exception
            ' Any exception from the lookup, the parameter building or either write is turned into
            ' returned text instead of propagating to the caller.
            sErros.AppendLine(ex.Message)
            sErros.AppendLine()

            GoTo exit_integracao_produto

        End Try

exit_integracao_produto:

        Return sErros.ToString()

    End Function

End Class

' Builds the Firebird SQL that writes one product into PRODUTO, and the query that splits an
' invoice's cost by cost center. GravarProdutoBancoTributario picks an INSERT or UPDATE template.
' It then fills each @ placeholder by text replacement with literal values, quoting strings
' through LiteralTextoSql, and returns the finished statement for the caller to run. The one write
' made here happens for a new product keyed by reference: TBL_MATERIAIS on the company connection
' gets its CD_REFERENCIA set at once. RetornarSqlDesdobramentoCustoNotaFiscal only returns query
' text and touches no database.
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.Linq
Imports Mivorio.Empresarial.Servico.ServiceDBO.ObterContaCorrenteEstoque
Imports Mivorio.Empresarial.Servico.ServiceDBO.AtualizarRateioPateoNotaExterna
Imports Mivorio.Empresarial.Servico.ServiceDBO.Filiais
Imports Mivorio.Empresarial.Servico.ServiceDBO.InserirPedidoProduto
Imports Mivorio.Empresarial.Interfaces.Servicos.DBO.Filiais
Imports Mivorio.Empresarial.Servico.ServiceDBO.Empresas
Imports Mivorio.Empresarial.Servico.ServiceDBO.Produtos
Imports Mivorio.Empresarial.Servico.ServiceDBO.EstoqueRateio

Partial Public Class Mivorio_Tributario

    ''' <summary>
    ''' There are three outcomes: the statement text, String.Empty when neither produtoNovo nor
    ''' atualizarProduto is set, and Nothing when an exception is logged in the Catch.
    ''' </summary>
    Private Function GravarProdutoBancoTributario(
        ByVal produtoNovo As Boolean,
        ByVal atualizarProduto As Boolean,
        ByVal usarReferencia As Boolean,
        ByVal produto As Produto) As String
        Try
            Dim s_Sql As String

            Dim codigoProduto As String = "0"
            Dim descricaoProduto As String = String.Empty
            ' A missing or zero account code leaves CONTACTBEFDDES and CONTACTBEFDREC out of both
            ' templates. The same > 0 tests decide further down whether their placeholders are
            ' filled, so the two checks must stay alike.
            Dim codigoPlanoContaDespesa As Integer = If(produto.CD_PLANO_CONTA_DESPESA_EFD.HasValue, produto.CD_PLANO_CONTA_DESPESA_EFD.Value, 0)
            Dim codigoPlanoContaReceita As Integer = If(produto.CD_PLANO_CONTA_RECEITA_EFD.HasValue, produto.CD_PLANO_CONTA_RECEITA_EFD.Value, 0)

            If produtoNovo Then
                ' The optional columns are spliced in through {0} and {1} in both the column list
                ' and VALUES, which keeps the two lists the same length.
                s_Sql = String.Format("INSERT INTO PRODUTO ( CODIGOPRODUTO ,  CODIGOEMPRESA ,  DESCRPRODUTO ,  REFERENPRODUTO ,  CODIGOGRUPOPRODUTO ,  CODIGONCM ,  UNIDADEMEDIDA ,  INDICADORTIPO ,  DACON ,  DNF ,  DATAATUALIZACAO ,  TIPOCREDITO ,  TIPODEBITO ,  CSTENTRADA ,  CSTSAIDA ,  DACONALIQPISENT ,  DACONALIQCOFINSENT ,  DACONALIQPISSAI ,  DACONALIQCOFINSSAI ,  DACONTIPORECEITA ,  DACONCODIGOESPEC ,  CODBARRA ,  CONTACTB {0} {1} , CSTCOFINSENTRADA , CSTCOFINSSAIDA , TIPOCREDITOCOFINS , TIPODEBITOCOFINS )", If(codigoPlanoContaDespesa > 0, ",CONTACTBEFDDES ", ""), If(codigoPlanoContaReceita > 0, ",CONTACTBEFDREC ", ""))
                s_Sql += String.Format(" VALUES              (@CODIGOPRODUTO , @CODIGOEMPRESA , @DESCRPRODUTO , @REFERENPRODUTO , @CODIGOGRUPOPRODUTO , @CODIGONCM , @UNIDADEMEDIDA , @INDICADORTIPO , @DACON , @DNF , @DATAATUALIZACAO , @TIPOCREDITO , @TIPODEBITO , @CSTENTRADA , @CSTSAIDA , @DACONALIQPISENT , @DACONALIQCOFINSENT , @DACONALIQPISSAI , @DACONALIQCOFINSSAI , @DACONTIPORECEITA , @DACONCODIGOESPEC , @CODBARRA , @CONTACTB {0}{1},@CSTCOFINSENTRADA ,@CSTCOFINSSAIDA ,@TIPOCREDITOCOFINS ,@TIPODEBITOCOFINS )", If(codigoPlanoContaDespesa > 0, ",@CONTACTBEFDDES ", ""), If(codigoPlanoContaReceita > 0, ",@CONTACTBEFDREC ", ""))
            Else
                s_Sql = "UPDATE PRODUTO SET CODIGOEMPRESA = @CODIGOEMPRESA , DESCRPRODUTO = @DESCRPRODUTO , CODIGOGRUPOPRODUTO = @CODIGOGRUPOPRODUTO , CODIGONCM = @CODIGONCM , UNIDADEMEDIDA = @UNIDADEMEDIDA , INDICADORTIPO = @INDICADORTIPO , CODBARRA = @CODBARRA , DNF = @DNF , DATAATUALIZACAO = @DATAATUALIZACAO , "
                s_Sql += String.Format("                                  DACON = @DACON , TIPOCREDITO = @TIPOCREDITO , TIPODEBITO = @TIPODEBITO , CSTENTRADA = @CSTENTRADA , CSTSAIDA = @CSTSAIDA , DACONALIQCOFINSENT = @DACONALIQCOFINSENT , DACONALIQPISENT = @DACONALIQPISENT , DACONALIQPISSAI = @DACONALIQPISSAI , DACONALIQCOFINSSAI = @DACONALIQCOFINSSAI , DACONTIPORECEITA = @DACONTIPORECEITA , DACONCODIGOESPEC = @DACONCODIGOESPEC ,CSTCOFINSENTRADA = @CSTCOFINSENTRADA ,CSTCOFINSSAIDA = @CSTCOFINSSAIDA ,TIPOCREDITOCOFINS = @TIPOCREDITOCOFINS ,TIPODEBITOCOFINS = @TIPODEBITOCOFINS ,CONTACTB = @CONTACTB {0} {1}", If(codigoPlanoContaDespesa > 0, " ,CONTACTBEFDDES = @CONTACTBEFDDES ", ""), If(codigoPlanoContaReceita > 0, ",CONTACTBEFDREC = @CONTACTBEFDREC ", ""))
                ' The UPDATE never sets CODIGOPRODUTO or REFERENPRODUTO. They are used only to
                ' find the row.
                s_Sql += "                WHERE CODIGOEMPRESA = @CODIGOEMPRESA  AND CODIGOPRODUTO = @CODIGOPRODUTO "
            End If

            ' Every occurrence of CODIGOPRODUTO becomes REFERENPRODUTO, including the placeholder,
            ' so the WHERE turns into REFERENPRODUTO = @REFERENPRODUTO and the row is matched by
            ' reference. This must run before any placeholder is filled.
            If usarReferencia And Not produtoNovo Then
                s_Sql = s_Sql.Replace("CODIGOPRODUTO", "REFERENPRODUTO")
            End If
            If atualizarProduto Or produtoNovo Then

                If Not usarReferencia Then

                    ' Placeholders are matched with their trailing space because several are
                    ' prefixes of others. Without it, replacing @DACON would also rewrite
                    ' @DACONALIQPISENT, and @CONTACTB would hit @CONTACTBEFDDES. CD_MATERIAL goes
                    ' in unquoted, and the reference gets its first 60 characters, quoted.
                    s_Sql = s_Sql.Replace("@CODIGOPRODUTO ", produto.CD_MATERIAL)
                    s_Sql = s_Sql.Replace("@REFERENPRODUTO ", LiteralTextoSql(Strings.Left(produto.CD_MATERIAL, 60)))

                ElseIf produtoNovo Then

                    ' The new code is one past Get_Max_Produto_Firebird for the configured
                    ' company. A filled CD_REFERENCIA becomes REFERENPRODUTO; otherwise the new
                    ' code doubles as the reference. codigoProduto ends up holding whichever
                    ' reference was stored, for the write-back at the end.
                    codigoProduto = Funcoes_Firebird.Get_Max_Produto_Firebird(Variaveis.Codigo_Empresa_Mivorio_Tributario) + 1
                    s_Sql = s_Sql.Replace("@CODIGOPRODUTO ", codigoProduto)
                    Dim codigoProdutoAntesJogarAReferencia As String = codigoProduto

                    If Not String.IsNullOrEmpty(produto.CD_REFERENCIA) Then
                        s_Sql = s_Sql.Replace("@REFERENPRODUTO ", LiteralTextoSql(produto.CD_REFERENCIA))
                        codigoProduto = produto.CD_REFERENCIA
                    Else
                        s_Sql = s_Sql.Replace("@REFERENPRODUTO ", LiteralTextoSql(codigoProdutoAntesJogarAReferencia))
                        codigoProduto = codigoProdutoAntesJogarAReferencia
                    End If

                Else
                    ' This branch is reached for an update by reference. A blank or missing
                    ' CD_REFERENCIA yields '', so the WHERE then matches rows whose reference is
                    ' empty. The @CODIGOPRODUTO replace finds nothing, since that placeholder was
                    ' renamed above.
                    s_Sql = s_Sql.Replace("@REFERENPRODUTO ", LiteralTextoSql(If(produto.CD_REFERENCIA?.Trim <> "", produto.CD_REFERENCIA, "")))
                    s_Sql = s_Sql.Replace("@CODIGOPRODUTO ", produto.CD_MATERIAL)
                End If
                ' ?.Trim gives Nothing for a null value, and VB string comparison treats Nothing
                ' as empty, so blank and missing values both fail the <> "" test and the column
                ' gets SQL null.
                s_Sql = s_Sql.Replace("@CODBARRA", If(produto.CD_CODBARRA?.Trim <> "", LiteralTextoSql(produto.CD_CODBARRA), "null"))
                s_Sql = s_Sql.Replace("@CODIGOEMPRESA ", Variaveis.Codigo_Empresa_Mivorio_Tributario)
                s_Sql = s_Sql.Replace("@DESCRPRODUTO ", LiteralTextoSql(Strings.Left(Mivorio.Empresarial.Servico.Helpers.removeCaracteresEspeciais(produto.DS_MATERIAL), 120)))
                s_Sql = s_Sql.Replace("@CODIGOGRUPOPRODUTO ", If(produto.CD_GRUPO_MIVORIO_TRIBUTARIO.HasValue, produto.CD_GRUPO_MIVORIO_TRIBUTARIO, "99"))
                ' An NCM such as "12345678" is stored as '1234.56.78'. A shorter value yields
                ' shorter pieces, with the dots kept.
                s_Sql = s_Sql.Replace("@CODIGONCM ", If(produto.CD_NCM <> Nothing AndAlso produto.CD_NCM.Trim <> "", LiteralTextoSql(String.Format("{0}.{1}.{2}", Strings.Mid(produto.CD_NCM, 1, 4), Strings.Mid(produto.CD_NCM, 5, 2), Strings.Mid(produto.CD_NCM, 7, 2))), "null"))
                s_Sql = s_Sql.Replace("@UNIDADEMEDIDA ", LiteralTextoSql(Strings.Left(produto.DS_ABREVIATURA, 10)))
                s_Sql = s_Sql.Replace("@INDICADORTIPO ", produto.CD_TIPO_ITEM)
                s_Sql = s_Sql.Replace("@DNF ", 0)
                ' The server date is sent as a quoted yyyy-MM-dd literal, without the time.
                s_Sql = s_Sql.Replace("@DATAATUALIZACAO ", String.Format("'{0}'", CDate(Variaveis.Dt_Servidor).ToString("yyyy-MM-dd")))
                s_Sql = s_Sql.Replace("@DACON ", produto.X_GERA_DACON)
                s_Sql = s_Sql.Replace("@TIPOCREDITO ", LiteralTextoSql(If(produto.CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS?.Trim <> "", produto.CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS, "4.3.07.00")))
                s_Sql = s_Sql.Replace("@TIPODEBITO ", LiteralTextoSql(If(produto.CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS?.Trim <> "", produto.CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS, "4.3.05.00")))
                ' The default CSTs here are 50 for entry and 1 for exit. The COFINS CST columns,
                ' filled from the same fields, default to 0 instead.
                s_Sql = s_Sql.Replace("@CSTENTRADA ", If(produto.CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA.HasValue, produto.CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA.Value, 50))
                s_Sql = s_Sql.Replace("@CSTSAIDA ", If(produto.CD_SITTRIBUTARIA_PIS_COFINS_SAIDA.HasValue, produto.CD_SITTRIBUTARIA_PIS_COFINS_SAIDA.Value, 1))
                s_Sql = s_Sql.Replace("@DACONALIQPISSAI ", If(produto.AL_PIS_DACON.HasValue, FormatarValorNumerico(produto.AL_PIS_DACON.Value), "null"))
                s_Sql = s_Sql.Replace("@DACONALIQCOFINSSAI ", If(produto.AL_COFINS_DACON.HasValue, FormatarValorNumerico(produto.AL_COFINS_DACON.Value), "null"))
                s_Sql = s_Sql.Replace("@DACONALIQCOFINSENT ", If(produto.AL_COFINS_DACON_ENTRADA.HasValue, FormatarValorNumerico(produto.AL_COFINS_DACON_ENTRADA.Value), "null"))
                s_Sql = s_Sql.Replace("@DACONALIQPISENT ", If(produto.AL_PIS_DACON_ENTRADA.HasValue, FormatarValorNumerico(produto.AL_PIS_DACON_ENTRADA.Value), "null"))
                s_Sql = s_Sql.Replace("@DACONTIPORECEITA ", produto.CD_TIPO_APURACAO_DACON)
                s_Sql = s_Sql.Replace("@DACONCODIGOESPEC ", If(produto.CD_MATERIAL_DACON?.Trim <> "", produto.CD_MATERIAL_DACON, "null"))
                s_Sql = s_Sql.Replace("@CONTACTB ", produto.CD_CONTA_CONTABIL_SPED)
                s_Sql = s_Sql.Replace("@CSTCOFINSENTRADA ", If(produto.CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA.HasValue, produto.CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA.Value, 0))
                s_Sql = s_Sql.Replace("@CSTCOFINSSAIDA ", If(produto.CD_SITTRIBUTARIA_PIS_COFINS_SAIDA.HasValue, produto.CD_SITTRIBUTARIA_PIS_COFINS_SAIDA.Value, 0))
                s_Sql = s_Sql.Replace("@TIPOCREDITOCOFINS ", LiteralTextoSql(If(produto.CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS?.Trim <> "", produto.CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS, "4.3.07.00")))
                s_Sql = s_Sql.Replace("@TIPODEBITOCOFINS ", LiteralTextoSql(If(produto.CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS?.Trim <> "", produto.CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS, "4.3.05.00")))
                If codigoPlanoContaDespesa > 0 Then
                    s_Sql = s_Sql.Replace("@CONTACTBEFDDES ", codigoPlanoContaDespesa)
                End If
                If codigoPlanoContaReceita > 0 Then
                    s_Sql = s_Sql.Replace("@CONTACTBEFDREC ", codigoPlanoContaReceita)
                End If
                If usarReferencia And produtoNovo Then
                    ' This write goes to the company database right away, before the returned
                    ' statement runs. TBL_MATERIAIS therefore already holds the reference even if
                    ' the Firebird insert never happens.
                    Variaveis.CnBanco.Execute(String.Format("UPDATE TBL_MATERIAIS Set CD_REFERENCIA = '{0}' WHERE CD_MATERIAL = {1}", codigoProduto.Replace("'", "''"), produto.CD_MATERIAL))
                End If

                Return s_Sql.ToString

            End If

            Return String.Empty

        Catch ex As Exception
            ' The exception is logged with an empty source name and not rethrown. The function
            ' then falls through and returns Nothing.
            Call Procedures.Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' Wraps text in single quotes and doubles any embedded ones, so O'Neil becomes 'O''Neil'.
    ''' Nothing becomes ''.
    ''' </summary>
    Private Shared Function LiteralTextoSql(ByVal valor As String) As String
        Return "'" & If(valor, String.Empty).Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' Returns, without running it, a query that totals VL_CUSTO and NR_PERCENTUAL for one
    ''' lancamento. It gives one row per distinct combination of cost center, branch, current
    ''' account, date, origin, ledger account and service flag.
    ''' </summary>
    Private Function RetornarSqlDesdobramentoCustoNotaFiscal(ByVal codigoLancamento As Integer) As String
        Dim sql As New System.Text.StringBuilder
        sql.AppendLine("SELECT CD_LANCAMENTO,")
        sql.AppendLine("       CD_CENTRO_CUSTO,")
        sql.AppendLine("	   SUM(VL_CUSTO) as VL_CUSTO ,")
        sql.AppendLine("	   CD_FILIAL_MIVORIO,")
        sql.AppendLine("	   SUM(NR_PERCENTUAL) as NR_PERCENTUAL,")
        sql.AppendLine("	   CD_CONTA_CORRENTE,")
        sql.AppendLine("	   DT_LANCAMENTO,")
        sql.AppendLine("	   CD_ORIGEM,")
        sql.AppendLine("	   CD_CONTA_CTB,")
        sql.AppendLine("	   X_SERVICO")
        sql.AppendLine("FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CENTRO_CUSTOS ")
        sql.AppendLine(String.Format("WHERE CD_LANCAMENTO = {0}", codigoLancamento))
        sql.AppendLine("GROUP BY CD_LANCAMENTO,")
        sql.AppendLine("         CD_CENTRO_CUSTO,")
        sql.AppendLine("		 CD_FILIAL_MIVORIO,")
        sql.AppendLine("		 CD_CONTA_CORRENTE,")
        sql.AppendLine("		 DT_LANCAMENTO,")
        sql.AppendLine("		 CD_ORIGEM,")
        sql.AppendLine("		 CD_CONTA_CTB,")
        sql.AppendLine("		 X_SERVICO")
        Return sql.ToString
    End Function

End Class

' Copies the accounting-flagged items of one outgoing-invoice entry from the SQL Server view into
' the Firebird product table LCTOFISSAIPRODUTO, one row per item. The first item triggers a
' one-time delete of earlier rows for the period, and later items are inserted or updated by
' matching their CD_ITEM against the SEQ values already stored. Each row is built as SQL text
' whose @-tokens are swapped for literal values before execution. When an item qualifies, its ST
' amount is also subtracted from the header's VALORCONTABIL. Once at least one item has been
' processed, the reform-tax data for the entry is integrated.
Imports System.Data.SqlClient
Imports System.Math
Imports System.Security.Cryptography
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports FirebirdSql.Data.FirebirdClient
Imports MRG.Controls.UI
Imports nMivorio.IntegracaoContabil.Entidade
Imports nMivorio.IntegradorAccera.Entidades.ArquivoCsv
Imports nMivorio.ServicosBancarios.Fachada.Contrato
Imports nMivorio.ServicosBancarios.Fachada.Implementacao
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Negocios.Arquivos
Imports Mivorio.Empresarial.Repositorio

Partial Public Class Mivorio_Tributario

    ''' <summary>
    ''' Integrates the items of entry codigoLancamento under the Firebird key
    ''' codigoLancamentoTributario. usarReferencia chooses how the product code is resolved,
    ''' temCupomReferenciado zeroes every tax block, and the two dates bound the clean-up delete.
    ''' chaveOrigemLancamento is only passed on to the reform-tax step at the end.
    ''' </summary>
    Private Sub IntegrarProdutosSaida(codigoLancamento As Integer,
                                      codigoLancamentoTributario As Integer,
                                      usarReferencia As Boolean,
                                      temCupomReferenciado As Boolean,
                                      dataInicialIntegracao As Date,
                                      dataFinalIntegracao As Date,
                                      chaveOrigemLancamento As String)


        ' Becomes True as soon as one item row is read, and only then is the reform-tax
        ' integration run after the loop.
        Dim controleExiste As Boolean = False
        ' Makes the clean-up delete run once, while the first item is processed, and never again
        ' within this call.
        Dim LimpaProduto As Boolean = False

        ' These hold numbers in String variables and depend on VB implicit conversion; each is
        ' reset to 0 at the start of every item.
        Dim Aliquota_Mivorio As String = 0
        Dim BaseICMS As String = 0
        Dim Outras As String = 0
        Dim Isentas As String = 0
        Dim Comando As String = Nothing
        Dim CodigoCFOP As String

        Dim contadorItens As Integer = 0

        ' Only rows with X_CONTABILIDADE = 1 for this entry are read, sorted by CD_MATERIAL. With
        ' no rows the loop is skipped, nothing is deleted and the reform step is not called.
        Dim itensCoFinsIcmsLst As List(Of ItemSaida) = RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of ItemSaida)(String.Format("SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ITENS WHERE X_CONTABILIDADE = 1 AND CD_LANCAMENTO = {0} ORDER BY CD_MATERIAL", codigoLancamento))

        Variaveis.st_Status.Text = "Aguarde... Gerando Detalhamento Itens."

        For Each itensCoFinsIcms In itensCoFinsIcmsLst

            ' The per-item amounts are reset here so that a value left by the previous item cannot
            ' carry over into this row.
            controleExiste = True
            Aliquota_Mivorio = 0
            BaseICMS = 0
            Outras = 0
            Isentas = 0

            contadorItens += 1
            ' The untaxed ICMS share is set only when the base differs from the total. For
            ' example, a total of 100 with a base of 80 gives 20, while a base of 120 gives 0
            ' because the base exceeds the total.
            If itensCoFinsIcms.VL_BASE_ICMS <> itensCoFinsIcms.VL_TOTAL Then

                ' Company types other than 10, and any item whose CD_INTF_BASE_ICMS is 1, use
                ' total minus ICMS base.
                If itensCoFinsIcms.CD_INTF_BASE_ICMS = 1 Or Nr_Tipo_Empresa <> 10 Then

                    BaseICMS = If(itensCoFinsIcms.VL_BASE_ICMS <= itensCoFinsIcms.VL_TOTAL, itensCoFinsIcms.VL_TOTAL - itensCoFinsIcms.VL_BASE_ICMS, 0)

                Else

                    ' For type-10 companies without that flag, the ST ICMS value is subtracted
                    ' instead of the base. The result is still 0 when the base exceeds the total;
                    ' for example, total 100 with ST 15 gives 85.
                    BaseICMS = If(itensCoFinsIcms.VL_BASE_ICMS <= itensCoFinsIcms.VL_TOTAL, itensCoFinsIcms.VL_TOTAL - itensCoFinsIcms.VL_ICMS_SUBST, 0)

                End If

            End If

            ' IPI amounts are split only when there is no IPI base. Codes 50, 51, 53, 54, 55 and
            ' 99 put the whole total into Outras. Code 52 puts the total plus freight into
            ' Isentas, so a total of 100 with freight 10 gives 110. Any other code leaves both at
            ' 0.
            If itensCoFinsIcms.VL_BASE_IPI = 0 Then
                If itensCoFinsIcms.CD_SITTRIBUTARIA_IPI_SAIDA = 50 Or itensCoFinsIcms.CD_SITTRIBUTARIA_IPI_SAIDA = 51 Or itensCoFinsIcms.CD_SITTRIBUTARIA_IPI_SAIDA = 53 Or itensCoFinsIcms.CD_SITTRIBUTARIA_IPI_SAIDA = 54 Or itensCoFinsIcms.CD_SITTRIBUTARIA_IPI_SAIDA = 55 Or itensCoFinsIcms.CD_SITTRIBUTARIA_IPI_SAIDA = 99 Then
                    Outras = itensCoFinsIcms.VL_TOTAL
                ElseIf itensCoFinsIcms.CD_SITTRIBUTARIA_IPI_SAIDA = 52 Then
                    Isentas = itensCoFinsIcms.VL_TOTAL + itensCoFinsIcms.VL_FRETE
                End If
            End If

            ' The CFOP loses its dots and gets an accounting suffix, so "5.102" with suffix "1"
            ' becomes "51021". A suffix set on the payment form wins; otherwise the payment type
            ' picks it, and a type outside 0 to 2 adds nothing.
            CodigoCFOP = Replace(itensCoFinsIcms.DS_CFOP, ".", "")
            ' In VB, comparing a String with Nothing using <> treats Nothing as an empty string,
            ' so an empty suffix also falls through to the payment-type choice.
            If itensCoFinsIcms.DS_EXTENSAO_CONTABIL_FR_PGTO <> Nothing Then
                CodigoCFOP = CodigoCFOP & itensCoFinsIcms.DS_EXTENSAO_CONTABIL_FR_PGTO
            Else

                Select Case itensCoFinsIcms.CD_TIPO_PAGAMENTO
                    Case 0 ' Formas de pagamento a vista 
                        CodigoCFOP = CodigoCFOP & itensCoFinsIcms.DS_EXTENSAO_CONTABIL_AVISTA
                    Case 1 ' Formas de pagamento a prazo
                        CodigoCFOP = CodigoCFOP & itensCoFinsIcms.DS_EXTENSAO_CONTABIL
                    Case 2 ' Formas de pagamento em parcelas
                        CodigoCFOP = CodigoCFOP & itensCoFinsIcms.DS_EXTENSAO_CONTABIL
                End Select
            End If

            ' Spaces are removed and the result must be digits only. Otherwise LiteralNumerico
            ' throws and ends the whole method; for the first item this happens before the delete,
            ' so nothing in Firebird is touched.
            CodigoCFOP = LiteralNumerico(Replace(CodigoCFOP, " ", ""))

            If Not LimpaProduto Then
                ' The range dates are written as yyyy-MM-dd text inside quotes in the BETWEEN
                ' clause.
                Dim datainicio As String = dataInicialIntegracao.ToString("yyyy-MM-dd")
                Dim datafim As String = dataFinalIntegracao.ToString("yyyy-MM-dd")
                ' The delete is keyed on the entry code when the item carries no tributary key,
                ' and on that key when it does. The same company and date range apply in both
                ' cases.
                If itensCoFinsIcms.CD_CHAVE_MIVORIO_TRIBUTARIO Is Nothing Then

                    RepositorioFirebird.ExecutarComando(String.Format("DELETE FROM LCTOFISSAIPRODUTO  WHERE CODIGOEMPRESA = {0} AND CHAVELCTOFISSAI = {1} AND DATALCTOFIS BETWEEN '{2}' AND '{3}'", Codigo_Empresa_Mivorio_Tributario, codigoLancamento, datainicio, datafim))

                Else
                    RepositorioFirebird.ExecutarComando(String.Format("DELETE FROM LCTOFISSAIPRODUTO WHERE CODIGOEMPRESA = {0} AND CHAVELCTOFISSAI = {1} AND DATALCTOFIS BETWEEN '{2}' AND '{3}'", Codigo_Empresa_Mivorio_Tributario, itensCoFinsIcms.CD_CHAVE_MIVORIO_TRIBUTARIO, datainicio, datafim))
                End If
                LimpaProduto = True
            End If

            ' The existing SEQ values are read again on every item, so rows written by earlier
            ' items of this loop are seen.
            Dim itens As List(Of Integer) = RepositorioFirebird.BuscarTodosPorQuery(Of Integer)(String.Format("Select SEQ FROM LCTOFISSAIPRODUTO WHERE CHAVELCTOFISSAI = {0} AND CODIGOEMPRESA = {1}", codigoLancamentoTributario, Codigo_Empresa_Mivorio_Tributario))
            ' Find returns 0 when no SEQ matches, which leads to an INSERT; a match leads to an
            ' UPDATE. An item whose CD_ITEM is 0 therefore always takes the insert path.
            If itens.Find(Function(cod) cod = itensCoFinsIcms.CD_ITEM) = 0 Then

                ''INSERT MIVORIO TRIBUTARIO
                Comando = "INSERT INTO LCTOFISSAIPRODUTO ( "
                ' The column list and the @-token list below must stay in the same order and
                ' number, because each token sits in the position of its column.
                Comando = Comando + " CODIGOEMPRESA "
                Comando = Comando + " ,  CHAVELCTOFISSAI"
                Comando = Comando + " ,  SEQ"
                Comando = Comando + " ,  CODIGOESTAB"
                Comando = Comando + " ,  DATALCTOFIS"
                Comando = Comando + " ,  CODIGOPRODUTO"
                Comando = Comando + " ,  CODIGOCFOP"
                Comando = Comando + " ,  CODIGOSITUACAOTRIBUT"
                Comando = Comando + " ,  UNIDADEMEDIDA"
                Comando = Comando + " ,  QUANTIDADE"
                Comando = Comando + " ,  VALORUNITARIO"
                Comando = Comando + " ,  VALORTOTAL"
                Comando = Comando + " ,  BASECALCULOICMS"
                Comando = Comando + " ,  ALIQICMS"
                Comando = Comando + " ,  VALORICMS"
                Comando = Comando + " ,  ISENTASICMS"
                Comando = Comando + " ,  OUTRASICMS"
                Comando = Comando + " ,  BASECALCULOIPI"
                Comando = Comando + " ,  ALIQIPI"
                Comando = Comando + " ,  VALORIPI"
                Comando = Comando + " ,  ISENTASIPI"
                Comando = Comando + " ,  OUTRASIPI"
                Comando = Comando + " ,  BASECALCULOISS"
                Comando = Comando + ",  ALIQISS"
                Comando = Comando + " ,  VALORISS"
                Comando = Comando + " ,  ISENTASISS"
                Comando = Comando + " ,  OUTRASISS"
                Comando = Comando + " ,  BASECALCULOSUBTRIBUT"
                Comando = Comando + " ,  ALIQSUBTRIBUT"
                Comando = Comando + " ,  VALORSUBTRIBUT"
                Comando = Comando + " ,  VALORDESCONTO"
                Comando = Comando + " ,  VALORDESPESA"
                Comando = Comando + " ,  TIPOESTOQUE"
                Comando = Comando + " ,  CSTIPI"
                Comando = Comando + " ,  CSTISS"
                Comando = Comando + " ,  CSTSTICMS"
                Comando = Comando + " ,  QTDESELOIPI"
                Comando = Comando + " ,  VLRFRETE"
                Comando = Comando + " ,  VLRSEGURO"
                Comando = Comando + " ,  ABATNAOTRIB"
                Comando = Comando + " ,  OUTRASSUBTRIB"
                Comando = Comando + " ,  ISENTASSUBTRIB"
                Comando = Comando + " ,  INDMOV )"
                ' These @-names are plain text markers that are later replaced with literal values
                ' by String.Replace, not command parameters.
                Comando = Comando + "VALUES                       "
                Comando = Comando + " (@CODIGOEMPRESA"
                Comando = Comando + " , @CHAVELCTOFISSAI"
                Comando = Comando + " , @SEQ"
                Comando = Comando + " , @CODIGOESTAB"
                Comando = Comando + " , @DATALCTOFIS"
                Comando = Comando + " , @CODIGOPRODUTO"
                Comando = Comando + " , @CODIGOCFOP"
                Comando = Comando + " , @CODIGOSITUACAOTRIBUT"
                Comando = Comando + " , @UNIDADEMEDIDA"
                Comando = Comando + " , @QUANTIDADE"
                Comando = Comando + " , @VALORUNITARIO"
                Comando = Comando + " , @VALORTOTAL"
                Comando = Comando + " , @BASECALCULOICMS"
                Comando = Comando + " , @ALIQICMS"
                Comando = Comando + " , @VALORICMS"
                Comando = Comando + " , @ISENTASICMS"
                Comando = Comando + " , @OUTRASICMS"
                Comando = Comando + " , @BASECALCULOIPI"
                Comando = Comando + " , @ALIQIPI"
                Comando = Comando + " , @VALORIPI"
                Comando = Comando + " , @ISENTASIPI"
                Comando = Comando + " , @OUTRASIPI"
                Comando = Comando + " , @BASECALCULOISS"
                Comando = Comando + ", @ALIQISS"
                Comando = Comando + " , @VALORISS"
                Comando = Comando + " , @ISENTASISS"
                Comando = Comando + " , @OUTRASISS"
                Comando = Comando + " , @BASECALCULOSUBTRIBUT"
                Comando = Comando + " , @ALIQSUBTRIBUT"
                Comando = Comando + " , @VALORSUBTRIBUT"
                Comando = Comando + " , @VALORDESCONTO"
                Comando = Comando + " , @VALORDESPESA"
                Comando = Comando + " , @TIPOESTOQUE"
                Comando = Comando + " , @CSTIPI"
                Comando = Comando + " , @CSTISS"
                Comando = Comando + " , @CSTSTICMS"
                Comando = Comando + " , @QTDESELOIPI"
                Comando = Comando + " , @VLRFRETE"
                Comando = Comando + " , @VLRSEGURO"
                Comando = Comando + " , @ABATNAOTRIB"
                Comando = Comando + " , @OUTRASSUBTRIB"
                Comando = Comando + " , @ISENTASSUBTRIB"
                Comando = Comando + " , @INDMOV )"

            Else

                ' The UPDATE uses the same tokens as the INSERT, so one replacement sequence fills
                ' either form. The key columns are set to the same values they are matched on in
                ' the WHERE clause.
                Comando = "UPDATE LCTOFISSAIPRODUTO "
                Comando = Comando & "Set "
                Comando = Comando & "CODIGOEMPRESA = @CODIGOEMPRESA , "
                Comando = Comando & "CHAVELCTOFISSAI = @CHAVELCTOFISSAI , "
                Comando = Comando & "SEQ = @SEQ , "
                Comando = Comando & "CODIGOESTAB = @CODIGOESTAB , "
                Comando = Comando & "DATALCTOFIS = @DATALCTOFIS , "
                Comando = Comando & "CODIGOPRODUTO = @CODIGOPRODUTO , "
                Comando = Comando & "CODIGOCFOP = @CODIGOCFOP , "
                Comando = Comando & "CODIGOSITUACAOTRIBUT = @CODIGOSITUACAOTRIBUT , "
                Comando = Comando & "UNIDADEMEDIDA = @UNIDADEMEDIDA , "
                Comando = Comando & "QUANTIDADE = @QUANTIDADE , "
                Comando = Comando & "VALORUNITARIO = @VALORUNITARIO , "
                Comando = Comando & "VALORTOTAL = @VALORTOTAL , "
                Comando = Comando & "BASECALCULOICMS = @BASECALCULOICMS , "
                Comando = Comando & "ALIQICMS = @ALIQICMS , "
                Comando = Comando & "VALORICMS = @VALORICMS , "
                Comando = Comando & "ISENTASICMS = @ISENTASICMS , "
                Comando = Comando & "OUTRASICMS = @OUTRASICMS , "
                Comando = Comando & "BASECALCULOIPI = @BASECALCULOIPI , "
                Comando = Comando & "ALIQIPI = @ALIQIPI , "
                Comando = Comando & "VALORIPI = @VALORIPI , "
                Comando = Comando & "ISENTASIPI = @ISENTASIPI , "
                Comando = Comando & "OUTRASIPI = @OUTRASIPI , "
                Comando = Comando & "BASECALCULOISS = @BASECALCULOISS , "
                Comando = Comando & "ALIQISS = @ALIQISS , "
                Comando = Comando & "VALORISS = @VALORISS , "
                Comando = Comando & "ISENTASISS = @ISENTASISS , "
                Comando = Comando & "OUTRASISS = @OUTRASISS , "
                Comando = Comando & "BASECALCULOSUBTRIBUT = @BASECALCULOSUBTRIBUT , "
                Comando = Comando & "ALIQSUBTRIBUT = @ALIQSUBTRIBUT , "
                Comando = Comando & "VALORSUBTRIBUT = @VALORSUBTRIBUT , "
                Comando = Comando & "VALORDESCONTO = @VALORDESCONTO , "
                Comando = Comando & "VALORDESPESA = @VALORDESPESA , "
                Comando = Comando & "TIPOESTOQUE = @TIPOESTOQUE , "
                Comando = Comando & "CSTIPI = @CSTIPI , "
                Comando = Comando & "CSTISS = @CSTISS , "
                Comando = Comando & "CSTSTICMS = @CSTSTICMS , "
                Comando = Comando & "QTDESELOIPI = @QTDESELOIPI , "
                Comando = Comando & "VLRFRETE = @VLRFRETE , "
                Comando = Comando & "VLRSEGURO = @VLRSEGURO , "
                Comando = Comando & "ABATNAOTRIB = @ABATNAOTRIB , "
                Comando = Comando & "OUTRASSUBTRIB = @OUTRASSUBTRIB , "
                Comando = Comando & "ISENTASSUBTRIB = @ISENTASSUBTRIB , "
                Comando = Comando & "INDMOV = @INDMOV "
                Comando = Comando & "WHERE "
                Comando = Comando & "CODIGOEMPRESA = @CODIGOEMPRESA  And "
                Comando = Comando & "CHAVELCTOFISSAI = @CHAVELCTOFISSAI  And "
                Comando = Comando & "SEQ = @SEQ "

            End If

            'MIVORIO TRIBUTARIO
            Comando = Comando.Replace("@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
            ' Integer values passed to Replace are converted to text by VB before the
            ' substitution.
            Comando = Comando.Replace("@CHAVELCTOFISSAI", codigoLancamentoTributario)
            Comando = Comando.Replace("@SEQ", itensCoFinsIcms.CD_ITEM)
            Comando = Comando.Replace("@CODIGOESTAB", itensCoFinsIcms.CD_FILIAL_MIVORIO)
            ' The emission date is inserted as a quoted yyyy-MM-dd literal.
            Comando = Comando.Replace("@DATALCTOFIS", String.Format("'{0}'", Format(itensCoFinsIcms.DT_EMISSAO, "yyyy-MM-dd")))

            ' The product code is either the material code or the code returned for the item's
            ' reference. Both go through LiteralNumerico, so a non-digit code aborts the method.
            If usarReferencia = False Then
                Comando = Comando.Replace("@CODIGOPRODUTO", LiteralNumerico(itensCoFinsIcms.CD_MATERIAL))
            Else
                Comando = Comando.Replace("@CODIGOPRODUTO", LiteralNumerico(Get_Codigo_Produto_Firebird(itensCoFinsIcms.CD_REFERENCIA)))
            End If

            Comando = Comando.Replace("@CODIGOCFOP", CodigoCFOP)
            ' The CST is written without quotes, so it appears as a number in the statement.
            Comando = Comando.Replace("@CODIGOSITUACAOTRIBUT", String.Format("{0}", itensCoFinsIcms.CD_SITTRIBUTARIA))
            ' Single quotes in the unit are doubled so that the value stays one SQL string
            ' literal; for example, P'C becomes 'P''C'.
            Comando = Comando.Replace("@UNIDADEMEDIDA", String.Format("'{0}'", Replace(itensCoFinsIcms.DS_UNIDADE, "'", "''")))
            Comando = Comando.Replace("@QUANTIDADE", FormatarValorIntegracao(itensCoFinsIcms.NR_QUANTIDADE))
            Comando = Comando.Replace("@VALORUNITARIO", FormatarValorIntegracao(itensCoFinsIcms.VL_UNITARIO))
            Comando = Comando.Replace("@VALORTOTAL", FormatarValorIntegracao(itensCoFinsIcms.VL_TOTAL))

            ' An item tied to a referenced receipt gets zero for every ICMS, IPI, ISS and ST
            ' field. It keeps only discount, expense, stock type and the situation codes.
            If temCupomReferenciado = True Then

                Comando = Comando.Replace("@BASECALCULOICMS", 0)
                Comando = Comando.Replace("@ALIQICMS", 0)
                Comando = Comando.Replace("@VALORICMS", 0)
                Comando = Comando.Replace("@ISENTASICMS", 0)
                Comando = Comando.Replace("@OUTRASICMS", 0)

                Comando = Comando.Replace("@BASECALCULOIPI", 0)
                Comando = Comando.Replace("@ALIQIPI", 0)
                Comando = Comando.Replace("@VALORIPI", 0)
                Comando = Comando.Replace("@ISENTASIPI", 0)
                Comando = Comando.Replace("@OUTRASIPI", 0)

                Comando = Comando.Replace("@BASECALCULOISS", 0)
                Comando = Comando.Replace("@ALIQISS", 0)
                Comando = Comando.Replace("@VALORISS", 0)
                Comando = Comando.Replace("@ISENTASISS", 0)
                Comando = Comando.Replace("@OUTRASISS", 0)

                Comando = Comando.Replace("@BASECALCULOSUBTRIBUT", 0)
                Comando = Comando.Replace("@ALIQSUBTRIBUT", 0)
                Comando = Comando.Replace("@VALORSUBTRIBUT", 0)

                ' Discount and expense come from the accounting service per entry and item, and
                ' the same calls are made in both branches.
                Comando = Comando.Replace("@VALORDESCONTO", FormatarValorIntegracao(_integracaoContabilBancoDadosServico.CalcularValorDescontoItemOutrasNotas(codigoLancamento, itensCoFinsIcms.CD_ITEM)))
                Comando = Comando.Replace("@VALORDESPESA", FormatarValorIntegracao(_integracaoContabilBancoDadosServico.CalcularValorDespesaItemOutrasNotas(codigoLancamento, itensCoFinsIcms.CD_ITEM)))
                ' In this branch the stock type is passed through FormatarValorIntegracao, while
                ' the other branch writes it as it is.
                Comando = Comando.Replace("@TIPOESTOQUE", FormatarValorIntegracao(itensCoFinsIcms.CD_TIPO_ESTOQUE))

                ' A non-numeric IPI situation code is written as SQL null; otherwise the code
                ' itself is written.
                Comando = Comando.Replace("@CSTIPI", If(Not IsNumeric(itensCoFinsIcms.CD_SITTRIBUTARIA_IPI_SAIDA), "null", itensCoFinsIcms.CD_SITTRIBUTARIA_IPI_SAIDA))
                Comando = Comando.Replace("@CSTISS", "null")

            Else

                ' The ICMS rate and value include FCP, so a rate of 18 with an FCP percentage of 2
                ' is stored as 20.
                Comando = Comando.Replace("@BASECALCULOICMS", FormatarValorIntegracao(itensCoFinsIcms.VL_BASE_ICMS))
                Comando = Comando.Replace("@ALIQICMS", FormatarValorIntegracao(itensCoFinsIcms.AL_ICMS + itensCoFinsIcms.PR_FCP))
                Comando = Comando.Replace("@VALORICMS", FormatarValorIntegracao(itensCoFinsIcms.VL_ICMS + itensCoFinsIcms.VL_FCP_ICMS))
                ' The untaxed share computed earlier goes entirely to ISENTASICMS when
                ' CD_INTF_BASE_ICMS is 1 and to OUTRASICMS otherwise; the other column receives 0.
                Comando = Comando.Replace("@ISENTASICMS", If(itensCoFinsIcms.CD_INTF_BASE_ICMS = 1, FormatarValorIntegracao(BaseICMS), 0))
                Comando = Comando.Replace("@OUTRASICMS", If(itensCoFinsIcms.CD_INTF_BASE_ICMS = 1, 0, FormatarValorIntegracao(BaseICMS)))

                Comando = Comando.Replace("@BASECALCULOISS", 0)
                Comando = Comando.Replace("@ALIQISS", 0)
                Comando = Comando.Replace("@VALORISS", 0)
                Comando = Comando.Replace("@ISENTASISS", 0)
                Comando = Comando.Replace("@OUTRASISS", 0)

                ' The ST rate includes the FCP-ST percentage, in the same way the ICMS rate
                ' includes FCP.
                Comando = Comando.Replace("@BASECALCULOSUBTRIBUT", FormatarValorIntegracao(itensCoFinsIcms.VL_BASE_ICMS_SUBST))
                Comando = Comando.Replace("@ALIQSUBTRIBUT", FormatarValorIntegracao(itensCoFinsIcms.AL_ICMS_SUBST + itensCoFinsIcms.PR_FCP_ST))
                ' A missing FCP_ST counts as 0 through the If coalescing form, and the sum is
                ' rounded to two places; for example, 10.123 plus 1.001 gives 11.12.
                Comando = Comando.Replace("@VALORSUBTRIBUT", FormatarValorIntegracao(Round(itensCoFinsIcms.VL_ICMS_SUBST + If(itensCoFinsIcms.FCP_ST, 0), 2)))

                Comando = Comando.Replace("@VALORDESCONTO", FormatarValorIntegracao(_integracaoContabilBancoDadosServico.CalcularValorDescontoItemOutrasNotas(codigoLancamento, itensCoFinsIcms.CD_ITEM)))
                Comando = Comando.Replace("@VALORDESPESA", FormatarValorIntegracao(_integracaoContabilBancoDadosServico.CalcularValorDespesaItemOutrasNotas(codigoLancamento, itensCoFinsIcms.CD_ITEM)))
                Comando = Comando.Replace("@TIPOESTOQUE", itensCoFinsIcms.CD_TIPO_ESTOQUE)

                Comando = Comando.Replace("@BASECALCULOIPI", FormatarValorIntegracao(itensCoFinsIcms.VL_BASE_IPI))
                Comando = Comando.Replace("@ALIQIPI", FormatarValorIntegracao(itensCoFinsIcms.AL_IPI))
                Comando = Comando.Replace("@VALORIPI", FormatarValorIntegracao(itensCoFinsIcms.VL_IPI))
                ' These are the IPI Isentas and Outras amounts chosen earlier from the IPI
                ' situation code.
                Comando = Comando.Replace("@ISENTASIPI", FormatarValorIntegracao(Isentas))
                Comando = Comando.Replace("@OUTRASIPI", FormatarValorIntegracao(Outras))

                Comando = Comando.Replace("@CSTIPI", If(Not IsNumeric(itensCoFinsIcms.CD_SITTRIBUTARIA_IPI_SAIDA), "null", itensCoFinsIcms.CD_SITTRIBUTARIA_IPI_SAIDA))
                Comando = Comando.Replace("@CSTISS", "null")

            End If

            ' This placeholder is replaced after both branches, so it applies to items with and
            ' without a referenced receipt. The ST situation is written only for an item with ST,
            ' as the other exports write it.
            Comando = Comando.Replace("@CSTSTICMS", If(itensCoFinsIcms.VL_ICMS_SUBST = 0 OrElse Not IsNumeric(itensCoFinsIcms.CD_SITTRIBUTARIA), "null", itensCoFinsIcms.CD_SITTRIBUTARIA))
            ' The IPI seal quantity is always written as null.
            Comando = Comando.Replace("@QTDESELOIPI", "null")

            ' Freight and insurance are computed per item by the service, whatever the receipt
            ' flag.
            Comando = Comando.Replace("@VLRFRETE", FormatarValorIntegracao(_integracaoContabilBancoDadosServico.CalcularValorFreteItemOutrasNotas(codigoLancamento, itensCoFinsIcms.CD_ITEM)))
            Comando = Comando.Replace("@VLRSEGURO", FormatarValorIntegracao(_integracaoContabilBancoDadosServico.CalcularValorSeguroItemOutrasNotas(codigoLancamento, itensCoFinsIcms.CD_ITEM)))
            ' The exonerated ICMS amount fills ABATNAOTRIB, and both ST isentas and outras are
            ' fixed at 0.
            Comando = Comando.Replace("@ABATNAOTRIB", FormatarValorIntegracao(itensCoFinsIcms.VL_ICMS_DESONERADO))
            Comando = Comando.Replace("@OUTRASSUBTRIB", 0)
            Comando = Comando.Replace("@ISENTASSUBTRIB", 0)
            ' INDMOV takes the item's X_ESTOQUE value directly.
            Comando = Comando.Replace("@INDMOV", itensCoFinsIcms.X_ESTOQUE)

            ' Each item's statement is executed on its own before the next item is read, so a
            ' later failure leaves earlier rows written.
            RepositorioFirebird.ExecutarComando(Comando)

            ' For type-10 companies, each item without ST credit lowers the header's accounting
            ' value by its own amount. For example, a header of 1000 with two such items of 30 and
            ' 20 ends at 950.
            If Nr_Tipo_Empresa = 10 And itensCoFinsIcms.X_CREDITA_ICMS_ST = 0 Then
                RepositorioFirebird.ExecutarComando(String.Format("UPDATE LCTOFISSAI Set VALORCONTABIL = VALORCONTABIL -{0} WHERE CHAVELCTOFISSAI ={1} And CODIGOEMPRESA = {2}", FormatarValorIntegracao(itensCoFinsIcms.VL_ICMS_SUBST_DESCONTAR), codigoLancamentoTributario, Codigo_Empresa_Mivorio_Tributario))
            End If

        Next

        ' The reform-tax data is integrated only when the query returned at least one item.
        If controleExiste Then

            IntegrarDadosReformaTributariaOutrasNotasSaida(codigoLancamento, chaveOrigemLancamento, usarReferencia)

        End If

    End Sub

    ''' <summary>
    ''' Returns the text unchanged when it is non-empty and made only of the ASCII digits 0 to 9, so
    ''' leading zeros as in "007" are kept. A null, an empty string, a sign or a decimal point, as
    ''' in "-5" or "5.1", raises ArgumentException.
    ''' </summary>
    Private Shared Function LiteralNumerico(valor As String) As String
        If String.IsNullOrEmpty(valor) Then
            Throw New ArgumentException("Valor numérico inválido: " & valor)
        End If
        For Each c As Char In valor
            If c < "0"c OrElse c > "9"c Then
                Throw New ArgumentException("Valor numérico inválido: " & valor)
            End If
        Next
        Return valor
    End Function

End Class

' Copies the tax-reform figures of each note item into the tax database, one destination row per
' item. Each of the four entry points reads one note's items with its own query and passes the
' late-bound rows to the entrance or exit path. That path resolves the note's entry key in the tax
' database and chooses the destination table and key column. The shared item routine turns each
' row into a map from column to SQL text, and GravarDadosReformaTributaria looks for a row with
' the same company, key and SEQ to choose between INSERT and UPDATE. A separate function reads
' CODIGONATUREZARENDIMENTO for the product of one purchase-note item.
Imports nMivorio.IntegracaoContabil
Imports jalneMex.Mivorio_Tributario
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.IntegracaoTributario.MVA

Partial Public Class Mivorio_Tributario

    ''' <summary>
    ''' Reads the items of one purchase entrance note. The IPI CST comes from the view's entrance
    ''' column and is aliased to CodigoSituacaoTributariaIpi, the name the item routine reads for
    ''' every note type.
    ''' </summary>
    Private Sub IntegrarDadosReformaTributariaComprasNotasEntradas(codigoEntradaLancamento As Integer,
                                                                   chaveOrigemLancamento As String,
                                                                   isIntegrarProdutoReferencia As Boolean)
        Dim comandoSQL As String
        Dim listaNotaFiscalEntradaItens As List(Of Object)

        AtualizarStatusProcessamento("Aguarde... Entr./Compras Processando impostos.")
        ' The filter is on the joined view's CD_ENTRADA, so an item row with no matching view row
        ' is left out even though the join is LEFT.
        comandoSQL = $"SELECT EQCNEI.CD_FILIAL_MIVORIO, EQCNEI.CD_LANCAMENTO, EQCNEI.CD_REFERENCIA,
       EQCNEI.CD_SITTRIBUTARIA_IPI_ENTRADA  AS 'CodigoSituacaoTributariaIpi', CNEI.*
FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS CNEI
LEFT JOIN DBO.SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_ITENS EQCNEI
          ON EQCNEI.CD_ENTRADA = CNEI.CD_ENTRADA AND EQCNEI.CD_ITEM = CNEI.CD_ITEM
WHERE EQCNEI.CD_ENTRADA = {codigoEntradaLancamento}"

        ' Rows come back as Object and are read late-bound. A renamed or missing column is
        ' therefore only noticed at run time, when the item routine reads it.
        listaNotaFiscalEntradaItens = RepositorioBaseEmpresarial.
        ObterInstancia.
        BuscarTodosPorQuery(Of Object)(comandoSQL)

        IntegrarDadosReformaTributariaNotasEntradas(chaveOrigemLancamento, isIntegrarProdutoReferencia, listaNotaFiscalEntradaItens)
    End Sub

    ''' <summary>
    ''' Other entrance notes and other exit notes come from the same two tables. The two queries
    ''' differ only in taking the entrance or the exit IPI CST column.
    ''' </summary>
    Private Sub IntegrarDadosReformaTributariaOutrasNotasEntradas(codigoNotaLancamento As Integer, chaveOrigemLancamento As String, isIntegrarProdutoReferencia As Boolean)
        Dim comandoSQL As String
        Dim listaNotaFiscalEntradaItens As List(Of Object)

        AtualizarStatusProcessamento("Aguarde... Entr./Outras: Processando impostos.")
        comandoSQL = $"SELECT EQNEI.CD_FILIAL_MIVORIO, EQNEI.CD_LANCAMENTO, EQNEI.CD_REFERENCIA,
       EQNEI.CD_SITTRIBUTARIA_IPI_ENTRADA AS 'CodigoSituacaoTributariaIpi', NEI.*
FROM DBO.TBL_NOTAS_EMITIDAS_ITENS NEI
LEFT JOIN DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ITENS EQNEI
          ON EQNEI.CD_NOTA = NEI.CD_NOTA AND EQNEI.CD_ITEM = NEI.CD_ITEM
WHERE EQNEI.CD_NOTA = {codigoNotaLancamento}"

        listaNotaFiscalEntradaItens = RepositorioBaseEmpresarial.
            ObterInstancia.
            BuscarTodosPorQuery(Of Object)(comandoSQL)

        IntegrarDadosReformaTributariaNotasEntradas(chaveOrigemLancamento, isIntegrarProdutoReferencia, listaNotaFiscalEntradaItens)
    End Sub

    ''' <summary>
    ''' Sales exit notes are matched by CD_LANCAMENTO, where the other three queries match by the
    ''' note or entrance code.
    ''' </summary>
    Private Sub IntegrarDadosReformaTributariaVendasNotasSaidas(codigoSaidaLancamento As Integer, chaveOrigemLancamento As String, isIntegrarProdutoReferencia As Boolean)
        Dim comandoSQL As String
        Dim listaNotaFiscalSaidaItens As List(Of Object)

        AtualizarStatusProcessamento("Aguarde... Saíd./Vendas: Processando impostos.")

        comandoSQL = $"SELECT EQNFI.CD_FILIAL_MIVORIO, EQNFI.CD_LANCAMENTO, EQNFI.CD_REFERENCIA,
       EQNFI.CD_SITTRIBUTARIA_IPI_SAIDA AS 'CodigoSituacaoTributariaIpi', NFI.*
FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS NFI
LEFT JOIN DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_ITENS EQNFI
          ON EQNFI.CD_LANCAMENTO = NFI.CD_LANCAMENTO AND EQNFI.CD_ITEM = NFI.CD_ITEM
WHERE EQNFI.CD_LANCAMENTO = {codigoSaidaLancamento}"

        listaNotaFiscalSaidaItens = RepositorioBaseEmpresarial.
            ObterInstancia.
            BuscarTodosPorQuery(Of Object)(comandoSQL)

        IntegrarDadosReformaTributariaNotasSaidas(chaveOrigemLancamento, isIntegrarProdutoReferencia, listaNotaFiscalSaidaItens)
    End Sub

    Private Sub IntegrarDadosReformaTributariaOutrasNotasSaida(codigoNotaLancamento As Integer, chaveOrigemLancamento As String, isIntegrarProdutoReferencia As Boolean)
        Dim comandoSQL As String
        Dim listaNotaFiscalSaidaItens As List(Of Object)

        AtualizarStatusProcessamento("Aguarde... Saíd./Outras: Processando impostos.")
        comandoSQL = $"SELECT EQNEI.CD_FILIAL_MIVORIO, EQNEI.CD_LANCAMENTO, EQNEI.CD_REFERENCIA,
       EQNEI.CD_SITTRIBUTARIA_IPI_SAIDA AS 'CodigoSituacaoTributariaIpi', NEI.*
FROM DBO.TBL_NOTAS_EMITIDAS_ITENS NEI
LEFT JOIN DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ITENS EQNEI
          ON EQNEI.CD_NOTA = NEI.CD_NOTA AND EQNEI.CD_ITEM = NEI.CD_ITEM
WHERE EQNEI.CD_NOTA = {codigoNotaLancamento}"

        listaNotaFiscalSaidaItens = RepositorioBaseEmpresarial.
            ObterInstancia.
            BuscarTodosPorQuery(Of Object)(comandoSQL)

        IntegrarDadosReformaTributariaNotasSaidas(chaveOrigemLancamento, isIntegrarProdutoReferencia, listaNotaFiscalSaidaItens)
    End Sub

    Private Sub IntegrarDadosReformaTributariaNotasEntradas(chaveOrigemLancamento As String, isIntegrarProdutoReferencia As Boolean, listaItensNotaFiscalEntrada As List(Of Object))
        ' The note's key in the tax database is found from the origin key. It fills the key column
        ' of every row and is also part of the search that decides between insert and update.
        Dim codigoChaveLancamento As Long = Get_Chave_Lcto_Fis_Ent_Firebird(chaveOrigemLancamento, Variaveis.Codigo_Empresa_Mivorio_Tributario)

        IntegrarDadosReformaTributariaNotaFiscalItens(
            tabelaDestino:="LCTOFISENTPRODUTOIVA",
            chaveTabelaDestino:="CHAVELCTOFISENT",
            codigoChaveLancamento:=codigoChaveLancamento,
            isIntegrarProdutoReferencia:=isIntegrarProdutoReferencia,
            listaItensNotaFiscal:=listaItensNotaFiscalEntrada)
    End Sub

    ''' <summary>
    ''' Same as the entrance path, but with the exit key lookup, the exit table and the exit key
    ''' column.
    ''' </summary>
    Private Sub IntegrarDadosReformaTributariaNotasSaidas(chaveOrigemLancamento As String, isIntegrarProdutoReferencia As Boolean, listaItensNotaFiscalSaida As List(Of Object))
        Dim codigoChaveLancamento As Long = Get_Chave_Lcto_Fis_Sai_Firebird(chaveOrigemLancamento, Variaveis.Codigo_Empresa_Mivorio_Tributario)

        IntegrarDadosReformaTributariaNotaFiscalItens(
            tabelaDestino:="LCTOFISSAIPRODUTOIVA",
            chaveTabelaDestino:="CHAVELCTOFISSAI",
            codigoChaveLancamento:=codigoChaveLancamento,
            isIntegrarProdutoReferencia:=isIntegrarProdutoReferencia,
            listaItensNotaFiscal:=listaItensNotaFiscalSaida)
    End Sub

    ''' <summary>
    ''' Items are written one at a time, and each gets its own existence check and its own command.
    ''' </summary>
    Private Sub IntegrarDadosReformaTributariaNotaFiscalItens(tabelaDestino As String,
                                                              chaveTabelaDestino As String,
                                                              codigoChaveLancamento As String,
                                                              isIntegrarProdutoReferencia As Boolean,
                                                              listaItensNotaFiscal As List(Of Object))

        For Each itemNotaFiscal In listaItensNotaFiscal
            Dim dados As New Dictionary(Of String, Object)
            ' In reference mode, the product code is read back from the tax database by the item's
            ' reference, because products inserted that way carry generated codes. Otherwise the
            ' material code is used as it is.
            Dim codigoProduto = If(isIntegrarProdutoReferencia,
                Get_Codigo_Produto_Firebird(itemNotaFiscal.CD_REFERENCIA),
                itemNotaFiscal.CD_MATERIAL)
            ' A missing or non-numeric CST becomes the text NULL, which lands in the SQL as a null
            ' value rather than as a quoted string.
            Dim codigoValorSituacaoTributariaIpi = If(IsNumeric(itemNotaFiscal.CodigoSituacaoTributariaIpi),
                itemNotaFiscal.CodigoSituacaoTributariaIpi,
                "NULL")
            ' The IBS rate and value are the state part plus the municipal part: rates 0.5 and
            ' 0.25 give an ALIQIBS of 0.75. Each part is also stored on its own in the UF and MUN
            ' columns.
            Dim aliquotaIbsTotal As Double = CDbl(itemNotaFiscal.AL_IBS_ESTADUAL) + CDbl(itemNotaFiscal.AL_IBS_MUNICIPAL)
            Dim valorIbsTotal As Double = CDbl(itemNotaFiscal.VL_IBS_ESTADUAL) + CDbl(itemNotaFiscal.VL_IBS_MUNICIPAL)

            ' Keys are padded only for alignment, and the trailing spaces are trimmed when the SQL
            ' is built. Each key must be distinct, because Dictionary.Add raises an exception on a
            ' duplicate.
            dados.Add("CODIGOEMPRESA             ", Variaveis.Codigo_Empresa_Mivorio_Tributario)
            dados.Add("CODIGOESTAB               ", itemNotaFiscal.CD_FILIAL_MIVORIO)
            ' The key column name comes from the caller, so the same map fits both the entrance
            ' and the exit table.
            dados.Add($"{chaveTabelaDestino}     ", codigoChaveLancamento)
            ' SEQ takes the item number. Together with company and entry key it identifies the row
            ' that a later run updates instead of inserting again.
            dados.Add("SEQ                       ", itemNotaFiscal.CD_ITEM)
            dados.Add("CODIGOPRODUTO             ", codigoProduto)
            dados.Add("DATALCTOFIS               ", FormatarData(itemNotaFiscal.DT_CADASTRO))
            dados.Add("UNIDADEMEDIDA             ", FormatarTexto(itemNotaFiscal.DS_UNIDADE?.ToString()?.TrimEnd, Nothing))
            dados.Add("QUANTIDADE                ", FormatarValorNumerico(itemNotaFiscal.NR_QUANTIDADE))
            dados.Add("VALORUNITARIO             ", FormatarValorNumerico(itemNotaFiscal.VL_UNITARIO))
            dados.Add("VALORTOTAL                ", FormatarValorNumerico(itemNotaFiscal.VL_TOTAL))
            dados.Add("ALIQIBSUF                 ", FormatarValorNumerico(itemNotaFiscal.AL_IBS_ESTADUAL))
            dados.Add("VALORIBSUF                ", FormatarValorNumerico(itemNotaFiscal.VL_IBS_ESTADUAL))
            dados.Add("ALIQIBSMUN                ", FormatarValorNumerico(itemNotaFiscal.AL_IBS_MUNICIPAL))
            dados.Add("VALORIBSMUN               ", FormatarValorNumerico(itemNotaFiscal.VL_IBS_MUNICIPAL))
            dados.Add("CSTIBSCBS                 ", FormatarTexto(itemNotaFiscal.CD_CST_IBS_CBS?.ToString(), Nothing))
            dados.Add("CLASSIFICACAOTRIBIBSCBS   ", FormatarTexto(itemNotaFiscal.CD_CLASSIFICACAO_TRIBUTARIA_IBS_CBS?.ToString(), Nothing))
            dados.Add("BASECALCULOIBSCBS         ", FormatarValorIntegracao(CDbl(itemNotaFiscal.VL_BASE_CBS)))
            dados.Add("ALIQIBS                   ", FormatarValorIntegracao(aliquotaIbsTotal))
            dados.Add("VALORIBS                  ", FormatarValorIntegracao(valorIbsTotal))
            dados.Add("ALIQCBS                   ", FormatarValorNumerico(itemNotaFiscal.AL_CBS))
            dados.Add("VALORCBS                  ", FormatarValorNumerico(itemNotaFiscal.VL_CBS))
            dados.Add("BASECALCULOIMPSEL         ", FormatarValorNumerico(itemNotaFiscal.VL_BASE_IMPOSTO_SELETIVO))
            dados.Add("ALIQIMPSEL                ", FormatarValorNumerico(itemNotaFiscal.AL_IMPOSTO_SELETIVO))
            dados.Add("VALORIMPSEL               ", FormatarValorNumerico(itemNotaFiscal.VL_IMPOSTO_SELETIVO))
            dados.Add("CSTIPI                    ", codigoValorSituacaoTributariaIpi)
            dados.Add("BASECALCULOIPI            ", FormatarValorNumerico(itemNotaFiscal.VL_BASE_IPI))
            dados.Add("ALIQIPI                   ", FormatarValorNumerico(itemNotaFiscal.AL_IPI))
            dados.Add("VALORIPI                  ", FormatarValorNumerico(itemNotaFiscal.Vl_IPI))

            GravarDadosReformaTributaria(
                tabelaDestino:=tabelaDestino,
                chaveTabelaDestino:=chaveTabelaDestino,
                codigoChaveLancamento:=codigoChaveLancamento,
                codigoItem:=itemNotaFiscal.CD_ITEM,
                campos:=dados)
        Next

    End Sub

    Private Sub GravarDadosReformaTributaria(tabelaDestino As String,
                                              chaveTabelaDestino As String,
                                              codigoChaveLancamento As Long,
                                              codigoItem As Integer,
                                              campos As Dictionary(Of String, Object))

        ' Busca por ITEM, para permitir múltiplas linhas por lançamento
        Dim condicao As String = $"CODIGOEMPRESA = {Variaveis.Codigo_Empresa_Mivorio_Tributario} AND {chaveTabelaDestino} = {codigoChaveLancamento} AND SEQ = {codigoItem}"
        ' Only the row count of this read is used, to choose between insert and update.
        Dim sqlTabelaDestino As String = $"SELECT * FROM {tabelaDestino} WHERE {condicao}"
        Dim dadosTabelaDestino As DataTable = ConsultarDadosFirebird(tabelaDestino, sqlTabelaDestino)
        Dim comando As Common.DbCommand = GerarScriptGravarDados(campos, condicao, tabelaDestino, dadosTabelaDestino.Rows.Count)

        Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(comando)
    End Sub

    ''' <summary>
    ''' count is the number of rows that already match the condition. Zero or less gives an INSERT;
    ''' any other count gives an UPDATE with the same condition, so a rerun rewrites the item's row
    ''' instead of adding a second one.
    ''' </summary>
    Private Function GerarScriptGravarDados(campos As Dictionary(Of String, Object), condicionalUpdate As String, nomeTabelaGravar As String, count As Integer) As Common.DbCommand
        Dim isInsert As Boolean = count <= 0
        ' Keys and values are enumerated from the same dictionary, so the column list and the
        ' value list line up in insertion order. Values are joined in as they are, so each must
        ' already be in SQL literal form.
        Dim sqlInsert As String = $"INSERT INTO {nomeTabelaGravar} ({String.Join(", ", campos.Keys.Select(Function(key) key.TrimEnd))}) VALUES ({String.Join(", ", campos.Values)})"
        ' The UPDATE also rewrites the company, key and SEQ columns with the same values they are
        ' matched on.
        Dim sqlUpdate As String = $"UPDATE {nomeTabelaGravar} SET {String.Join(", ", campos.Select(Function(c) $"{c.Key.TrimEnd} = {c.Value}"))} WHERE {condicionalUpdate} "
        ' IIf evaluates both arguments, so both statements are always built even though only one
        ' is run.
        Dim sqlFinal As Object = IIf(isInsert, sqlInsert, sqlUpdate)

        Return Variaveis.ConexaoBancoDadosFireBird.CriarComando(sqlFinal)
    End Function

    ''' <summary>
    ''' Returns Nothing when the note has no item in the view or when no product matches; otherwise
    ''' returns the matched product's CODIGONATUREZARENDIMENTO.
    ''' </summary>
    Private Function ObterCodigoNaturezaRendimentoProduto(codigoLancamento As Integer, integraProdutoReferencia As Boolean) As Integer?
        Dim comandoSQL As String

        ' The code is matched against both CD_LANCAMENTO and CD_ENTRADA. With TOP 1 and no ORDER
        ' BY, only one item is looked at, whichever the database returns first, and its product
        ' stands for the whole note.
        comandoSQL = $"SELECT TOP 1 CD_MATERIAL,CD_REFERENCIA FROM DBO.SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE CD_LANCAMENTO = {codigoLancamento} OR CD_ENTRADA = {codigoLancamento}"

        Dim produto = RepositorioBaseEmpresarial.
            ObterInstancia.
            BuscarTodosPorQuery(Of Produto)(comandoSQL).
            FirstOrDefault()

        If produto Is Nothing Then Return Nothing

        ' The product is found by reference or by code, following the same flag that decides how
        ' products are keyed elsewhere in this class.
        comandoSQL = $"SELECT CODIGONATUREZARENDIMENTO FROM PRODUTO WHERE CODIGOEMPRESA = {Variaveis.Codigo_Empresa_Mivorio_Tributario} AND {If(integraProdutoReferencia, $"REFERENPRODUTO='{produto.CD_REFERENCIA}'", $"CODIGOPRODUTO={produto.CD_MATERIAL}")}"

        ' FirstOrDefault followed by ?. turns an empty result into Nothing instead of raising an
        ' exception.
        Return Variaveis.RepositorioFirebird.
            BuscarTodosPorQuery(Of ProdutoTributario)(comandoSQL).
            FirstOrDefault()?.
            CODIGONATUREZARENDIMENTO
    End Function


End Class

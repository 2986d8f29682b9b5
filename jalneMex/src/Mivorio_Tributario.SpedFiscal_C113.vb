' Builds and runs SQL that feeds the SPED Fiscal C113 and 0450 export. Two databases are involved:
' lookups through DBOPer.ObterInstancia read notes, views and stored tributário keys, and
' statements through Variaveis.RepositorioFirebird read or write LCTOFISSAISPEDC113,
' LCTOFISENTSPEDC113 and SPEDFIS0450. Note codes and keys are placed directly into the SQL text,
' so callers must pass numeric codes. retornarSQLSpedC113 returns a dialect-specific script for
' the active database type without running it. The transaction checks let callers find out whether
' another active statement is touching the target tables before they write to them.
Imports System.Text
Imports Mivorio.Empresarial.Dominio.Entidades
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.DBO.Enumeradoes
Imports DBOPer = Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial
Imports Mivorio.Empresarial.Negocios.Fcp

Partial Public Class Mivorio_Tributario

#Region "Sped Fiscal"
#Region "C113"
#Region "Outras Saídas/Entradas - Lançamento de devolução/compra"

    ''' <summary>
    ''' Finds the stored tributário key of a purchase entry whose CD_ENTRADA is the returned-note
    ''' launch code. The IsNumeric guard keeps text out of the query: "123" becomes CD_ENTRADA =
    ''' 123, while "abc", an empty string or Nothing returns "" and the database is never queried.
    ''' </summary>
    Private Function BuscarChaveMivorioTributarioOutrasSaidas(codigoLancamentoDevolucao As String) As String
        Dim _retorno As String

        If IsNumeric(codigoLancamentoDevolucao) Then
            Dim queryLancamentoDevolucao As String

            queryLancamentoDevolucao = $"SELECT CD_CHAVE_MIVORIO_TRIBUTARIO FROM TBL_COMPRAS_NOTAFISCAL_ENTRADA with(NOLOCK) WHERE CD_ENTRADA = {codigoLancamentoDevolucao}"

            _retorno = DBOPer.ObterInstancia.BuscarPorQuery(Of String)(queryLancamentoDevolucao)
        Else
            _retorno = ""
        End If

        Return _retorno
    End Function

    ''' <summary>
    ''' Chooses the source table from the note code. A numeric CodigoNotaFaturamentoImportada is
    ''' looked up in TBL_NOTAS_FATURAMENTO by CD_LANCAMENTO; any other value, including Nothing,
    ''' makes the query use CodigoNotaEntradaImportada against the purchase entry table. Rows chosen
    ''' by MontarQueryViewExportaC113 have at least one of these two codes above zero. The _retorno
    ''' variable holds the query text, not the key.
    ''' </summary>
    Private Function ObterChaveMivorioTributarioOutrasEntradas(retornoViewExportaSpedC113 As ViewExportaSpedFiscalC113) As String
        Dim _retorno As String = ""

        If IsNumeric(retornoViewExportaSpedC113.CodigoNotaFaturamentoImportada) Then
            _retorno = $"SELECT CD_CHAVE_MIVORIO_TRIBUTARIO FROM DBO.TBL_NOTAS_FATURAMENTO with(NOLOCK) WHERE (CD_LANCAMENTO = {retornoViewExportaSpedC113.CodigoNotaFaturamentoImportada}) AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL)"
        Else
            _retorno = $"SELECT CD_CHAVE_MIVORIO_TRIBUTARIO FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA with(NOLOCK) WHERE (CD_ENTRADA = {retornoViewExportaSpedC113.CodigoNotaEntradaImportada}) AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL)"
        End If

        Return DBOPer.ObterInstancia.BuscarPorQuery(Of String)(_retorno)
    End Function

    ''' <summary>
    ''' Both branches query the purchase entry table and differ only in the code placed in
    ''' CD_ENTRADA. Unlike the incoming-note variant, this query has no NOLOCK hint, so it reads
    ''' under the database's normal locking.
    ''' </summary>
    Private Function ObterChaveMivorioTributarioOutrasSaidas(retornoViewExportaSpedC113 As ViewExportaSpedFiscalC113) As String
        Dim _retorno As String = ""

        If retornoViewExportaSpedC113.CodigoNotaEntradaImportada.HasValue Then
            _retorno = $"SELECT CD_CHAVE_MIVORIO_TRIBUTARIO FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE (CD_ENTRADA = {retornoViewExportaSpedC113.CodigoNotaEntradaImportada}) AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL)"
        Else
            _retorno = $"SELECT CD_CHAVE_MIVORIO_TRIBUTARIO FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE (CD_ENTRADA = {retornoViewExportaSpedC113.CodigoLancamentoDevolucao}) AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL)"
        End If

        Return DBOPer.ObterInstancia.BuscarPorQuery(Of String)(_retorno)
    End Function

    ''' <summary>
    ''' The aliases give each column the name of a result property. Notes without a stored
    ''' tributário key are dropped, so each returned message belongs to a note that already exists
    ''' in the tributário database.
    ''' </summary>
    Private Function MontarQueryViewExportaOutrasNotas0450(codigoNota As String) As String
        Dim sql As StringBuilder
        sql = New StringBuilder()
        sql.AppendLine("SELECT")
        sql.AppendLine("CD_FILIAL AS CodigoFilial,")
        sql.AppendLine("CD_EMPRESA AS CodigoEmpresa,")
        sql.AppendLine("DT_EMISSAO AS DataEmissao,")
        sql.AppendLine("CD_MENSAGEM AS CodigoMensagem,")
        sql.AppendLine("DS_MENSAGEM AS DescricaoMensagem,")
        sql.AppendLine("CD_SINTEGRA AS CodigoSintegra,")
        sql.AppendLine("CD_FILIAL_MIVORIO AS CodigoFilialMivorio,")
        sql.AppendLine("CD_CHAVE_MIVORIO_TRIBUTARIO AS CodigoChaveMivorioTributario,")
        sql.AppendLine("CD_NOTA AS CodigoNota")
        sql.AppendLine("FROM SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_0450")
        sql.AppendLine($"WHERE (CD_NOTA = {codigoNota})")
        sql.AppendLine("AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL)")

        Return sql.ToString()
    End Function

    ''' <summary>
    ''' Selects C113 rows for a note that is already in the tributário database, references an
    ''' imported billing or entry note, and has CD_OPERACAO 0. Outgoing rows come from
    ''' MontarQueryRetornoC113OutrasSaidas instead, which filters on CD_OPERACAO 1.
    ''' </summary>
    Private Function MontarQueryViewExportaC113(codigoLancamento As String) As String
        Dim sql As StringBuilder
        sql = New StringBuilder()
        sql.AppendLine("SELECT")
        sql.AppendLine("CD_NOTA AS CodigoNota,")
        sql.AppendLine("CD_OPERACAO AS CodigoOperacao,")
        sql.AppendLine("CD_ENTIDADE AS CodigoEntidade,")
        sql.AppendLine("CD_MODELO AS CodigoModelo,")
        sql.AppendLine("NR_SERIE_DANFE AS NumeroSerieDanfe,")
        sql.AppendLine("DT_EMISSAO AS DataEmissao,")
        sql.AppendLine("NR_DOCUMENTO AS NumeroDocumento,")
        sql.AppendLine("CD_TIPO_DEVOLUCAO AS CodigoTipoDevolucao,")
        sql.AppendLine("CD_NOTA_FATURAMENTO_IMPORTADA AS CodigoNotaFaturamentoImportada,")
        sql.AppendLine("NR_DOCUMENTO_FATURAMENTO AS NumeroDocumentoFaturamento,")
        sql.AppendLine("NR_SERIE_FATURAMENTO AS NumeroSerieFaturamento,")
        sql.AppendLine("CD_NOTA_ENTRADA_IMPORTADA AS CodigoNotaEntradaImportada,")
        sql.AppendLine("DT_EMISSAO_FATURAMENTO AS DataEmissaoFaturamento,")
        sql.AppendLine("DT_EMISSAO_COMPRA AS DataEmissaoCompra,")
        sql.AppendLine("NR_SERIE_COMPRA AS NumeroSerieCompra,")
        sql.AppendLine("NR_SUBSERIE_COMPRA AS NumeroSubSerieCompra,")
        sql.AppendLine("NR_DOCUMENTO_COMPRA AS NumeroDocumentoCompra,")
        sql.AppendLine("CD_MODELO_COMPRA AS CodigoModeloCompra,")
        sql.AppendLine("CD_MODELO_FATURAMENTO AS CodigoModeloFaturamento,")
        sql.AppendLine("CD_FILIAL_MIVORIO AS CodigoFilialMivorio,")
        sql.AppendLine("CD_CHAVE_MIVORIO_TRIBUTARIO AS CodigoChaveMivorioTributario,")
        sql.AppendLine("CD_CHAVE_MIVORIO_TRIBUTARIO_FATURAMENTO AS CodigoChaveMivorioTributarioFaturamento,")
        sql.AppendLine("CD_CHAVE_MIVORIO_TRIBUTARIO_ENTRADA AS CodigoChaveMivorioTributarioEntrada,")
        sql.AppendLine("CD_STATUS AS CodigoStatus")
        sql.AppendLine("FROM SEL_EXPORTA_SPED_FISCAL_C113")
        sql.AppendLine($"WHERE (CD_NOTA = {codigoLancamento})")
        sql.AppendLine("AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL)")
        ' The parentheses group the OR. AND binds tighter than OR, so without them any row with
        ' CD_NOTA_ENTRADA_IMPORTADA > 0 would bypass the note, key and operation filters.
        sql.AppendLine("AND (CD_NOTA_FATURAMENTO_IMPORTADA > 0")
        sql.AppendLine("OR CD_NOTA_ENTRADA_IMPORTADA > 0)")
        sql.AppendLine("AND (CD_OPERACAO = 0)")

        Return sql.ToString()
    End Function

    ''' <summary>
    ''' Reads the CD_OPERACAO 1 rows of the purchase C113 view for one note. The query groups on
    ''' every non-constant column, so repeated rows that carry the same key, entity, model, date,
    ''' document and return data come back as one row.
    ''' </summary>
    Private Function MontarQueryRetornoC113OutrasSaidas(codigoLancamento As String) As String
        Dim sql As StringBuilder
        sql = New StringBuilder()
        sql.AppendLine("SELECT")
        sql.AppendLine("CD_CHAVE_MIVORIO_TRIBUTARIO AS CodigoChaveMivorioTributario,")
        sql.AppendLine("CD_OPERACAO AS CodigoOperacao,")
        sql.AppendLine("CD_ENTIDADE AS CodigoEntidade,")
        sql.AppendLine("CD_MODELO AS CodigoModelo,")
        sql.AppendLine("DT_EMISSAO AS DataEmissao,")
        sql.AppendLine("NR_DOCUMENTO AS NumeroDocumento,")
        sql.AppendLine("CD_FILIAL_MIVORIO AS CodigoFilialMivorio,")
        sql.AppendLine("CD_LANCAMENTO_DEVOLUCAO AS CodigoLancamentoDevolucao,")
        sql.AppendLine("CD_CHAVE_MIVORIO_TRIBUTARIO_DEVOLUCAO AS CodigoChaveMivorioTributarioDevolucao,")
        ' The NULL columns give this result the same fields as the C113 view query. With both
        ' imported codes null, ObterChaveMivorioTributarioOutrasSaidas falls back to
        ' CodigoLancamentoDevolucao.
        sql.AppendLine("NULL AS NumeroSerieFaturamento,")
        sql.AppendLine("NULL AS NumeroDocumentoFaturamento,")
        sql.AppendLine("NULL AS DataEmissaoFaturamento,")
        sql.AppendLine("NULL AS CodigoNotaFaturamentoImportada,")
        sql.AppendLine("NULL AS CodigoNotaEntradaImportada")
        sql.AppendLine("FROM SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_C113_COMPRAS")
        sql.AppendLine($"WHERE  ( CD_NOTA = {codigoLancamento} )")
        sql.AppendLine("AND ( CD_OPERACAO = 1)")
        ' Every selected non-constant column must be listed here. The NULL constants need no
        ' grouping, but any new real column added to the SELECT must also be added to this list.
        sql.AppendLine("GROUP BY CD_CHAVE_MIVORIO_TRIBUTARIO,")
        sql.AppendLine("CD_OPERACAO,")
        sql.AppendLine("CD_ENTIDADE,")
        sql.AppendLine("CD_MODELO,")
        sql.AppendLine("DT_EMISSAO,")
        sql.AppendLine("NR_DOCUMENTO,")
        sql.AppendLine("CD_FILIAL_MIVORIO,")
        sql.AppendLine("CD_LANCAMENTO_DEVOLUCAO,")
        sql.AppendLine("CD_CHAVE_MIVORIO_TRIBUTARIO_DEVOLUCAO")

        Return sql.ToString()
    End Function

    ''' <summary>
    ''' Returns a script without running it. For each LCTOFISENT row of the configured company whose
    ''' CHAVELCTOFISENT equals CodigoChaveMivorioTributarioDevolucao, the script copies nine fields
    ''' into the ENT columns of the LCTOFISSAISPEDC113 rows that reference that key. The PostgreSQL
    ''' branch uses an anonymous DO block, and every other database type gets a Firebird EXECUTE
    ''' BLOCK with the same logic.
    ''' </summary>
    Public Function retornarSQLSpedC113(retornoViewExportaSpedC113 As ViewExportaSpedFiscalC113) As String
        Dim sql As New StringBuilder()
        '========================================================================================
        If Variaveis.RepositorioFirebird._tipoBanco = TipoBanco.PostgreSQL Then
            sql.AppendLine("DO $$")
            sql.AppendLine("DECLARE")
            sql.AppendLine("rec RECORD;")
            sql.AppendLine("BEGIN")
            sql.AppendLine("FOR rec IN")
            sql.AppendLine("SELECT CHAVELCTOFISENT, CODIGOPESSOA, NUMERONF, ESPECIENF, CDMODELO, SERIENF, DATALCTOFIS, VALORCONTABIL, EMITENTENF, CHAVENFEENT")
            sql.AppendLine("FROM LCTOFISENT ")
            ' The company code and the returned-note key are written into the script as literals.
            ' A null key would leave the comparison with no right-hand operand.
            sql.AppendLine($"WHERE CODIGOEMPRESA = {Variaveis.Codigo_Empresa_Mivorio_Tributario} AND CHAVELCTOFISENT = {retornoViewExportaSpedC113.CodigoChaveMivorioTributarioDevolucao}")
            sql.AppendLine("LOOP")
            sql.AppendLine("UPDATE LCTOFISSAISPEDC113")
            sql.AppendLine("SET")

            ' Each rec field fills the ENT column of the same meaning. The source is the incoming
            ' fiscal launch and the target is the outgoing C113 row.
            sql.AppendLine("CODIGOPESSOAENT = rec.CODIGOPESSOA,")
            sql.AppendLine("NUMERONFENT = rec.NUMERONF,")
            sql.AppendLine("ESPECIENFENT = rec.ESPECIENF,")
            sql.AppendLine("CDMODELOENT = rec.CDMODELO,")
            sql.AppendLine("SERIENFENT = rec.SERIENF,")
            sql.AppendLine("DATALCTOFISENT = rec.DATALCTOFIS,")
            sql.AppendLine("VALORCONTABILENT = rec.VALORCONTABIL,")
            sql.AppendLine("EMITENTENFENT = rec.EMITENTENF,")
            sql.AppendLine("CHAVENFEENT = rec.CHAVENFEENT")

            ' Only outgoing C113 rows that point at this incoming launch are updated. If no row
            ' references it, the loop runs but changes nothing.
            sql.AppendLine("WHERE CHAVELCTOFISENTREF = rec.CHAVELCTOFISENT;")
            sql.AppendLine("END LOOP;")
            sql.AppendLine("END $$;")
        Else
            sql.AppendLine("EXECUTE BLOCK")
            sql.AppendLine("AS")
            ' The variable types must be able to hold the LCTOFISENT column values that FOR SELECT
            ' places in them. A narrower VARCHAR or NUMERIC would make the block fail at run time
            ' when a value does not fit.
            sql.AppendLine("DECLARE VARIABLE PCHAVELCTOFIENT NUMERIC(10,0);")
            sql.AppendLine("DECLARE VARIABLE PCODIGOPESSOA INTEGER;")
            sql.AppendLine("DECLARE VARIABLE PNUMERONF INTEGER;")
            sql.AppendLine("DECLARE VARIABLE PESPECIENF VARCHAR(8);")
            sql.AppendLine("DECLARE VARIABLE PCDMODELO VARCHAR(2);")
            sql.AppendLine("DECLARE VARIABLE PSERIENF VARCHAR(4);")
            sql.AppendLine("DECLARE VARIABLE PDATALCTOFIS DATE;")
            sql.AppendLine("DECLARE VARIABLE PVALORCONTABIL NUMERIC(14,2);")
            sql.AppendLine("DECLARE VARIABLE PEMITENTENF CHAR(1);")
            sql.AppendLine("DECLARE VARIABLE PCHAVENFEENT VARCHAR(44);")
            sql.AppendLine("BEGIN")
            sql.AppendLine($"FOR SELECT CHAVELCTOFISENT, CODIGOPESSOA, NUMERONF, ESPECIENF, CDMODELO, SERIENF, DATALCTOFIS, VALORCONTABIL, EMITENTENF, CHAVENFEENT  FROM LCTOFISENT WHERE CODIGOEMPRESA = {Variaveis.Codigo_Empresa_Mivorio_Tributario} AND CHAVELCTOFISENT = {retornoViewExportaSpedC113.CodigoChaveMivorioTributarioDevolucao}")
            ' INTO assigns by position, so this list must stay in the same order as the SELECT
            ' columns on the line above.
            sql.AppendLine("INTO :PCHAVELCTOFIENT, :PCODIGOPESSOA, :PNUMERONF, :PESPECIENF, :PCDMODELO, :PSERIENF, :PDATALCTOFIS, :PVALORCONTABIL, :PEMITENTENF, :PCHAVENFEENT")
            sql.AppendLine("DO UPDATE LCTOFISSAISPEDC113 SET")

            sql.AppendLine("CODIGOPESSOAENT = :PCODIGOPESSOA,")
            sql.AppendLine("NUMERONFENT = :PNUMERONF,")
            sql.AppendLine("ESPECIENFENT = :PESPECIENF,")
            sql.AppendLine("CDMODELOENT = :PCDMODELO,")
            sql.AppendLine("SERIENFENT = :PSERIENF,")
            sql.AppendLine("DATALCTOFISENT = :PDATALCTOFIS,")
            sql.AppendLine("VALORCONTABILENT = :PVALORCONTABIL,")
            sql.AppendLine("EMITENTENFENT = :PEMITENTENF,")
            sql.AppendLine("CHAVENFEENT = :PCHAVENFEENT")

            ' The table name is written in front of the column so that the column of
            ' LCTOFISSAISPEDC113 is compared with the loop variable.
            sql.AppendLine("WHERE LCTOFISSAISPEDC113.CHAVELCTOFISENTREF = :PCHAVELCTOFIENT;")
            sql.AppendLine("END")
        End If

        '========================================================================================
        Return sql.ToString()
    End Function

    ''' <summary>
    ''' Copies the NF-e key of an issued note from TBL_NOTAS_EMITIDAS into CHAVENFESAI of the
    ''' outgoing C113 row whose CHAVELCTOFISSAI is the note's tributário key.
    ''' </summary>
    Private Sub PreencherChaveNotaFiscalOutrasSaidasFireBird(codigoNota As String, retornoViewExportaSpedC113 As ViewExportaSpedFiscalC113)
        Dim sql As StringBuilder
        sql = New StringBuilder()

        Dim chaveNota As String

        chaveNota = DBOPer.ObterInstancia.BuscarPorQuery(Of String)($"SELECT NR_CHAVE_NFE FROM TBL_NOTAS_EMITIDAS WHERE CD_NOTA = {codigoNota}")

        sql.AppendLine("UPDATE LCTOFISSAISPEDC113")
        ' Single quotes inside the key are doubled so that the value stays one SQL string literal.
        sql.AppendLine($"SET CHAVENFESAI = '{Replace(chaveNota, "'", "''")}'")
        sql.AppendLine($"WHERE CHAVELCTOFISSAI = {retornoViewExportaSpedC113.CodigoChaveMivorioTributario}")

        ' A failed update only shows a warning and does not rethrow, so the caller goes on with
        ' the rest of the export.
        Try
            Variaveis.RepositorioFirebird.ExecutarComando(sql.ToString())
        Catch ex As Exception
            MsgBox("Integração do registro C113 - Não foi possível preencher a chave da nota fiscal referenciada no tributário.", vbExclamation, My.Application.Info.Title)
        End Try

    End Sub

    ''' <summary>
    ''' Reports True when an active transaction has a statement that mentions either the outgoing
    ''' C113 table or SPEDFIS0450. OrElse skips the second monitoring query when the first one
    ''' already finds a match.
    ''' </summary>
    Private Function VerificarTransacoesAbertasMivorioTributario() As Boolean
        Dim retorno As Boolean

        If (VerificarTransacaoAbertaFireBird("LCTOFISSAISPEDC113") OrElse VerificarTransacaoAbertaFireBird("SPEDFIS0450")) Then
            retorno = True
        Else
            retorno = False
        End If

        Return retorno
    End Function

    ''' <summary>
    ''' Same check as VerificarTransacoesAbertasMivorioTributario, but for the incoming C113
    ''' table.
    ''' </summary>
    Private Function VerificarTransacoesAbertasMivorioTributarioOutrasEntradas() As Boolean
        Dim retorno As Boolean

        If (VerificarTransacaoAbertaFireBird("LCTOFISENTSPEDC113") OrElse VerificarTransacaoAbertaFireBird("SPEDFIS0450")) Then
            retorno = True
        Else
            retorno = False
        End If

        Return retorno
    End Function

    ''' <summary>
    ''' SELECT 1 gives a row only when the message code exists, and BuscarPorQuery turns that result
    ''' into the Boolean. Quotes in the code are doubled before it is placed in the string literal.
    ''' </summary>
    Private Function VerificarExistenciaMensagemFireBird(codigoMensagem As String) As Boolean
        Dim retorno As Boolean
        retorno = Variaveis.RepositorioFirebird.BuscarPorQuery(Of Boolean)(($"SELECT 1 FROM SPEDFIS0450 WHERE CODIGOINFCOMPL = '{Replace(codigoMensagem, "'", "''")}'"))

        Return retorno
    End Function

    ''' <summary>
    ''' Copies one message from TBL_MENSAGENS into SPEDFIS0450 under the configured company. The
    ''' method does not check whether the message is already there;
    ''' VerificarExistenciaMensagemFireBird performs that check.
    ''' </summary>
    Private Sub CadastrarNovaMensagemMivorioTributario(codigoMensagem As String)
        Dim queryMensagem As String
        Dim queryInsert As String

        queryMensagem = $"SELECT CD_MENSAGEM AS codigoMensagem, DS_MENSAGEM AS descricaoMensagem FROM TBL_MENSAGENS WHERE CD_MENSAGEM = {codigoMensagem}"

        Dim mensagemTributario As MensagemTributario = DBOPer.ObterInstancia.BuscarPorQuery(Of MensagemTributario)(queryMensagem)

        ' The message code goes in unquoted, so it must be numeric. The description has its single
        ' quotes doubled so that it stays one SQL literal.
        queryInsert = $"INSERT INTO SPEDFIS0450 (CODIGOEMPRESA, CODIGOINFCOMPL, DESCRINFCOMPL) VALUES ({Variaveis.Codigo_Empresa_Mivorio_Tributario}, {mensagemTributario.codigoMensagem}, '{Replace(mensagemTributario.descricaoMensagem, "'", "''")}')"
        Variaveis.RepositorioFirebird.ExecutarComando(queryInsert)
    End Sub
#End Region

#Region "C113 - Compras"

    ''' <summary>
    ''' Returns True only when the purchase entry exists and has an NF-e key. An entry that has a
    ''' null NR_CHAVE_NFE counts as having no key.
    ''' </summary>
    Private Function VerificarExistenciaChaveReferenciada(codigoNota As String) As Boolean
        Dim retorno As Boolean
        retorno = DBOPer.ObterInstancia.BuscarPorQuery(Of Boolean)($"SELECT 1 FROM TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_ENTRADA = {codigoNota} AND NR_CHAVE_NFE IS NOT NULL")

        Return retorno
    End Function

    ''' <summary>
    ''' The parameter has no declared type, so it is passed as Object and interpolated as text.
    ''' GROUP BY reduces rows that repeat the same return code to one row per distinct
    ''' CD_LANCAMENTO_DEVOLUCAO.
    ''' </summary>
    Private Function BuscarCodigoNotaDevolucao(codigoNota) As String
        Dim retorno As String
        retorno = DBOPer.ObterInstancia.BuscarPorQuery(Of String)($"SELECT CD_LANCAMENTO_DEVOLUCAO FROM SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_C113_COMPRAS WHERE CD_NOTA = {codigoNota} GROUP BY CD_LANCAMENTO_DEVOLUCAO")

        Return retorno
    End Function

    ''' <summary>
    ''' Same filter as VerificarExistenciaChaveReferenciada, but this method returns the NF-e key
    ''' itself instead of whether it exists.
    ''' </summary>
    Private Function BuscarChaveNotaFiscalEntrada(codigoNota As String) As String
        Dim retorno As String

        retorno = DBOPer.ObterInstancia.BuscarPorQuery(Of String)($"SELECT NR_CHAVE_NFE FROM TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_ENTRADA = {codigoNota} AND NR_CHAVE_NFE IS NOT NULL")

        Return retorno
    End Function

    ''' <summary>
    ''' Returns the StringBuilder with no WHERE clause, so the caller can append its own filter
    ''' before running the query. The aliases give each LCTOFISENTSPEDC113 column the name of a
    ''' result property.
    ''' </summary>
    Private Function MontarQueryLancamentoFiscalEntradaSpedC113() As StringBuilder
        Dim sql As New StringBuilder()

        sql.AppendLine("SELECT CODIGOEMPRESA AS CodigoEmpresa,")
        sql.AppendLine("CHAVELCTOFISENT AS ChaveLancamentoFiscalEntrada,")
        sql.AppendLine("SEQENTSPEDC113 AS CodigoSequenciaEntradaSpedC113,")
        sql.AppendLine("CODIGOESTAB AS CodigoEstabelecimento,")
        sql.AppendLine("DATALCTOFIS AS DataLancamentoFiscal,")
        sql.AppendLine("INDOPER AS Indoper,")
        sql.AppendLine("CHAVELCTOFISENTREF AS ChaveLancamentoFiscalEntradaReferenciada,")
        sql.AppendLine("CODIGOPESSOAENT AS CodigoPessoaEntrada,")
        sql.AppendLine("CDMODELOENT AS CodigoModeloEntrada,")
        sql.AppendLine("NUMERONFENT AS NumeroNotaFiscalEntrada,")
        sql.AppendLine("ESPECIENFENT AS EspecieNotaFiscalEntrada,")
        sql.AppendLine("SERIENFENT AS SerieNotaFiscalEntrada,")
        sql.AppendLine("SUBSERIEENT AS SubSerieNotaFiscalEntrada,")
        sql.AppendLine("DATALCTOFISENT AS DataLancamentoFiscalEntrada,")
        sql.AppendLine("VALORCONTABILENT AS ValorContabilEntrada,")
        sql.AppendLine("EMITENTENFENT AS EmitenteNotaFiscalEntrada,")
        sql.AppendLine("CHAVELCTOFISSAIREF AS ChaveLancamentoFiscalSaidaReferencia,")
        sql.AppendLine("CHAVENFEENT AS ChaveNotaFiscalEntrada,")
        sql.AppendLine("CODIGOPESSOASAI AS CodigoPessoaSaida,")
        sql.AppendLine("NUMERONFSAI AS NumeroNotaFiscalSaida,")
        sql.AppendLine("ESPECIENFSAI AS EspecieNotaFiscalSaida,")
        sql.AppendLine("CDMODELOSAI AS CodigoModeloSaida,")
        sql.AppendLine("SERIENFSAI AS SerieNotaFiscalSaida,")
        sql.AppendLine("SUBSERIESAI AS SubSerieNotaFiscalSaida,")
        sql.AppendLine("DATALCTOFISSAI AS DataLancamentoFiscalSaida,")
        sql.AppendLine("VALORCONTABILSAI AS ValorContabilSaida,")
        sql.AppendLine("EMITENTENFSAI AS EmitenteNotaFiscalSaida,")
        sql.AppendLine("CODIGOINFCOMPL AS CodigoInformacaoComplementar,")
        sql.AppendLine("COMPLINFCOMPL AS ComplementoInformacaoComplementar,")
        sql.AppendLine("CHAVENFESAI AS ChaveNotaFiscalSaida")

        sql.AppendLine("FROM LCTOFISENTSPEDC113")

        Return sql
    End Function

    ''' <summary>
    ''' Outgoing counterpart of MontarQueryLancamentoFiscalEntradaSpedC113. It reads
    ''' LCTOFISSAISPEDC113 with the same open-ended shape and uses the SAI columns as the main side.
    ''' </summary>
    Private Function MontarQueryLancamentoFiscalSaidaSpedC113() As StringBuilder
        Dim sql As StringBuilder
        sql = New StringBuilder()

        sql.AppendLine("SELECT CODIGOEMPRESA AS CodigoEmpresa,")
        sql.AppendLine("CHAVELCTOFISSAI AS ChaveLancamentoFiscalSaida,")
        sql.AppendLine("SEQSAISPEDC113 AS CodigoSequenciaSaidaSpedC113,")
        sql.AppendLine("CODIGOESTAB AS CodigoEstabelecimento,")
        sql.AppendLine("DATALCTOFIS AS DataLancamentoFiscal,")
        sql.AppendLine("INDOPER AS Indoper,")
        sql.AppendLine("CHAVELCTOFISSAIREF AS ChaveLancamentoFiscalSaidaReferenciada,")
        sql.AppendLine("CODIGOPESSOASAI AS CodigoPessoaSaida,")
        sql.AppendLine("CDMODELOSAI AS CodigoModeloSaida,")
        sql.AppendLine("NUMERONFSAI AS NumeroNotaFiscalSaida,")
        sql.AppendLine("ESPECIENFSAI AS EspecieNotaFiscalSaida,")

        sql.AppendLine("SERIENFSAI AS SerieNotaFiscalSaida,")
        sql.AppendLine("SUBSERIESAI AS SubSerieNotaFiscalSaida,")
        sql.AppendLine("DATALCTOFISSAI AS DataLancamentoFiscalSaida,")
        sql.AppendLine("VALORCONTABILSAI AS ValorContabilSaida,")
        sql.AppendLine("EMITENTENFSAI AS EmitenteNotaFiscalSaida,")
        sql.AppendLine("CHAVELCTOFISENTREF AS ChaveLancamentoFiscalEntradaReferencia,")
        sql.AppendLine("CHAVENFESAI AS ChaveNotaFiscalSaida,")
        sql.AppendLine("CODIGOPESSOAENT AS CodigoPessoaEntrada,")
        sql.AppendLine("NUMERONFENT AS NumeroNotaFiscalEntrada,")
        sql.AppendLine("ESPECIENFENT AS EspecieNotaFiscalEntrada,")
        sql.AppendLine("SERIENFENT AS SerieNotaFiscalEntrada,")
        sql.AppendLine("CDMODELOENT AS CodigoModeloEntrada,")
        sql.AppendLine("SUBSERIEENT AS SubSerieNotaFiscalEntrada,")
        sql.AppendLine("DATALCTOFISENT AS DataLancamentoFiscalEntrada,")
        sql.AppendLine("VALORCONTABILENT AS ValorContabilEntrada,")
        sql.AppendLine("CODIGOINFCOMPL AS CodigoInformacaoComplementar,")
        sql.AppendLine("EMITENTENFENT AS EmitenteNotaFiscalEntrada,")
        sql.AppendLine("COMPLINFCOMPL AS ComplementoInformacaoComplementar,")
        sql.AppendLine("CHAVENFEENT AS ChaveNotaFiscalEntrada")

        sql.AppendLine("FROM LCTOFISSAISPEDC113")

        Return sql
    End Function

    ''' <summary>
    ''' Looks in Firebird's monitoring tables for a statement that belongs to a transaction in state
    ''' 1 and whose SQL text contains the table name. The LIKE test matches any part of the text, so
    ''' a name that appears inside a longer word also counts as a match.
    ''' </summary>
    Private Function VerificarTransacaoAbertaFireBird(nomeTabela As String) As Boolean
        Dim sql As StringBuilder
        sql = New StringBuilder()
        sql.AppendLine("SELECT 1 FROM MON$TRANSACTIONS TRANS")
        sql.AppendLine("JOIN MON$STATEMENTS STAT")
        sql.AppendLine("ON TRANS.MON$TRANSACTION_ID = STAT.MON$TRANSACTION_ID")
        sql.AppendLine("WHERE TRANS.MON$STATE = 1")
        sql.AppendLine($"AND (STAT.MON$SQL_TEXT LIKE '%{nomeTabela}%'")
        ' The monitoring query's own text contains the table name, so it would always match
        ' itself. Excluding text that mentions MON$TRANSACTIONS prevents that.
        sql.AppendLine("AND STAT.MON$SQL_TEXT NOT LIKE '%MON$TRANSACTIONS%')")

        Dim retorno As Boolean
        retorno = Variaveis.RepositorioFirebird.BuscarPorQuery(Of Boolean)(sql.ToString)

        Return retorno
    End Function
#End Region
#End Region
#End Region

    ''' <summary>
    ''' Reads the material and CME codes of one item and passes them, with Variaveis.Codigo_Filial,
    ''' to _fcpServico for the FCP percentage. The table and identifier column are placed into the
    ''' SQL as given. For example, a table T, a column C, launch 10 and item 2 produce WHERE C = 10
    ''' AND CD_ITEM = 2.
    ''' </summary>
    Private Function CalcularPercentualFcp(tabela As String, campoIdentificador As String, codigoLancamento As Integer, codigoItem As Integer) As Decimal
        Dim itemRetorno As Object
        itemRetorno = DBOPer.ObterInstancia.BuscarPorQuery(Of Object)($"SELECT CD_MATERIAL AS CodigoMaterial, CD_CME AS CodigoNatureza FROM {tabela} WHERE {campoIdentificador} = {codigoLancamento} AND CD_ITEM = {codigoItem}")

        ' The result is read late-bound as Object. The ?. operators pass Nothing for both codes
        ' when no row is found, instead of throwing.
        Return _fcpServico.CalcularPercentualFcp(itemRetorno?.CodigoMaterial, itemRetorno?.CodigoNatureza, Variaveis.Codigo_Filial)
    End Function
End Class

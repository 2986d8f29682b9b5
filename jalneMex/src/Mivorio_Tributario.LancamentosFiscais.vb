Imports Mivorio.Empresarial.DBO
Imports System.Data.Common
Imports ADODB

Partial Public Class Mivorio_Tributario

#Region "Lançamentos Fiscais de Saída e Entrada (vendas, compras, outras entradas, CT-e, cupom fiscal)"

    ''' <summary>
    ''' Exports one sales invoice (TBL_NOTAS_FATURAMENTO) to the tax tables: the LCTOFISSAI header,
    ''' its totals per CFOP and rate in LCTOFISSAICFOP, its tax-substitution items and the SPED
    ''' observations, then keeps the header key on the invoice. Its services (a CFOP of no ICMS, as its NF-e gives
    ''' them) add to the CFOP rows, so that the rows add up to the header's total.
    ''' </summary>
    Public Sub LctoFisSai_Faturamento(ByVal Cd_Lancamento As Integer, ByVal X_Exportacao_Unica As Boolean, ByVal X_Integracao_WebService As Boolean)
        Dim chave = ExportarLancamentoFiscal(Cd_Lancamento, True, "QEMP_SAI_NFV_", "DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO", "DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CFOP",
                                             "UPDATE DBO.TBL_NOTAS_FATURAMENTO SET CD_CHAVE_MIVORIO_TRIBUTARIO = ?, CD_STATUS_INTEGRACAO_MIVORIO = 2 WHERE CD_LANCAMENTO = ?", Not X_Integracao_WebService, 4,
                                             "DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CFOP_SERVICOS")
        If chave Is Nothing Then Exit Sub
        LctoFisSai_Faturamento_SubstituicaoTributaria(Cd_Lancamento, chave)
        LctoFisSai_Faturamento_Observacoes(Cd_Lancamento, chave(0), chave(1), X_Exportacao_Unica, X_Integracao_WebService)
    End Sub

    ''' <summary>
    ''' With the company's X_WEBSERVICE_SAIDA_ST on, the invoice's items under tax substitution to
    ''' LCTOFISSAISUBTRIBUT, as the other notes' export writes them: one row per item, found again by
    ''' the header key and the item, with its complement's fiscal operation (which OPERACAOFIS must
    ''' hold) and the header's state. An error is written to the export log.
    ''' </summary>
    Private Sub LctoFisSai_Faturamento_SubstituicaoTributaria(ByVal Cd_Lancamento As Integer, ByVal chave() As String)
        Try
            Dim configuracao = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Object)("SELECT X_WEBSERVICE_SAIDA_PRODUTO_REFERENCIA FROM DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE CD_EMPRESA = ? AND X_WEBSERVICE_SAIDA_ST", CInt(Codigo_Empresa))
            If configuracao Is Nothing Then Exit Sub
            AtualizarStatusProcessamento("Aguarde... Gerando Detalhamento Susb. Tributária ")
            Dim colunas = {"CODIGOEMPRESA", "CHAVELCTOFISSAI", "SEQ", "CODIGOESTAB", "DATALCTOFIS", "VALORDESPESA", "CODIGOANTECIPACAO", "CODIGOCFOP", "ALIQIMPOSTOCFOP", "CODIGOOPERACAOFIS",
                           "BASECALCULOSUBTRIBUT", "VALORSUBTRIBUT", "BASECALCICMSPROP", "VALORICMSPROP", "SIGLAESTADO", "CODIGOOBS", "COMPLOBS", "CODIGOPRODUTO", "VALORSTRETIDOANT",
                           "BCSTRETIDOANT", "ALIQICMSSUPORT", "ALIQICMSEFETIVO", "REDUCAOBCICMSEFETIVO", "VALORICMSEFETIVO", "BCICMSEFETIVO"}
            For Each item In RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)("SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_SUBSTITUICAO_TRIBUTARIA WHERE CD_LANCAMENTO = ? ORDER BY CD_ITEM", Cd_Lancamento)
                Dim existente = LerTabelaTributaria("LCTOFISSAISUBTRIBUT", "SELECT * FROM LCTOFISSAISUBTRIBUT WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CHAVELCTOFISSAI = @CHAVELCTOFISSAI AND SEQ = @SEQ",
                                                    "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, "@CHAVELCTOFISSAI", chave(0), "@SEQ", item.CD_ITEM)
                Dim sql = If(existente.Rows.Count = 0,
                             String.Format("INSERT INTO LCTOFISSAISUBTRIBUT ({0}) VALUES (@{1})", String.Join(", ", colunas), String.Join(", @", colunas)),
                             String.Format("UPDATE LCTOFISSAISUBTRIBUT SET {0} WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CHAVELCTOFISSAI = @CHAVELCTOFISSAI AND SEQ = @SEQ", String.Join(", ", colunas.Select(Function(c) c & " = @" & c))))
                Dim valores As Object() = {Codigo_Empresa_Mivorio_Tributario, chave(0), item.CD_ITEM, item.CD_FILIAL_MIVORIO, chave(1), item.VL_DESPESAS_ACESSORIAS, item.CD_ANTECIPACAO,
                                           Replace(Replace(Convert.ToString(item.DS_CFOP), ".", ""), " ", ""), item.AL_ICMS, ObterVerificarOperacaoFiscalCadastrada(Cd_Lancamento, CLng(If(item.CD_OPERACAO_FISCAL, 0))),
                                           item.VL_BASE_ICMS_SUBST, item.VL_ICMS_SUBST, 0, 0, chave(2), Nothing, Nothing,
                                           If(CBool(If(configuracao.X_WEBSERVICE_SAIDA_PRODUTO_REFERENCIA, False)), Get_Codigo_Produto_Firebird(item.CD_REFERENCIA), item.CD_MATERIAL),
                                           item.VL_ICMS_SUBST_RETIDO, item.VL_BASE_ICMS_SUBST_RETIDO, item.PR_ST, 0, item.NR_PERCENTUAL_RED_ICMS, 0, 0}
                Dim comando = ConexaoBancoDadosFireBird.CriarComando(sql)
                For i As Integer = 0 To colunas.Length - 1
                    ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@" & colunas(i), valores(i), existente)
                Next
                ConexaoBancoDadosFireBird.ExecutarComando(comando)
            Next
        Catch e As Exception
            Call Gravar_Log_Exportacao(False, Ds_Nome_Arquivo_Log, frm_Integracao_Mivorio_Tributario.TreeView, e.Message, "LCTOFISSAISUBTRIBUT QEMP_SAI_NFV_" & Cd_Lancamento,
                                       "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & Now.ToString, False)
        End Try
    End Sub

    ''' <summary>Exports one purchase invoice (TBL_COMPRAS_NOTAFISCAL_ENTRADA) to LCTOFISENT and LCTOFISENTCFOP, then its observations.</summary>
    Public Sub LctoFisEnt_Compras(ByVal Cd_Entrada As Integer, ByVal X_Exportacao_Unica As Boolean, ByVal X_Integracao_WebService As Boolean)
        Dim chave = ExportarLancamentoFiscal(Cd_Entrada, False, "QEMP_ENT_NFE_", "DBO.SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA", "DBO.SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_CFOP",
                                             "UPDATE DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA SET CD_CHAVE_MIVORIO_TRIBUTARIO = ?, CD_STATUS_INTEGRACAO_MIVORIO = 2 WHERE CD_ENTRADA = ?", Not X_Integracao_WebService, 4)
        If chave Is Nothing Then Exit Sub
        LctoFisEnt_Compras_Observacoes(Cd_Entrada, chave(0), chave(1), X_Exportacao_Unica, X_Integracao_WebService)
    End Sub

    ''' <summary>Exports one incoming other note (TBL_NOTAS_EMITIDAS) to LCTOFISENT and LCTOFISENTCFOP, its observations and the note it references.</summary>
    Public Sub LctoFisEnt_Outras_Notas_Entradas(ByVal Cd_Nota As Integer, ByVal X_Exportacao_Unica As Boolean, ByVal X_Integracao_WebService As Boolean)
        Dim chave = ExportarLancamentoFiscal(Cd_Nota, False, "QEMP_ENT_OUT_", "DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ENTRADA", "DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ENTRADA_CFOP",
                                             "UPDATE DBO.TBL_NOTAS_EMITIDAS SET CD_CHAVE_MIVORIO_TRIBUTARIO = ?, CD_STATUS_INTEGRACAO_MIVORIO = 2 WHERE CD_NOTA = ?", Not X_Integracao_WebService, 4)
        If chave Is Nothing Then Exit Sub
        LctoFisEnt_Outras_Notas_Entradas_Observacoes(Cd_Nota, chave(0), chave(1), X_Exportacao_Unica, X_Integracao_WebService)
        InserirNotaReferenciadaOutrasEntradas(CStr(Cd_Nota))
    End Sub

    ''' <summary>Exports one freight bill (CT-e, TBL_TRANSPORTES_CONHECIMENTO_FRETE) to LCTOFISSAI and LCTOFISSAICFOP.</summary>
    Public Sub LctoFisSai_Conhecimento_Frete(ByVal Cd_Conhecimento As Integer, ByVal X_Exportacao_Unica As Boolean, ByVal X_Integracao_WebService As Boolean)
        ExportarLancamentoFiscal(Cd_Conhecimento, True, "QEMP_SAI_CTE_", "DBO.SEL_EXPORTAR_MIVORIO_CONHECIMENTO_FRETE", "DBO.SEL_EXPORTAR_MIVORIO_CONHECIMENTO_FRETE_CFOP",
                                 "UPDATE DBO.TBL_TRANSPORTES_CONHECIMENTO_FRETE SET CD_CHAVE_MIVORIO_TRIBUTARIO = ? WHERE CD_CONHECIMENTO = ?", Not X_Integracao_WebService)
    End Sub

    ''' <summary>
    ''' A fiscal coupon of the PDV, or with X_Agrupado the coupons of one Z reduction, exported as
    ''' LctoFisSai_NFCe does it (the same export under the screen's other name).
    ''' </summary>
    Public Sub LctoFisSai_CupomFiscal(ByVal Cd_Lancamento As Integer, ByVal X_Exportacao_Unica As Boolean, ByVal X_Agrupado As Boolean,
                                      ByVal Cod_Entidade As String, ByVal X_Integracao_WebService As Boolean, ByVal Cd_Status As String)
        LctoFisSai_NFCe(Cd_Lancamento, X_Exportacao_Unica, X_Agrupado, Cod_Entidade, X_Integracao_WebService)
    End Sub

    ''' <summary>
    ''' Writes the header of one document to LCTOFISSAI (saida) or LCTOFISENT and its totals per CFOP
    ''' and ICMS rate to the table's CFOP rows, both found again by company and origin key (prefix and
    ''' code), so a second export updates them. Returns the header key and the document date (as the
    ''' observations take them) and the participant's state, or Nothing when the company has no export configuration or the
    ''' header view has no row. An error is written to the export log. A document of statusCancelado (a billing note's, purchase's or entry other note's 4)
    ''' goes as the other notes' export sends a cancelled one: its amounts zeroed, situation 2 and CANCELADA 1.
    ''' The view of its services, if given, adds their values at no ICMS to the rows of their CFOPs (a row of the same CFOP and rate sums both).
    ''' </summary>
    Private Function ExportarLancamentoFiscal(ByVal Cd_Lancamento As Integer, ByVal saida As Boolean, ByVal prefixoChave As String, ByVal viewCabecalho As String,
                                              ByVal viewCfop As String, ByVal sqlGravarChave As String, Optional ByVal registrarParticipante As Boolean = False,
                                              Optional ByVal statusCancelado As Integer = -1, Optional ByVal viewCfopServicos As String = Nothing) As String()
        Dim tabela As String = If(saida, "LCTOFISSAI", "LCTOFISENT")
        Dim colunaChave As String = "CHAVE" & tabela
        Call Libera_Memoria()
        t_inicioArquivo = Now

        Try
            Dim configuracao = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Object)("SELECT CD_EMPRESA FROM DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE CD_EMPRESA = ?", CInt(Codigo_Empresa))
            If configuracao Is Nothing Then
                MsgBox("Nenhuma Configuração de Exportação Localizada!" & vbNewLine &
                       "Verifique As Configurações de Exportação da Empresa Atual" & vbNewLine &
                       "[Menu / Gerenciador Empresa / Configuração Exportação Contábil].", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Return Nothing
            End If

            AtualizarStatusProcessamento("Aguarde... Gerando Cabeçalho do Lançamento.")
            Dim cabecalho = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Object)(String.Format("SELECT * FROM {0} WHERE CD_LANCAMENTO = ?", viewCabecalho), Cd_Lancamento)
            If cabecalho Is Nothing Then Return Nothing
            Dim cancelada As Boolean = cabecalho.CD_STATUS = statusCancelado
            ' The document's participant (its view's CD_ENTIDADE_PARTICIPANTE: customer, supplier or service
            ' taker) is written to PESSOA first, so the header finds its own person (the lookup answers 1 for one it lacks).
            If registrarParticipante AndAlso cabecalho.CD_ENTIDADE_PARTICIPANTE IsNot Nothing Then CadastrarPessoaTributario(cabecalho.CD_ENTIDADE_PARTICIPANTE, Convert.ToString(cabecalho.NR_CPFCNPJ))

            Dim chaveOrigem As String = prefixoChave & Cd_Lancamento
            Dim dataLancamento As String = Format(CDate(cabecalho.DT_EMISSAO), "dd-MM-yyyy")
            Dim existente = LerTabelaTributaria(tabela, "SELECT * FROM " & tabela & " WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CHAVEORIGEM = @CHAVEORIGEM",
                                                "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, "@CHAVEORIGEM", chaveOrigem)
            Dim chave As Long
            Dim sql As String
            Dim colunas = {"CODIGOESTAB", "CODIGOPESSOA", "NUMERONF", "ESPECIENF", "SERIENF", "DATALCTOFIS", "VALORCONTABIL", "CODIGOUSUARIO", "DATAHORALCTOFIS", "ORIGEMDADO", "CDMODELO"}
            If saida Then colunas = colunas.Concat({"CODIGOTIPODCTOSINTEGRA", "CHAVENFESAI"}).ToArray()
            If statusCancelado >= 0 Then colunas = colunas.Concat({"CDSITUACAO", "CANCELADA"}).ToArray()
            If existente.Rows.Count = 0 Then
                chave = CLng(If(saida, Get_Max_Lcto_Fis_Sai_Firebird(Codigo_Empresa_Mivorio_Tributario), Get_Max_Lcto_Fis_Ent_Firebird(Codigo_Empresa_Mivorio_Tributario)))
                sql = String.Format("INSERT INTO {0} (CODIGOEMPRESA, {1}, CHAVEORIGEM, {2}) VALUES (@CODIGOEMPRESA, @{1}, @CHAVEORIGEM, @{3})",
                                    tabela, colunaChave, String.Join(", ", colunas), String.Join(", @", colunas))
            Else
                chave = CLng(existente.Rows(0)(colunaChave))
                sql = String.Format("UPDATE {0} SET {1} WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND {2} = @{2} AND CHAVEORIGEM = @CHAVEORIGEM",
                                    tabela, String.Join(", ", colunas.Select(Function(c) c & " = @" & c)), colunaChave)
            End If

            Dim comando = ConexaoBancoDadosFireBird.CriarComando(sql)
            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, existente)
            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@" & colunaChave, chave, existente)
            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CHAVEORIGEM", chaveOrigem, existente)
            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOESTAB", cabecalho.CD_FILIAL_MIVORIO, existente)
            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOPESSOA", Get_Pessoa_Firebird(cabecalho.NR_CPFCNPJ, cabecalho.NR_SEQUENCIAL, cabecalho.CD_PAIS_BACEN, cabecalho.DS_UF, cabecalho.X_PRODUTOR_RURAL), existente)
            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@NUMERONF", cabecalho.NR_DOCUMENTO, existente)
            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ESPECIENF", If(Convert.ToString(cabecalho.DS_ESPECIE_NF) = "NF/NFE", "NF", cabecalho.DS_ESPECIE_NF), existente)
            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@SERIENF", cabecalho.DS_SERIE, existente)
            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@DATALCTOFIS", dataLancamento, existente)
            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALORCONTABIL", If(cancelada, 0D, cabecalho.VL_TOTAL), existente)
            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOUSUARIO", Codigo_Usuario, existente)
            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@DATAHORALCTOFIS", Now, existente)
            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ORIGEMDADO", 3, existente)
            ' The document's model goes with it (the other notes' export's rule: model 60 is sent as 2D).
            ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CDMODELO", If(Convert.ToString(cabecalho.CD_SINTEGRA) = "60", "2D", cabecalho.CD_SINTEGRA), existente)
            If saida Then ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOTIPODCTOSINTEGRA", cabecalho.CD_SINTEGRA, existente)
            ' The note's or CT-e's access key, as the NFC-e and SAT exports write theirs.
            If saida Then ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CHAVENFESAI", If(Convert.ToString(cabecalho.NR_CHAVE_NFE) = "", CObj(DBNull.Value), Left(Convert.ToString(cabecalho.NR_CHAVE_NFE), 44)), existente)
            If statusCancelado >= 0 Then ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CDSITUACAO", If(cancelada, "2", "0"), existente)
            If statusCancelado >= 0 Then ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CANCELADA", If(cancelada, "1", "0"), existente)
            ConexaoBancoDadosFireBird.ExecutarComando(comando)

            AtualizarStatusProcessamento("Aguarde... Gerando Totais por Natureza - CFOP.")
            Dim tabelaCfop As String = tabela & "CFOP"
            Dim totais = If(viewCfopServicos Is Nothing, RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(String.Format("SELECT * FROM {0} WHERE CD_LANCAMENTO = ? ORDER BY DS_CFOP", viewCfop), Cd_Lancamento),
                RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(String.Format("SELECT REPLACE(DS_CFOP, '.', '') AS DS_CFOP, AL_ICMS, SUM(VL_CONTABIL) AS VL_CONTABIL, SUM(VL_BASE_ICMS) AS VL_BASE_ICMS, SUM(VL_ICMS) AS VL_ICMS " &
                "FROM (SELECT DS_CFOP, AL_ICMS, VL_CONTABIL, VL_BASE_ICMS, VL_ICMS FROM {0} WHERE CD_LANCAMENTO = ? UNION ALL SELECT DS_CFOP, 0, VL_CONTABIL, VL_BASE_ICMS, 0 FROM {1} WHERE CD_LANCAMENTO = ?) t " &
                "GROUP BY REPLACE(DS_CFOP, '.', ''), AL_ICMS ORDER BY 1", viewCfop, viewCfopServicos), Cd_Lancamento, Cd_Lancamento))
            For Each total In totais
                Dim cfop As String = Replace(Replace(Convert.ToString(total.DS_CFOP), ".", ""), " ", "")
                Dim existenteCfop = LerTabelaTributaria(tabelaCfop, "SELECT * FROM " & tabelaCfop & " WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND " & colunaChave & " = @CHAVE AND CODIGOCFOP = @CODIGOCFOP AND ALIQIMPOSTO = @ALIQIMPOSTO",
                                                        "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, "@CHAVE", chave, "@CODIGOCFOP", cfop, "@ALIQIMPOSTO", total.AL_ICMS)
                Dim colunasCfop = {"DATALCTOFIS", "CODIGOESTAB", "VALORCONTABILIMPOSTO", "BASECALCULOIMPOSTO", "VALORIMPOSTO", "ISENTASIMPOSTO", "OUTRASIMPOSTO"}
                If existenteCfop.Rows.Count = 0 Then
                    sql = String.Format("INSERT INTO {0} (CODIGOEMPRESA, {1}, CODIGOCFOP, ALIQIMPOSTO, {2}) VALUES (@CODIGOEMPRESA, @{1}, @CODIGOCFOP, @ALIQIMPOSTO, @{3})",
                                        tabelaCfop, colunaChave, String.Join(", ", colunasCfop), String.Join(", @", colunasCfop))
                Else
                    sql = String.Format("UPDATE {0} SET {1} WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND {2} = @{2} AND CODIGOCFOP = @CODIGOCFOP AND ALIQIMPOSTO = @ALIQIMPOSTO",
                                        tabelaCfop, String.Join(", ", colunasCfop.Select(Function(c) c & " = @" & c)), colunaChave)
                End If
                ' Without ICMS the part of the value outside the base is exempt; with it, "other".
                Dim foraBase As Decimal = If(cancelada, 0D, CDec(total.VL_CONTABIL) - CDec(total.VL_BASE_ICMS))
                comando = ConexaoBancoDadosFireBird.CriarComando(sql)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, existenteCfop)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@" & colunaChave, chave, existenteCfop)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOCFOP", cfop, existenteCfop)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ALIQIMPOSTO", total.AL_ICMS, existenteCfop)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@DATALCTOFIS", dataLancamento, existenteCfop)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOESTAB", cabecalho.CD_FILIAL_MIVORIO, existenteCfop)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALORCONTABILIMPOSTO", If(cancelada, 0D, total.VL_CONTABIL), existenteCfop)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@BASECALCULOIMPOSTO", If(cancelada, 0D, total.VL_BASE_ICMS), existenteCfop)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@VALORIMPOSTO", If(cancelada, 0D, total.VL_ICMS), existenteCfop)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@ISENTASIMPOSTO", If(CDec(total.VL_ICMS) = 0, foraBase, 0D), existenteCfop)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@OUTRASIMPOSTO", If(CDec(total.VL_ICMS) = 0, 0D, foraBase), existenteCfop)
                ConexaoBancoDadosFireBird.ExecutarComando(comando)
            Next

            AtualizarStatusProcessamento("Aguarde... Gravando Chave")
            RepositorioBaseEmpresarial.ObterInstancia.ExecutarComando(sqlGravarChave, CStr(chave), Cd_Lancamento)
            AtualizarStatusProcessamento("Pronto.")
            Return {CStr(chave), dataLancamento, Convert.ToString(cabecalho.DS_UF)}

        Catch e As Exception
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            Call Gravar_Log_Exportacao(False, Ds_Nome_Arquivo_Log, frm_Integracao_Mivorio_Tributario.TreeView, e.Message, tabela & " " & prefixoChave & Cd_Lancamento,
                                       "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>The rows of a tax table that the query (with its @ parameters, given as name/value pairs) selects, with the table's column types.</summary>
    Private Function LerTabelaTributaria(ByVal tabela As String, ByVal sql As String, ByVal ParamArray parametros() As Object) As DataTable
        Dim adaptador As DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(sql)
        For i As Integer = 0 To parametros.Length - 1 Step 2
            ConexaoBancoDadosFireBird.AdicionarParametro(adaptador.SelectCommand, CStr(parametros(i)), parametros(i + 1), Nothing)
        Next
        Dim dados As New DataSet
        adaptador.FillSchema(dados, SchemaType.Source, tabela)
        adaptador.Fill(dados, tabela)
        Return dados.Tables(tabela)
    End Function

#End Region

End Class

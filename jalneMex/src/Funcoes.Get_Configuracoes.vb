' Loads branch- and company-scoped configuration rows into DataSets and supplies small string
' helpers. Each loader follows the same order: set the st_Status text on frm_Principal and pump
' messages, build a SELECT filtered by Codigo_Filial and/or Codigo_Empresa, fill a named DataSet
' table, then set the status back to "Pronto.". Most loaders fill through an OleDbDataAdapter that
' reuses CnBanco's connection string, while the company and branch loaders import an ADODB
' Recordset opened on CnBanco. On an exception a loader reports through Trata_Erros and still
' returns its DataSet. The other helpers reformat dates, compute MD5 hex digests and prepare
' search text and LIKE filters.
Imports System.Data.OleDb

Partial Public Module Funcoes

    ''' <summary>
    ''' Returns one table, SEL_CONFIGURACOES_PEDIDOS, holding X_GERAR_REQUISICAO_IMPORTAR_COTEPE for
    ''' the current branch and company; callers look the table up by that name.
    ''' </summary>
    Public Function Get_Configuracoes_Pedidos() As DataSet

        ' Created before the Try so the Catch can return it, which means callers never receive
        ' Nothing from this method, only a DataSet that may have no tables.
        Dim Ds As New DataSet

        Try

            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações dos Pedidos."
            ' DoEvents lets the new status text repaint before the blocking query; it also
            ' processes other pending UI messages, so user input can be handled while this call is
            ' still running.
            Application.DoEvents()

            Dim Sql As String = ""

            ' Codigo_Filial and Codigo_Empresa are concatenated straight into the SQL text, so
            ' their string forms must be valid SQL literals for the query to run.
            Sql = "SELECT X_GERAR_REQUISICAO_IMPORTAR_COTEPE FROM DBO.SEL_CONFIGURACOES_PEDIDOS " &
                  "WHERE CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa

            Loading_Inicia()

            ' The adapter gets only the connection string taken from CnBanco, so it opens and
            ' closes its own OleDb connection around Fill; if CnBanco is not an ADODB.Connection
            ' the cast throws and the Catch returns an empty DataSet.
            Dim Da As New OleDbDataAdapter(Sql, CType(CnBanco, ADODB.Connection).ConnectionString)
            ' Fill creates the named table on first use; a query matching zero rows still yields
            ' the table with its columns and no rows.
            Da.Fill(Ds, "SEL_CONFIGURACOES_PEDIDOS")

            Loading_Fim()

            Sql = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

            Return Ds

        Catch Ex As Exception
            ' The report carries the exception text plus the current method name, identifying
            ' which loader failed; the empty second argument contrasts with Get_Texto_Pesquisa,
            ' which passes a form name.
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            ' If Fill itself threw, the DataSet has no tables, so callers indexing Tables by name
            ' must allow for that.
            Return Ds
        End Try

    End Function

    ''' <summary>
    ''' Same flow as Get_Configuracoes_Pedidos, returning NR_GERAR_PRODUTOS_FICHA_TECNICA in a table
    ''' named SEL_CONFIGURACOES_REQUISICAO.
    ''' </summary>
    Public Function Get_Configuracoes_Requisicao() As DataSet

        Dim Ds As New DataSet

        Try

            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações de Requisições."
            Application.DoEvents()

            Dim Sql As String = ""

            Sql = "SELECT NR_GERAR_PRODUTOS_FICHA_TECNICA FROM DBO.SEL_CONFIGURACOES_REQUISICAO " &
                  "WHERE CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa

            Loading_Inicia()

            Dim Da As New OleDbDataAdapter(Sql, CType(CnBanco, ADODB.Connection).ConnectionString)
            Da.Fill(Ds, "SEL_CONFIGURACOES_REQUISICAO")

            Loading_Fim()

            Sql = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

            Return Ds

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Return Ds
        End Try

    End Function
    ''' <summary>
    ''' Same flow, but the rows come from SEL_FINANCEIRO_CONFIGURACOES while the DataSet table is
    ''' named SEL_CONFIGURACOES_PADRAO_SISTEMA, so callers must look it up under that name.
    ''' </summary>
    Public Function Get_Configuracoes_Financeiras() As DataSet

        Dim Ds As New DataSet

        Try

            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações Financeiras."
            Application.DoEvents()

            Dim Sql As String = ""

            ' The two ISNULL columns default to '1' for the _CR classification and '2' for the _CP
            ' classification when unset, so those two never arrive as DBNull; the other columns
            ' get no such default.
            Sql = "SELECT X_GERAR_BOLETOS_SALDO_ZERO, X_DEDUZIR_DESCONTO_CUSTO_CR, X_DEDUZIR_DESCONTO_CUSTO_CP, " &
                  "X_LANCAR_JUROS_DIFERENCA_TITULO_AGRUPADO_ORIGEM, X_EXIBIR_CHEQUES_RECEBIDOS_CONCILIACAO, " &
                  "CD_FILIAL, CD_EMPRESA, CD_CONTA_CTB_ADIANTAMENTO, CD_CONTA_CTB_ADIANTAMENTO_FORNECEDOR, " &
                  "X_PERMITIR_AGRUPAR_TITULOS_MESES_EMISSAO_DIFERENTES, " &
                  "ISNULL(DS_CLASSIFICACAO_PESQUISA_CONTA_CTB_BAIXA_CR,'1') AS DS_CLASSIFICACAO_PESQUISA_CONTA_CTB_BAIXA_CR, " &
                  "ISNULL(DS_CLASSIFICACAO_PESQUISA_CONTA_CTB_BAIXA_CP,'2') AS DS_CLASSIFICACAO_PESQUISA_CONTA_CTB_BAIXA_CP, " &
                  "X_VERIFICAR_PENDENCIAS_FINANCEIRA_GRUPO_ENTIDADE, DS_IMPRESSORA_PADRAO_CHEQUE, " &
                  "X_EXIBIR_DEVOLUCOES_RAZAO_DUPLICATAS_CR, X_PERMITIR_AGRUPAR_TITULOS_MESES_DIFERENTES, " &
                  "X_HISTORICO_OBRIGATORIO_CR, X_HISTORICO_OBRIGATORIO_CP, X_EXIBIR_CHEQUES_RELATORIOS, " &
                  "X_EXIBIR_ADIANTAMENTO_RELATORIOS, X_PESQUISAR_DADOS_HISTORICO_CLIENTES, " &
                  "X_PESQUISAR_DADOS_HISTORICO_FORNECEDOR, X_ALERTA_CR_PENDENTE_BAIXAR_CP, " &
                  "X_ALERTA_CP_PENDENTE_BAIXAR_CR, NR_METODO_ADIANTAMENTO_DEVOLUCAO_NF, X_CONTROLAR_VENDEDOR_AGRUPAMENTO_FATURA, " &
                  "X_TRANSFERENCIA_FINANCEIRA_AUTOMATICA_DEVOLUCAO_NF, PR_JUROS_PADRAO, PR_MULTA_PADRAO, " &
                  "X_REGRA_PAGAMENTO_RECEBIMENTO_MAIOR, X_CONTA_DEBITO_OBRIGATORIO, X_CONTA_CREDITO_OBRIGATORIO, " &
                  "X_DESDOBRAR_CUSTOS_PARCELAS, X_DETALHAR_CUSTOS_LANCAMENTO_DIARIO_AUTOMATICAMENTE, " &
                  "X_DETALHAR_CUSTOS_CONTAS_APAGAR_AUTOMATICAMENTE, X_DETALHAR_CUSTOS_CONTAS_ARECEBER_AUTOMATICAMENTE, " &
                  "X_CONTROLE_AUTORIZACAO_PAGAMENTO, X_BLOQUEAR_NOSSO_NUMERO_IMPRESSAO_BOLETOS, X_RECALCULAR_PARCELAS, " &
                  "X_EXIBIR_PRODUTOS_DUPLICATA, CD_CARTEIRA_BOLETO_AGRUPADO, CD_FORMA_PAGAMENTO_BOLETO_AGRUPADO, " &
                  "DS_CARTEIRA_BOLETO_AGRUPADO, DS_FORMA_PAGAMENTO_BOLETO_AGRUPADO, CD_CONVENIO_BOLETO_AGRUPADO, DS_CONVENIO_BOLETO_AGRUPADO, " &
                  "NR_RISCO_BAIXO, NR_RISCO_ALTO, NR_RISCO_MEDIO, CD_MOEDA_PADRAO, CD_CONTA_CORRENTE_PADRAO, CD_CONTA_CONTABIL_PADRAO, " &
                  "CD_HISTORICO_PADRAO, DS_MOEDA_PADRAO, DS_CONTA_CORRENTE_PADRAO, DS_CONTA_CONTABIL_PADRAO, DS_HISTORICO_PADRAO, CD_MOEDA_PADRAO_CP, " &
                  "CD_CONTA_CORRENTE_PADRAO_CP, CD_CONTA_CONTABIL_PADRAO_CP, CD_HISTORICO_PADRAO_CP, DS_MOEDA_PADRAO_CP, DS_CONTA_CORRENTE_PADRAO_CP, " &
                  "DS_CONTA_CONTABIL_PADRAO_CP, DS_HISTORICO_PADRAO_CP, CD_CONTA_CTB_CLIENTE_EXTERIOR " &
                  "FROM DBO.SEL_FINANCEIRO_CONFIGURACOES " &
                  "WHERE CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa

            Loading_Inicia()

            Dim Da As New OleDbDataAdapter(Sql, CType(CnBanco, ADODB.Connection).ConnectionString)
            Da.Fill(Ds, "SEL_CONFIGURACOES_PADRAO_SISTEMA")

            Loading_Fim()

            Sql = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

            Return Ds

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Return Ds
        End Try

    End Function

    ''' <summary>
    ''' Unlike the other loaders this query has no WHERE clause, so the table receives every row of
    ''' SEL_CONFIGURACOES_PADRAO_SISTEMA regardless of branch or company.
    ''' </summary>
    Public Function Get_Configuracoes_Padrao_Sistema() As DataSet

        Dim Ds As New DataSet

        Try
            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações de Compras."
            Application.DoEvents()

            Dim Sql As String = ""

            ' The vbCrLf and spaces embedded before the last column are only whitespace inside the
            ' SQL text and do not change the result.
            Sql = "SELECT X_SUGERIR_DATA_LANCAMENTO_DESDOBRAMENTO, NR_PADRAO_CONFIGURACAO_COLUNAS_PESQUISAS, X_IMPRIMIR_BOLETO_GERAR_DANFE, " &
              "NR_COPIAS_GERAR_DANFE, X_PERMISSAO_USUARIO_FILIAL, X_GRUPO_CLIENTE_OBRIGATORIO, " &
              "X_ATUALIZAR_OBSERVACAO_ITEM_SERIE, X_EXIBIR_PRODUTO_INATIVO_CONSULTA_ESTOQUE, " &
              "X_VENDEDOR_VISUALIZA_SOMENTE_ORCAMENTOS_PROPRIOS, X_VENDEDOR_VISUALIZA_SOMENTE_NOTA_VENDA_PROPRIOS, " &
              "X_VALIDAR_FILIAL_PRODUTO_PROMOCAO, X_VENDEDOR_VISUALIZA_SOMENTE_PEDIDOS_PROPRIOS, " &
              "X_VALIDAR_DESCONTO_MARCA, X_ATUALIZAR_CONTA_CONTABIL_ATUALIZAR_ENTIDADE, X_CONTABILIZAR, " &
              "X_CONFIGURA_COLUNA_GRID_PESQUISA, X_ATUALIZAR_TABELA_PRECO_ALTERAR_VL_VENDA_PRODUTO, " &
              "X_ENVIAR_EMAIL_TRANSPORTADOR, X_PERMITIR_ALTERAR_CLIENTE_LANCAMENTOS_SAIDA, X_CONTROLAR_ESTOQUE_SERVICOS, " &
              "X_PERMITIR_ENTIDADE_DUPLICADA, NR_MAPA_LOCALIZACAO, DS_CAMINHO_IMPORTAR_NFE, X_RATEAR_DESCONTO_PRODUTO_PROMOCAO, " &
              "X_BLOQUEAR_REGISTROS_EM_EDICAO, X_UTILIZAR_DESCONTO_QUANTIDADE, " &
              "X_PERMITIR_COD_IDENTIFICACAO_IGUAL_DETALHAMENTO, X_PERMITIR_COD_IDENTIFICACAO_IGUAL_CODBARRA_DETALHAMENTO, " &
              "X_CONTA_CORRENTE_OBRIGATORIA_REL_FINANCEIRO_EXTRATO, X_EXIBIR_ITENS_DEVOLUCAO_CUPOM, X_PERMITIR_DEVOLUCAO_PARCIAL_CUPOM, " &
              "PR_CURVA_ABC_A, PR_CURVA_ABC_B, PR_CURVA_ABC_C, X_EXIBIR_ADIANTAMENTO_TODAS_FILIAIS, X_CLASSIFICACAO_CLIENTE_OBRIGATORIO, " &
              "X_DIGITAR_QUANTIDADE_CONFERENCIA_PRODUTOS, NR_METODO_CONFERENCIA_PRODUTOS, " &
              "NR_METODO_CONFERENCIA_PRODUTOS_NF_ENTRADA, NR_METODO_CONFERENCIA_PRODUTOS_NF_ENTRADA_TRF, " &
              "NR_METODO_CONFERENCIA_PRODUTOS_NF_VENDA, NR_METODO_CONFERENCIA_PRODUTOS_PDV, " &
              "NR_METODO_CONFERENCIA_PRODUTOS_OUTRAS_NF, NR_METODO_CONFERENCIA_PRODUTOS_CONTAGEM, " &
              "X_CONFERENCIA_PRODUTOS, X_CONFERENCIA_PRODUTOS_NF_ENTRADA, X_CONFERENCIA_PRODUTOS_NF_ENTRADA_TRF, " &
              "X_CONFERENCIA_PRODUTOS_NF_VENDA, X_CONFERENCIA_PRODUTOS_CONTAGEM, X_PERMITIR_ITEM_DUPLICADO_ENTRADAS, " &
              "NR_FILTRO_PADRAO_MONTAGEM_CARGA, X_GERAR_LOTE_CONSUMO_IGUAL_LOTE_PRODUZIDO_ORDEM_PRODUCAO, " &
              "X_EXIBIR_CONTAS_DEPENDENTES_PESQUISA_CTB, X_ZERAR_DECONTO_ITEM, X_BLOQUEAR_DESCONTO_CABECALHO_ITEM, " &
              "X_PERMITIR_PRODUTO_MESMO_CODIGO_IDENTIFICACAO, X_MOSTRAR_TODOS_PRODUTOS_PROMOCAO, " &
              "X_PERMITIR_PRODUTO_MESMO_CODIGO_BARRA, X_EXIBIR_ESTOQUE_PESQUISA_MATERIAIS, X_PERMITIR_ITEM_DUPLICADO, " &
              "X_NOVO_REGISTRO_GRAVAR_DETALHAMENTO, NR_FORMATO_LETRAS, X_USA_ATALHO_MENU, X_IDENTIFICACAO_MATERIAL_OBS, " &
              "X_PESQUISA_CODIGO_IDENTIFICACAO_VINCULADOS, X_GRAVAR_CODIGO_VENDEDOR_EXTERNO_CADASTRO_NOVO_CLIENTE, " &
              "X_VALIDAR_CLIENTES_FILIAL, X_ENVIAR_EMAIL_NOTAS_FATURAMENTO, X_GRAVAR_SERIE_AO_DIGITAR, " &
              "X_EMAIL_CLIENTE_OBRIGATORIO, X_DDD_TELEFONE_CLIENTE_OBRIGATORIO, X_VALIDAR_NATUREZA_SAIDA_GRADE_TRIBUTARIA, " &
              "NR_PADRAO_ORDENACAO_ESTOQUE_PESQUISA_MATERIAIS, X_CRIAR_CONTA_CONTABIL_PLANO_TODAS_EMPRESAS, " &
              "X_VALIDAR_ENTIDADES_ESPECIFICAS_MATERIAL, NR_TEMPO_MESES_CALCULO_SUGESTAO_COMPRA, " &
              "X_VERIFICAR_LIMITE_PRODUTO_PF_ANTES_DT_VENCIMENTO_PF, X_VALIDAR_PESSOAS_AUTORIZADAS, X_PERMITE_ALTERAR_VEICULOS_NOVOS, " &
              "NR_METODO_PERIODO_CONTABIL, X_SUGERIR_ALMOXARIFADO_CONSULTA_ESTOQUE, X_DESDOBRAMENTO_CUSTO_OBRIGATORIO, " &
              "X_GERA_CODIGO_BARRAS_PRODUTOS_NOVOS, X_BLOQUEAR_LCTO_DIAS_VENDA_VENCIDO, X_UTILIZA_CUSTO_MEDIO_MATRIZ_INVENTARIO, " &
              "DS_CAMINHO_EXPORTAR_NFSE, X_CONTABILIZA_BAIXA_OUTRA_FILIAL, X_VERIFICAR_LIMITE_PRODUTO_EXERCITO_ANTES_DT_VENCIMENTO_EXERCITO ," & vbCrLf &
              "                  X_UTILIZA_TAGS_COMPRAS_GOVERNAMENTAIS FROM DBO.SEL_CONFIGURACOES_PADRAO_SISTEMA"

            Loading_Inicia()

            Dim Da As New OleDbDataAdapter(Sql, CType(CnBanco, ADODB.Connection).ConnectionString)
            Da.Fill(Ds, "SEL_CONFIGURACOES_PADRAO_SISTEMA")

            Loading_Fim()

            Sql = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

            Return Ds

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Return Ds
        End Try

    End Function
    ''' <summary>
    ''' Filters only by Codigo_Empresa and selects all columns, so the table's column set follows
    ''' whatever TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB currently contains.
    ''' </summary>
    Public Function Get_Configuracoes_Exportacao_Contabil() As DataSet

        Dim Ds As New DataSet

        Try

            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações de Compras."
            Application.DoEvents()

            Dim Sql As String = ""

            Sql = "SELECT * FROM DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB " &
                  "WHERE (CD_EMPRESA = " & Codigo_Empresa & ")"

            Loading_Inicia()

            Dim Da As New OleDbDataAdapter(Sql, CType(CnBanco, ADODB.Connection).ConnectionString)
            Da.Fill(Ds, "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB")

            Loading_Fim()

            Sql = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

            Return Ds

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Return Ds
        End Try

    End Function

    ''' <summary>
    ''' Reads through an ADODB Recordset on CnBanco itself rather than a separate OleDb connection,
    ''' then copies it into a DataSet table named TBL_EMPRESAS.
    ''' </summary>
    Public Function Get_Configuracoes_Empresa() As DataSet

        Dim Ds As New DataSet
        ' Declared before the Try so the Catch can still close it when the failure happens after
        ' Open.
        Dim Rs_Configuracoes As New ADODB.Recordset

        Try
            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações Empresa."
            Application.DoEvents()

            Dim Sql As String = ""

            Sql = "SELECT NR_CODIGO_PRODUTO_NFE, NR_TIPO_EMPRESA, X_USA_CONTROLE_LOTES, " &
                   "X_USA_CONTROLE_ALMOXARIFADO, " &
                   "X_NATUREZA_ESTOQUE_USUARIO " &
                   "FROM DBO.TBL_EMPRESAS " &
                   "WHERE CD_EMPRESA = " & Codigo_Empresa

            With Rs_Configuracoes
                .ActiveConnection = CnBanco
                ' A client-side cursor fetches the whole result locally; ADO then supplies a
                ' static cursor whatever type is requested, and the read-only lock prevents edits
                ' through it.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            End With

            Sql = String.Empty

            Dim Da As New OleDbDataAdapter()
            ' This Fill overload takes an ADO Recordset object and copies its rows into the
            ' DataSet, so the adapter needs no SelectCommand or connection of its own.
            Da.Fill(Ds, Rs_Configuracoes, "TBL_EMPRESAS")

            ' State 1 is the ADO open state; the recordset is closed only after Fill has copied
            ' the rows, because closing first would leave nothing to import.
            If Rs_Configuracoes.State = 1 Then Rs_Configuracoes.Close()
            Rs_Configuracoes = Nothing

            Sql = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

            Return Ds

        Catch Ex As Exception
            ' Closes the recordset when Open succeeded but a later step threw, so it is not left
            ' open on CnBanco.
            If Rs_Configuracoes IsNot Nothing AndAlso Rs_Configuracoes.State = 1 Then Rs_Configuracoes.Close()
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Return Ds
        End Try

    End Function

    ''' <summary>
    ''' Converts a string laid out as DD/MM/YYYY into YYYY-MM-DD by taking characters 0-1, 3-4 and
    ''' 6-9; the characters at positions 2 and 5 are ignored and anything past position 9 is
    ''' dropped. There is no Try, so a string shorter than 10 characters raises
    ''' ArgumentOutOfRangeException and Nothing raises NullReferenceException to the caller; an
    ''' unpadded day or month shifts the positions and yields wrong parts.
    ''' </summary>
    Public Function FormartarDataUniversal(ByVal data As String) As String

        Dim Dia, Mes, Ano As String

        Dia = data.Substring(0, 2)
        Mes = data.Substring(3, 2)
        Ano = data.Substring(6, 4)

        Return String.Format("{0}-{1}-{2}", Ano, Mes, Dia)

    End Function
    ''' <summary>
    ''' Same recordset flow as Get_Configuracoes_Empresa, filtered by both branch and company and
    ''' producing a table named TBL_EMPRESAS_FILIAIS.
    ''' </summary>
    Public Function Get_Configuracoes_Filial() As DataSet

        Dim Ds As New DataSet
        Dim Rs_Filial As New ADODB.Recordset

        Try

            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações Filial."
            Application.DoEvents()

            Dim Sql As String = ""

            Sql = "SELECT DS_SOFTWARE_NFSE, X_NOME_VENDA_MATERIAIS, " &
                  "CD_ALMOXARIFADO_PADRAO, CD_HISTORICO_ADIANTAMENTO_CLIENTE, NR_REGIME_APURACAO_CUSTOS, " &
                  "NR_CASAS_DECIMAIS_QUANTIDADES, NR_CASAS_DECIMAIS_VALOR_UNITARIO, " &
                  "NR_CASAS_DECIMAIS_QUANTIDADES_ENTRADA, NR_CASAS_DECIMAIS_VALOR_UNITARIO_ENTRADA, " &
                  "X_VALIDAR_LICENCA_POLICIA_FEDERAL_ENTIDADE, X_USA_CONTROLE_ENTREGA, " &
                  "X_NOME_VENDA_MATERIAIS, NR_RENASEM " &
                  "FROM DBO.TBL_EMPRESAS_FILIAIS " &
                  "WHERE CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa

            With Rs_Filial
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            End With

            Sql = String.Empty

            Dim Da As New OleDbDataAdapter()
            Da.Fill(Ds, Rs_Filial, "TBL_EMPRESAS_FILIAIS")

            ' The recordset is closed only after the import, matching the order in
            ' Get_Configuracoes_Empresa.
            If Rs_Filial.State = 1 Then Rs_Filial.Close()
            Rs_Filial = Nothing

            Sql = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

            Return Ds

        Catch Ex As Exception
            If Rs_Filial IsNot Nothing AndAlso Rs_Filial.State = 1 Then Rs_Filial.Close()
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Return Ds
        End Try

    End Function

    ''' <summary>
    ''' Hashes the UTF-8 bytes of texto and returns the 16-byte digest as 32 uppercase hexadecimal
    ''' characters, since BitConverter joins byte pairs with dashes that are then removed. Any
    ''' failure, including texto being Nothing, yields an empty string instead of an exception.
    ''' </summary>
    Public Function Get_MD5(ByVal texto As String) As String

        Dim Md5ASPDotNet As String = String.Empty

        Try

            Dim cryptoServiceProvider As New System.Security.Cryptography.MD5CryptoServiceProvider()
            Dim hashedBytes As Byte() = cryptoServiceProvider.ComputeHash(System.Text.Encoding.UTF8.GetBytes(texto))
            ' Clear releases the provider's resources once the hash is computed; the returned byte
            ' array is unaffected.
            cryptoServiceProvider.Clear()
            Md5ASPDotNet = BitConverter.ToString(hashedBytes).Replace("-", String.Empty)

        Catch Ex As Exception
            Return ""
        End Try

        Return Md5ASPDotNet

    End Function

    ''' <summary>
    ''' Identical to Get_MD5 except texto is encoded as ISO-8859-1, one byte per character: pure
    ''' ASCII text gives the same digest in both, but ç hashes as one byte here and two bytes in
    ''' UTF-8, so results differ, and characters outside Latin-1 are replaced by '?' before hashing.
    ''' </summary>
    Public Function Get_MD5ISO(ByVal texto As String) As String

        Dim Md5ASPDotNet As String = String.Empty

        Try

            Dim cryptoServiceProvider As New System.Security.Cryptography.MD5CryptoServiceProvider()
            Dim hashedBytes As Byte() = cryptoServiceProvider.ComputeHash(System.Text.Encoding.GetEncoding("iso-8859-1").GetBytes(texto))
            cryptoServiceProvider.Clear()
            Md5ASPDotNet = BitConverter.ToString(hashedBytes).Replace("-", String.Empty)

        Catch Ex As Exception
            Return ""
        End Try

        Return Md5ASPDotNet

    End Function

    ''' <summary>
    ''' Strips single quotes from the control's own Text, so the caller sees the edited text
    ''' afterwards, then decides whether a search may run. Without X_Validar_Caracteres it returns
    ''' True right after stripping. With it, numeric or date text passes; other text whose trimmed
    ''' length is below Nr_Minimo_Caracter_Pesquisas raises a warning and returns False. With a
    ''' minimum of 3, "ab" fails while "123" and "abc" pass; a minimum of 0 disables the check.
    ''' </summary>
    Public Function Get_Texto_Pesquisa(ByVal Campo As Control, Optional ByVal X_Validar_Caracteres As Boolean = False) As Boolean

        Try

            ' Stripping happens before any check, so a text of only quotes becomes empty and, with
            ' validation on and a minimum set, then fails the length test.
            Campo.Text = Replace(Campo.Text, "'", "")

            If X_Validar_Caracteres = False Then Return True

            If IsNumeric(Campo.Text) Then Return True
            If IsDate(Campo.Text) Then Return True

            If IsNumeric(Campo.Text) = False AndAlso Nr_Minimo_Caracter_Pesquisas > 0 AndAlso Len(Trim(Campo.Text)) < Nr_Minimo_Caracter_Pesquisas Then

                MsgBox("Atenção! Você deve Informar no Mínimo [ " & Nr_Minimo_Caracter_Pesquisas & " ] Letras para Realizar sua Pesquisa.", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                Return False

            End If

            Return True

        Catch Ex As Exception
            ' Passes the owning form's name to Trata_Erros and blocks the search by returning
            ' False.
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Campo.FindForm.Name)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Rewrites the LIKE pattern built from Ds_Campo's text inside Filtro so spaces become %
    ''' wildcards, letting the words match with anything between them. Ds_Campo is late-bound and
    ''' must expose a Text property.
    ''' </summary>
    Public Function Monta_Filtro_Like(ByVal Filtro As String, ByVal Ds_Campo As Object) As String

        Try

            Dim Ds_Parametro As String = ""

            ' The text is wrapped as '%text%'; the rewrite below only changes Filtro if it
            ' contains the collected %text% substring.
            Dim StrinTmp As String = "'%" & Ds_Campo.Text & "%'"
            Dim oRegEx As New System.Text.RegularExpressions.Regex("%")
            Dim iQtd As Integer = oRegEx.Matches(StrinTmp).Count

            ' More than the two added % signs means the text already holds its own wildcards, so
            ' the filter is returned untouched.
            If iQtd > 2 Then

                Return Filtro

            Else

                If StrinTmp.IndexOf("%") >= 0 Then

                    Dim Tamanho As Long = Len(StrinTmp)
                    Dim xp As Long

                    ' Mid is 1-based; the loop collects from the first % through the next one,
                    ' skipping the leading quote. For "ab cd", StrinTmp is '%ab cd%': position 1
                    ' is skipped, position 2 starts "%", "ab cd" is appended, position 8 closes it
                    ' as "%ab cd%" and the loop exits.
                    For xp = 1 To Tamanho

                        If Mid(StrinTmp, xp, 1) = "%" Then

                            If Trim(Ds_Parametro) = "" Then

                                Ds_Parametro = "%"

                            Else

                                Ds_Parametro = Ds_Parametro & "%"
                                Exit For

                            End If

                        Else

                            If Not Trim(Ds_Parametro) = "" Then

                                Ds_Parametro = Ds_Parametro & Mid(StrinTmp, xp, 1)

                            End If

                        End If

                    Next

                End If

                ' Continuing the trace, every occurrence of %ab cd% in Filtro becomes %ab%cd%.
                ' With empty text the collected value is %%, which replaces itself and leaves
                ' Filtro unchanged.
                If Not Trim(Ds_Parametro) = "" Then Filtro = Replace(Filtro, Ds_Parametro, Replace(Ds_Parametro, " ", "%"))

                Return Filtro

            End If

        Catch Ex As Exception
            ' Any exception, such as Ds_Campo having no Text member, falls back to the original
            ' filter.
            Return Filtro
        End Try

    End Function

End Module

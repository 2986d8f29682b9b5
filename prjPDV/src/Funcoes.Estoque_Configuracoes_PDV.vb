' Builds and runs read-only queries for product stock, for matching the state of a branch and an
' entity, for system-wide default settings and for point-of-sale settings, and returns most
' results as DataSets. Each query is built by joining numeric codes and the module-level
' Codigo_Empresa or Codigo_Filial into SQL text. The SQL then runs through Set_Data_Pesquisa, an
' OleDb adapter on CnBanco's connection string, or an ADODB recordset on CnBanco. The status bar
' of frm_Principal shows a waiting message before a lookup and "Pronto." after it succeeds. Errors
' go to Trata_Erros with the method name, and the function then returns what it had built so far,
' usually an empty DataSet.
Imports System.Reflection

Partial Module Funcoes
    ''' <summary>
    ''' Returns the stock row for one product in one branch of the current company. When warehouse
    ''' control is on and a positive warehouse code is given, it returns that warehouse's balance
    ''' instead. Both query forms fill a table under the same name, so callers read one table name
    ''' but get different columns.
    ''' </summary>
    Function Get_Estoque_Produto(ByVal Cod_Produto As String, ByVal Cod_Filial As String, ByVal Cod_Almoxarifado As String) As DataSet
        Dim Ds As New DataSet
        Dim Sql As String = ""
        Try
            ' Non-numeric codes end the call before any SQL runs, and the DataSet comes back with
            ' no tables. Callers must check Tables.Count before reading a table. The IsNumeric
            ' checks also keep the concatenated WHERE values numeric.
            If Not IsNumeric(Cod_Produto) Then Return Ds
            If Not IsNumeric(Cod_Filial) Then Return Ds

            frm_Principal.st_Status.Text = "Aguarde... Buscando Estoque do Produto."

            ' TOP 1 limits the result to a single row even if the view holds several rows for the
            ' same material, company and branch.
            Sql = "SELECT TOP 1 CD_MATERIAL, CD_FILIAL, NR_ESTOQUE_RESERVADO, NR_ESTOQUE_MINIMO, VL_CUSTO_MEDIO, VL_ULTIMA_COMPRA, DS_FILIAL, DS_MATERIAL, VL_VENDA, " &
                  "VL_MINIMO_VENDA, CD_CODBARRA, CD_IDENTIFICACAO, NR_QUANTIDADE_ORDEM_COMPRA, NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO, " &
                  "NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO, NR_QUANTIDADE_PEDIDOS, NR_QUANTIDADE_ORCAMENTO, DS_UNIDADE, NR_ESTOQUE, NR_ESTOQUE_DISPONIVEL, X_ESTOQUE, CD_MARCA, " &
                  "CD_SUBGRUPO, CD_GRUPO, CD_EMPRESA,  NR_QUANTIDADE_ORDEM_SERVICO, NR_QUANTIDADE_REQUISICAO, CD_INTELIGENTE, DS_OBS, DS_MARCA, DS_SUBGRUPO, DS_MATERIAL_NF, " &
                  "X_ATIVO, DS_GRUPO, DT_ULTIMA_COMPRA, VL_CUSTO_FINAL, VL_CUSTO_REPOSICAO,  VL_VENDA_COM_IPI " &
                  " FROM DBO.SEL_CONSULTA_ESTOQUE_KARDEX" &
                  " WHERE (CD_MATERIAL = " & Cod_Produto & ")" &
                  " AND (CD_EMPRESA = " & Codigo_Empresa & ")" &
                  " AND (CD_FILIAL = " & Cod_Filial & ")"

            ' AndAlso evaluates left to right, so the string Cod_Almoxarifado is compared with 0
            ' only after IsNumeric has passed. Example: "3" with X_Controle_por_Almoxarifado = 1
            ' switches to the warehouse query. "0", "" or a flag other than 1 keeps the general
            ' stock query.
            If IsNumeric(Cod_Almoxarifado) AndAlso X_Controle_por_Almoxarifado = 1 AndAlso Cod_Almoxarifado > 0 Then
                ' Computes the balance as total entries minus total exits for the material in that
                ' warehouse, branch and company. For example, entries of 10 and 5 and an exit of 4
                ' give NR_ESTOQUE = 11. GROUP BY leaves one row per warehouse and material.
                Sql = "SELECT CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_MATERIAL, DS_MATERIAL, SUM(NR_ENTRADA) - SUM(NR_SAIDA) AS NR_ESTOQUE" &
                      " FROM DBO.SEL_MATERIAIS_KARDEX_ESTOQUE_ALMOXARIFADO" &
                      " WHERE (CD_MATERIAL = " & Cod_Produto & ")" &
                      " AND (CD_ALMOXARIFADO = " & Cod_Almoxarifado & ")" &
                      " AND (CD_FILIAL = " & Cod_Filial & ")" &
                      " AND (CD_EMPRESA = " & Codigo_Empresa & ")" &
                      " GROUP BY CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_MATERIAL, DS_MATERIAL"
            End If

            ' The table name "SEL_CONSULTA_ESTOQUE_KARDEX" is passed for both query forms, so code
            ' that reads the result by that name works whichever SQL was chosen.
            Call Set_Data_Pesquisa(Sql, Ds, "SEL_CONSULTA_ESTOQUE_KARDEX", 0)

            frm_Principal.st_Status.Text = "Pronto."

            Return Ds
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, "", Nothing)
            Return Ds
        End Try
    End Function

    ''' <summary>
    ''' Reads the same stock view as Get_Estoque_Produto, but always for the module's Codigo_Filial,
    ''' with no warehouse option, and it also selects NR_ESTOQUE_DISPONIVEL_OLD. It fills the
    ''' DataSet directly through an OleDb adapter rather than through Set_Data_Pesquisa.
    ''' </summary>
    Function Get_Estoque_Produto_old(ByVal Cod_Produto As String) As DataSet
        Dim Ds As New DataSet
        Try
            If Not IsNumeric(Cod_Produto) Then Return Ds

            frm_Principal.st_Status.Text = "Aguarde... Buscando Estoque do Produto."
            Dim Sql = ""
            Sql = "SELECT TOP 1 CD_MATERIAL, CD_FILIAL, NR_ESTOQUE_DISPONIVEL_OLD, NR_ESTOQUE_RESERVADO, NR_ESTOQUE_MINIMO, VL_CUSTO_MEDIO, VL_ULTIMA_COMPRA, DS_FILIAL, DS_MATERIAL, VL_VENDA, " &
                  "VL_MINIMO_VENDA, CD_CODBARRA, CD_IDENTIFICACAO, NR_QUANTIDADE_ORDEM_COMPRA, NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO, " &
                  "NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO, NR_QUANTIDADE_PEDIDOS, NR_QUANTIDADE_ORCAMENTO, DS_UNIDADE, NR_ESTOQUE, NR_ESTOQUE_DISPONIVEL, X_ESTOQUE, CD_MARCA, " &
                  "CD_SUBGRUPO, CD_GRUPO, CD_EMPRESA, NR_QUANTIDADE_ORDEM_SERVICO, CD_INTELIGENTE, DS_OBS, DS_MARCA, " &
                  "DS_SUBGRUPO, DS_MATERIAL_NF, X_ATIVO, DS_GRUPO, DT_ULTIMA_COMPRA, VL_CUSTO_FINAL, VL_CUSTO_REPOSICAO, " &
                  "VL_VENDA_COM_IPI" &
                  " FROM DBO.SEL_CONSULTA_ESTOQUE_KARDEX" &
                  " WHERE (CD_MATERIAL = " & Cod_Produto & ")" &
                  " AND (CD_EMPRESA = " & Codigo_Empresa & ")" &
                  " AND (CD_FILIAL = " & Codigo_Filial & ")"

            ' Loading_Inicia and Loading_Fim wrap only the database fill, so the loading indicator
            ' is shown while the adapter opens its own connection from CnBanco's connection
            ' string.
            Loading_Inicia()
            Dim Da As New OleDb.OleDbDataAdapter(Sql, CnBanco.ConnectionString)
            Da.Fill(Ds, "SEL_CONSULTA_ESTOQUE_KARDEX")
            Loading_Fim()
            Sql = String.Empty
            frm_Principal.st_Status.Text = "Pronto."
            Return Ds

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, "", Nothing)
            Return Ds
        End Try
    End Function

    ''' <summary>
    ''' Returns the stock quantity of one product within one lot. Both codes must be numeric, or an
    ''' empty DataSet is returned without a query.
    ''' </summary>
    Function Get_Estoque_Produto_Lotes(ByVal Cod_Produto As String, ByVal Cod_Lote As String) As DataSet
        Dim Ds_Estoque As New DataSet
        Try

            If Not IsNumeric(Cod_Produto) Then
                Return Ds_Estoque
            End If

            If Not IsNumeric(Cod_Lote) Then
                Return Ds_Estoque
            End If

            frm_Principal.st_Status.Text = "Aguarde... Buscando Estoque do Produto."
            Dim Sql = ""
            Sql = "SELECT NR_ESTOQUE" &
                  " FROM DBO.SEL_MATERIAIS_ESTOQUE_LOTES" &
                  " WHERE (CD_MATERIAL = " & Cod_Produto & ")" &
                  " AND (CD_LOTE = " & Cod_Lote & ")"

            Loading_Inicia()
            Dim Da As New OleDb.OleDbDataAdapter(Sql, CnBanco.ConnectionString)
            ' The table is named with the "DBO." prefix included, so callers must use exactly
            ' "DBO.SEL_MATERIAIS_ESTOQUE_LOTES" to find it in Tables.
            Da.Fill(Ds_Estoque, "DBO.SEL_MATERIAIS_ESTOQUE_LOTES")
            Loading_Fim()
            Sql = String.Empty
            frm_Principal.st_Status.Text = "Pronto."
            Return Ds_Estoque

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, "", Nothing)
            Return Ds_Estoque
        End Try
    End Function

    ''' <summary>
    ''' Tells whether a branch and an entity are in the same state (UF). Two lookups run in sequence
    ''' on one recordset and their DS_UF strings are compared for exact equality. For example, "SP"
    ''' and "SP" gives True, and "SP" and "RJ" gives False.
    ''' </summary>
    Function Verifica_UF_Filial_Entidade(ByVal Cd_Filial As Integer, ByVal Cd_Entidade As Integer) As Boolean
        Dim Rst As ADODB.Recordset = New ADODB.RecordsetClass
        Try

            frm_Principal.st_Status.Text = "Aguarde... Verificando UF da Entidade / Filial."
            Dim Sql As String = ""
            Dim V_UF_FILIAL As String = ""
            Dim V_UF_ENTIDADE As String = ""

            With Rst
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' The branch's state comes from the entity linked to that branch, through the
                ' entity's city, not from a column on the branch table itself.
                Sql = "SELECT dbo.TBL_ENDERECO_CIDADES.DS_UF" &
                      " FROM dbo.TBL_EMPRESAS_FILIAIS INNER JOIN" &
                      " dbo.TBL_ENTIDADES ON dbo.TBL_EMPRESAS_FILIAIS.CD_ENTIDADE = dbo.TBL_ENTIDADES.CD_ENTIDADE INNER JOIN" &
                      " dbo.TBL_ENDERECO_CIDADES ON dbo.TBL_ENTIDADES.CD_CIDADE = dbo.TBL_ENDERECO_CIDADES.CD_CIDADE" &
                      " WHERE (dbo.TBL_EMPRESAS_FILIAIS.CD_FILIAL = " & Cd_Filial & ")"
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, "", Rst, Sql)
                Sql = String.Empty
                V_UF_FILIAL = .Fields("DS_UF").Value
                ' The recordset is closed before its second use, because an open ADO recordset
                ' cannot be opened again with new SQL.
                .Close()
                Sql = "SELECT dbo.TBL_ENDERECO_CIDADES.DS_UF" &
                      " FROM dbo.TBL_ENTIDADES INNER JOIN" &
                      " dbo.TBL_ENDERECO_CIDADES ON dbo.TBL_ENTIDADES.CD_CIDADE = dbo.TBL_ENDERECO_CIDADES.CD_CIDADE" &
                      " WHERE (dbo.TBL_ENTIDADES.CD_ENTIDADE = " & Cd_Entidade & ")"
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, "", Rst, Sql)
                Sql = String.Empty
                ' If the second lookup returns no row or a null UF, reading this field throws.
                ' Control then goes to the catch, and the function ends without a Return, which
                ' yields the Boolean default, False.
                V_UF_ENTIDADE = .Fields("DS_UF").Value
                .Close()
                Rst = Nothing
                If V_UF_ENTIDADE = V_UF_FILIAL Then
                    Return True
                Else
                    Return False
                End If
            End With

        Catch ex As Exception
            ' State 1 is ADO's open state. The recordset is closed here only if the failure
            ' happened while it was open.
            If Rst IsNot Nothing AndAlso Rst.State = 1 Then Rst.Close()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, "", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Returns, without running it, the SELECT for the system-wide default settings. It has no
    ''' WHERE clause, so every row of the view is read, and Get_Configuracoes_Padrao_Sistema uses
    ''' this text as its query.
    ''' </summary>
    Function RetornarConfiguracoesPadraoSistema() As String
        Return "SELECT X_SUGERIR_DATA_LANCAMENTO_DESDOBRAMENTO, NR_PADRAO_CONFIGURACAO_COLUNAS_PESQUISAS, X_IMPRIMIR_BOLETO_GERAR_DANFE, " +
                "NR_COPIAS_GERAR_DANFE, X_PERMISSAO_USUARIO_FILIAL, X_LIB_EXT_NEG, X_GRUPO_CLIENTE_OBRIGATORIO, X_ATUALIZAR_OBSERVACAO_ITEM_SERIE, " +
                "X_EXIBIR_PRODUTO_INATIVO_CONSULTA_ESTOQUE, X_VENDEDOR_VISUALIZA_SOMENTE_ORCAMENTOS_PROPRIOS, X_VENDEDOR_VISUALIZA_SOMENTE_NOTA_VENDA_PROPRIOS, " +
                "X_VALIDAR_FILIAL_PRODUTO_PROMOCAO, X_VENDEDOR_VISUALIZA_SOMENTE_PEDIDOS_PROPRIOS, X_VALIDAR_DESCONTO_MARCA, " +
                "X_ATUALIZAR_CONTA_CONTABIL_ATUALIZAR_ENTIDADE, X_CONTABILIZAR, X_CONFIGURA_COLUNA_GRID_PESQUISA, X_ATUALIZAR_TABELA_PRECO_ALTERAR_VL_VENDA_PRODUTO, " +
                "X_ENVIAR_EMAIL_TRANSPORTADOR, X_PERMITIR_ALTERAR_CLIENTE_LANCAMENTOS_SAIDA, X_CONTROLAR_ESTOQUE_SERVICOS, X_PERMITIR_ENTIDADE_DUPLICADA, NR_MAPA_LOCALIZACAO, " +
                "DS_CAMINHO_IMPORTAR_NFE, X_RATEAR_DESCONTO_PRODUTO_PROMOCAO, X_BLOQUEAR_REGISTROS_EM_EDICAO, X_UTILIZAR_DESCONTO_QUANTIDADE, " +
                "X_PERMITIR_COD_IDENTIFICACAO_IGUAL_DETALHAMENTO, X_PERMITIR_COD_IDENTIFICACAO_IGUAL_CODBARRA_DETALHAMENTO, X_CONTA_CORRENTE_OBRIGATORIA_REL_FINANCEIRO_EXTRATO, " +
                "X_EXIBIR_ITENS_DEVOLUCAO_CUPOM, X_PERMITIR_DEVOLUCAO_PARCIAL_CUPOM, PR_CURVA_ABC_A, PR_CURVA_ABC_B, PR_CURVA_ABC_C, X_EXIBIR_ADIANTAMENTO_TODAS_FILIAIS, " +
                "X_CLASSIFICACAO_CLIENTE_OBRIGATORIO, X_DIGITAR_QUANTIDADE_CONFERENCIA_PRODUTOS, NR_METODO_CONFERENCIA_PRODUTOS, NR_METODO_CONFERENCIA_PRODUTOS_NF_ENTRADA, " +
                "NR_METODO_CONFERENCIA_PRODUTOS_NF_ENTRADA_TRF, NR_METODO_CONFERENCIA_PRODUTOS_NF_VENDA, NR_METODO_CONFERENCIA_PRODUTOS_PDV, " +
                "NR_METODO_CONFERENCIA_PRODUTOS_OUTRAS_NF, NR_METODO_CONFERENCIA_PRODUTOS_CONTAGEM, X_CONFERENCIA_PRODUTOS, X_CONFERENCIA_PRODUTOS_NF_ENTRADA, " +
                "X_CONFERENCIA_PRODUTOS_NF_ENTRADA_TRF, X_CONFERENCIA_PRODUTOS_NF_VENDA, X_CONFERENCIA_PRODUTOS_CONTAGEM, X_PERMITIR_ITEM_DUPLICADO_ENTRADAS, " +
                "NR_FILTRO_PADRAO_MONTAGEM_CARGA, X_GERAR_LOTE_CONSUMO_IGUAL_LOTE_PRODUZIDO_ORDEM_PRODUCAO, X_EXIBIR_CONTAS_DEPENDENTES_PESQUISA_CTB, " +
                "X_ZERAR_DECONTO_ITEM, X_BLOQUEAR_DESCONTO_CABECALHO_ITEM, X_PERMITIR_PRODUTO_MESMO_CODIGO_IDENTIFICACAO, X_MOSTRAR_TODOS_PRODUTOS_PROMOCAO, " +
                "X_PERMITIR_PRODUTO_MESMO_CODIGO_BARRA, X_EXIBIR_ESTOQUE_PESQUISA_MATERIAIS, X_PERMITIR_ITEM_DUPLICADO, X_NOVO_REGISTRO_GRAVAR_DETALHAMENTO, " +
                "NR_FORMATO_LETRAS, X_USA_ATALHO_MENU, X_IDENTIFICACAO_MATERIAL_OBS, X_PESQUISA_CODIGO_IDENTIFICACAO_VINCULADOS, X_GRAVAR_CODIGO_VENDEDOR_EXTERNO_CADASTRO_NOVO_CLIENTE, " +
                "X_VALIDAR_CLIENTES_FILIAL, X_ENVIAR_EMAIL_NOTAS_FATURAMENTO, X_GRAVAR_SERIE_AO_DIGITAR, X_EMAIL_CLIENTE_OBRIGATORIO, X_DDD_TELEFONE_CLIENTE_OBRIGATORIO, " +
                "X_VALIDAR_NATUREZA_SAIDA_GRADE_TRIBUTARIA, NR_PADRAO_ORDENACAO_ESTOQUE_PESQUISA_MATERIAIS, X_CRIAR_CONTA_CONTABIL_PLANO_TODAS_EMPRESAS, " +
                "X_VALIDAR_ENTIDADES_ESPECIFICAS_MATERIAL, NR_TEMPO_MESES_CALCULO_SUGESTAO_COMPRA, X_VERIFICAR_LIMITE_PRODUTO_PF_ANTES_DT_VENCIMENTO_PF, " +
                "X_VALIDAR_PESSOAS_AUTORIZADAS, X_PERMITE_ALTERAR_VEICULOS_NOVOS, NR_METODO_PERIODO_CONTABIL, X_SUGERIR_ALMOXARIFADO_CONSULTA_ESTOQUE, " +
                "X_DESDOBRAMENTO_CUSTO_OBRIGATORIO, X_GERA_CODIGO_BARRAS_PRODUTOS_NOVOS, X_BLOQUEAR_LCTO_DIAS_VENDA_VENCIDO, X_UTILIZA_CUSTO_MEDIO_MATRIZ_INVENTARIO, " +
                "X_INFORMAR_MOTIVO_ALTERACAO_PRECO_VENDA " +
                "FROM DBO.SEL_CONFIGURACOES_PADRAO_SISTEMA"
    End Function

    ''' <summary>
    ''' Loads the system default settings into a DataSet. It opens an ADODB recordset, retrying on
    ''' deadlock, and then copies the recordset into a table named
    ''' "SEL_CONFIGURACOES_PADRAO_SISTEMA".
    ''' </summary>
    Function Get_Configuracoes_Padrao_Sistema() As DataSet
        Dim Ds As New DataSet
        Dim Rst As ADODB.Recordset = New ADODB.RecordsetClass
        Try
            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações de Compras."
            Dim Sql As String = ""

            Sql = RetornarConfiguracoesPadraoSistema()

            With Rst
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' Retries the Open for as long as Get_DeadLock returns True for the error message.
                ' The loop ends either after a successful Open or as soon as Get_DeadLock returns
                ' False.
                Do
                    Try
                        .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                        Exit Do
                    Catch ex As Exception
                        If Not Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod.Name, "", ex.Message) Then
                            Exit Do
                        End If
                    End Try
                Loop

                Sql = String.Empty

                ' This OleDbDataAdapter overload needs no SQL or connection of its own. It reads
                ' the rows of the already-open ADO recordset into the named DataSet table, so the
                ' recordset must be filled before it is closed.
                Dim da As New OleDb.OleDbDataAdapter
                da.Fill(Ds, Rst, "SEL_CONFIGURACOES_PADRAO_SISTEMA")
                If .State = 1 Then .Close()
                Rst = Nothing
            End With
            Sql = String.Empty
            frm_Principal.st_Status.Text = "Pronto."
            Return Ds

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, "", Nothing)
            Return Ds
        End Try
    End Function

    ''' <summary>
    ''' Builds the SELECT for the point-of-sale settings, filtered on the module-level Codigo_Filial
    ''' at the moment of the call. String.Format inserts that value directly into the SQL text.
    ''' </summary>
    Public Function RetornarSqlPesquisaConfiguracoesPDV() As String

        Dim V_SQL As String = "SELECT CD_IMPRESSORA, CD_CLIENTE_PADRAO, CD_FORMA_PAGAMENTO_PADRAO, CD_CONTA_CORRENTE, CD_USUARIO, CD_USUARIOAT, DT_CADASTRO, DT_ATUALIZACAO, NR_DIGITOS_CODBARRA_BALANCA, CD_FILIAL, CD_EMPRESA, DS_LOGIN, DS_LOGINAT, DS_FILIAL, DS_EMPRESA, DS_FORMA_PAGAMENTO_PADRAO, DS_IMPRESSORA, DS_CLIENTE_PADRAO, CD_CONFIGURACAO, CD_PESQUISA_PRODUTO, X_CODIGO_BARRAS_BALANCA_MOSTRA_QUANTIDADE, X_PERMITIR_VENDA_FORA_UF, DS_UF_CLIENTE_PADRAO, NR_CPFCNPJ_CLIENTE_PADRAO, X_PERMACER_TECLA_PESQUISA_PRODUTO, DS_ENDERECO_CLIENTE_PADRAO, NR_NUMERO_CLIENTE_PADRAO, X_PESQUISAR_CODIGO_IDENTIFICACAO, X_VALIDAR_FILIAL_ECF_IMPORTAR_DADOS, NR_TIPO_PESQUISA_ORCAMENTOS, X_ATUALIZAR_SITUACAO_ORCAMENTO, NR_TOKEN, X_BLOQUEAR_FORMA_PAGAMENTO_ORCAMENTO, X_GERAR_XML_CUPOM_STANDALONE,  NR_MODELO_CARNE, X_AVISAR_PRODUTO_EM_PROMOCAO_DESCONTO_ITEM, X_UTILIZA_DESCONTO_POR_QUANTIDADE_PDV, X_EXIBIR_MSG_PRODUTO_NAO_LOCALIZADO, NR_TIPO_TEF " &
                           String.Format("FROM DBO.SEL_PDV_CONFIGURACOES WHERE CD_FILIAL = {0}", Codigo_Filial)

        Return V_SQL

    End Function

    ''' <summary>
    ''' Loads the point-of-sale settings of the current branch into a table named
    ''' "SEL_PDV_CONFIGURACOES" through Set_Data_Pesquisa.
    ''' </summary>
    Function Get_Configuracoes_PDV() As DataSet
        Dim Ds As New DataSet
        Dim Rst As New ADODB.RecordsetClass
        Try
            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações PDV."
            Dim Sql As String = ""

            Sql = RetornarSqlPesquisaConfiguracoesPDV()

            Call Set_Data_Pesquisa(Sql, Ds, "SEL_PDV_CONFIGURACOES", 0)

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, "", Nothing)
        End Try

        ' The Return sits after the Try block, so the DataSet is returned on both the success and
        ' the error path. After an error it may be empty.
        Return Ds

    End Function

End Module

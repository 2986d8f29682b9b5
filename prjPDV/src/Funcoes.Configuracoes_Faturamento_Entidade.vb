' Loads billing settings, entity defaults and per-form settings into DataSets, reads markup rules
' by state, checks whether an entity is inactive or a material has pending cost, and builds
' service-order observation text from a rule. Several routines post an "Aguarde..." message on
' frm_Principal.st_Status and then query through Set_Data_Pesquisa, Abrir_RecordSet, Busca_Count
' or Busca_Campo_Tabela. They share the connection CnBanco (also reached as ConexaoBd.CnBanco) and
' the module values Codigo_Empresa and Codigo_Filial. Errors go to Trata_Erros, and the routine
' still returns its default or partly built value. The observation builder fills @FIELD
' placeholders with the columns of one service item and evaluates lines marked with # through
' Get_Calculo_SQL.
Imports ADODB
Imports System.Text.RegularExpressions
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Bibliotecas
Imports System.Management
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Module Funcoes

    ''' <summary>
    ''' Returns the billing settings in a table named SEL_NOTAS_FATURAMENTO_CONFIGURACOES. On error
    ''' the same DataSet is still returned, so callers must cope with a missing or empty table.
    ''' </summary>
    Public Function Get_Configuracoes_Faturamento() As System.Data.DataSet

        Dim Ds_Retorno As New DataSet
        Dim Ars_Registros As New ADODB.Recordset
        Try

            With frm_Principal
                .st_Status.Text = "Aguarde... Carregando Configurações de Emissão NF."
                Dim Ds_Where As String = "CD_CONFIGURACAO > 0"

                .st_Status.Text = "Aguarde... Verificando se Existe Configuração."
                ' When Busca_Count returns more than zero for the current company and branch, only
                ' their rows are loaded. Otherwise the filter stays CD_CONFIGURACAO > 0, and rows
                ' of every company and branch with a positive code are loaded.
                If Busca_Count("TBL_NOTAS_FATURAMENTO_CONFIGURACOES", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial) > 0 Then
                    Ds_Where = Ds_Where & " AND CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial
                End If

                ' The column list is what callers can read from the result. A column added here
                ' must also exist in the SEL_NOTAS_FATURAMENTO_CONFIGURACOES view, or the query
                ' fails and Trata_Erros is called.
                Set_Data_Pesquisa("SELECT X_GERA_REGRA_OBS_EMISSAO_ENTRADA, X_VALIDAR_CREDITO_PEDIDO_IMPORTADO, X_REPROCESSAR_IRRF_NF, X_OBSERVACAO_ITEM_CONTRATO_VINCULADO, X_OBRIGATORIO_VEICULO_MONTAGEM_CARGA, X_OBRIGATORIO_TRANSPORTADOR, X_OBRIGATORIO_VEICULO, X_GERAR_CODIGO_NOME_CLIENTE_OBS_NF, X_EXIBIR_DADOS_ESTOQUE_ITEM_NF, X_GERAR_EQUIPAMENTOS_ORDEM_SERVICO_CONTRATO, X_GERAR_MENSAGEM_SIMPLES_NACIONAL_AUTOMATICO, X_DETALHAR_CUSTOS_AUTOMATICAMENTE, X_VALIDAR_DT_SERVIDOR_VALIDADE_CONTRATO, X_FILTRAR_DT_LOGIN_VL_VARIAVEL_CONTRATO, X_DEVOLUCAO_SERVICO, X_INFORMAR_DATA_CONFERENCIA_ENTREGA, X_VALIDAR_MELHOR_DIA_FORMA_PAGAMENTO, X_AJUSTAR_DATA_HORA_SAIDA_AUTOMATICAMENTE, " &
                             "CD_SERIE_PADRAO_NF, DS_SERIE_PADRAO_NF, CD_SERIE_PADRAO_CONTRATO, DS_SERIE_PADRAO_CONTRATO, DS_CME_PADRAO_CONTRATO, CD_CME_PADRAO_CONTRATO, DS_CME_PADRAO_CONTRATO, CD_TIPO_DOCUMENTO_IMPORTAR_OUTRAS_NF, DS_TIPO_DOCUMENTO_IMPORTAR_OUTRAS_NF, DS_ESPECIE, DS_MARCA, X_CME_SERVICO_CONTRATO, X_VALIDA_ESTOQUE, X_SOLICITA_MENSAGEM_CANCELAMENTO_NF, X_EXPORTAR_OBS_CONTRATO, X_ALERTAR_VOLUME_NOTA_ESTA_ZERADO, X_DEDUZIR_PR_DESCONTO_FINANCEIRO, X_FILTRAR_DT_LOGIN_VL_FIXO_CONTRATO," &
                                   "X_VALIDAR_MELHOR_DIA_FORMA_PAGAMENTO_OUTRAS_NF, X_VALIDAR_PENDENCIA_FINANCEIRA_MONTAGEM_CARGA, X_ALERTA_PRODUTO_INATIVO_OUTRAS_NOTAS, X_IMPORTAR_IPI_XML_NFE_CADASTRO_PRODUTO, X_VALIDAR_PENDENCIA_FINANCEIRA_PEDIDO_IMPORTADO, NR_DIAS_AVISO_ULTIMA_VENDA, X_IMPORTAR_FRETE_NF_DEVOLUCAO, INFORMAR_DADOS_NF_PRODUTOR_RURAL_OBS_OUTRAS_NF, X_GERAR_OBSERVACAO_REGRA_AUTOMATICO, X_EXPORTAR_OBS_VALOR_FIXO_CONTRATO_NF, X_EXPORTAR_OBS_VALOR_VARIAVEL_CONTRATO_NF, CD_SERIE_PADRAO_NFS, X_REVALIDAR_BLOQUEAR_VENDAS_PRAZO, X_FILTRAR_DATA_INICIAL_CONTRATO, X_REVALIDAR_FRETE_OUTROS_ORIGEM, X_GERA_PDF_DANFE_TABELA_AUXILIAR, X_BUSCAR_NOTAS_QTD_VINCULADO_CONTRATO, X_ATUALIZA_CONTRATO_DE_ACORDO_COM_INDICE, X_VALIDAR_PENDENCIA_FINANCEIRA_ORCAMENTO_IMPORTADO, X_VALIDAR_CREDITO_ORCAMENTO_IMPORTADO, NR_IND_PRES, X_PERMITIR_DESCONTO_CONDICAO_ESPECIAL_SUPERIOR_USUARIO, X_UTILIZA_DESTINO_OPERACAO FROM DBO.SEL_NOTAS_FATURAMENTO_CONFIGURACOES WHERE " &
                             Ds_Where, Ds_Retorno, "SEL_NOTAS_FATURAMENTO_CONFIGURACOES", 0)
                Dim X_Condicao As String = String.Empty

                .st_Status.Text = "Pronto."
            End With
            Get_Configuracoes_Faturamento = Ds_Retorno
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name(), "", Nothing)
            Get_Configuracoes_Faturamento = Ds_Retorno
        End Try
    End Function
    ''' <summary>
    ''' Verifica se uma entidade está inativa
    ''' </summary>
    Public Function Get_Entidade_Inativa(ByVal CodEntidade As Integer, ByVal Ds_Formulario As String) As Boolean
        'Busca a situação do cliente
        Get_Entidade_Inativa = True
        Try
            Dim X_Nome As String = String.Empty
            ' The lookup result is compared as text, so a bit column is expected to come back as
            ' "False" or "True".
            Dim X_Ativo As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name(), Ds_Formulario, "X_ATIVO", "TBL_ENTIDADES", "CD_ENTIDADE = " & CodEntidade, "", "", False)
            ' The result is False, after the message, only when X_ATIVO reads exactly "False". An
            ' active entity, a missing row, any other text or an error all leave the result True,
            ' so False is the case that blocks the copy.
            If X_Ativo = "False" Then
                MsgBox("Não é possível realizar a cópia do registro atual. " & vbNewLine & vbNewLine & "CLIENTE INATIVO", vbInformation, My.Application.Info.Title)
                Get_Entidade_Inativa = False
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name(), "", Nothing)
        End Try
    End Function
    ''' <summary>
    ''' Returns the entity's default wallet, payment method, price table, seller, carrier, freight
    ''' and currency for the current company, in table SEL_ENTIDADES_DADOS_PADROES. A non-numeric
    ''' code returns an empty DataSet without any query.
    ''' </summary>
    Public Function Get_Configuracoes_Padrao_Entidade(ByVal Cod_Entidade As String) As System.Data.DataSet

        Dim Ds_Retorno As New DataSet
        Dim Ars_Registros As New ADODB.Recordset
        Try
            If Not IsNumeric(Cod_Entidade) Then Get_Configuracoes_Padrao_Entidade = Ds_Retorno : Exit Function
            With frm_Principal
                .st_Status.Text = "Aguarde... Carregando Configurações Padrão Entidade."
                Set_Data_Pesquisa("SELECT CD_CARTEIRA, CD_FORMA_PAGAMENTO, CD_TABELA_PRECO, CD_VENDEDOR, CD_TRANSPORTADOR, CD_FRETE, CD_MOEDA, DS_CARTEIRA, DS_FORMA_PAGAMENTO, DS_TABELA_PRECO, DS_VENDEDOR, DS_TRANSPORTADOR, DS_FRETE, DS_MOEDA " &
                             "FROM DBO.SEL_ENTIDADES_DADOS_PADROES WHERE CD_EMPRESA = " & Codigo_Empresa & " AND CD_ENTIDADE = " & Cod_Entidade, Ds_Retorno, "SEL_ENTIDADES_DADOS_PADROES", 0)
                Dim X_Condicao As String = String.Empty

                .st_Status.Text = "Pronto."
            End With
            Get_Configuracoes_Padrao_Entidade = Ds_Retorno
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name(), "", Nothing)
            Get_Configuracoes_Padrao_Entidade = Ds_Retorno
        End Try
    End Function
    ''' <summary>
    ''' Fills the two ByRef rules for one configuration and supplier state. With no matching row,
    ''' both keep the values the caller passed in. The minimum rule also keeps the caller's value
    ''' when its column is NULL, while DS_REGRA_MARKUP is copied as read.
    ''' </summary>
    Public Sub Get_Regra_Markup_UF(ByVal Cod_Configuracao As Integer, ByVal DS_UF_Fornecedor As String, ByRef Ds_Regra_Markup_Minimo As String,
                                ByRef Ds_Regra_Markup As String)
        Try
            Dim X_Condicao As String = String.Empty
            Dim Ars_Registros As New ADODB.Recordset
            With Ars_Registros
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                ' Apostrophes in the state are doubled so the value stays inside the SQL string
                ' literal. For example, D'X is sent as 'D''X'.
                X_Condicao = "SELECT DS_REGRA_MARKUP, DS_REGRA_MARKUP_MINIMO FROM DBO.SEL_EMPRESAS_FILIAIS_CONFIGURACOES_MARKUP_UF WHERE CD_ID_CONFIGURACAO = " &
                    Cod_Configuracao & "  AND DS_UF = '" & Replace(DS_UF_Fornecedor, "'", "''") & "'"
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name(), "", Ars_Registros, X_Condicao)
                X_Condicao = String.Empty
                If .RecordCount > 0 Then
                    Ds_Regra_Markup = !DS_REGRA_MARKUP.Value
                    ' IIf evaluates both branches before choosing, so both field reads always run.
                    Ds_Regra_Markup_Minimo = IIf(Not IsDBNull(!DS_REGRA_MARKUP_MINIMO.Value), !DS_REGRA_MARKUP_MINIMO.Value, Ds_Regra_Markup_Minimo)
                End If
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                Ars_Registros = Nothing
            End With
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name(), "", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Verifica se houve alteração de custos no valor
    ''' </summary>
    ''' <param name="Cod_Material">Codigo Material</param>
    Public Function Get_Custo_Pendente(ByVal Cod_Material As String) As Boolean
        ' The result defaults to False. That value is returned for a non-numeric code, for a count
        ' of zero and after an error.
        Get_Custo_Pendente = False
        Try
            If Not IsNumeric(Cod_Material) Then Exit Function
            With frm_Principal : .st_Status.Text = "Aguarde... Pesquisando Custo Pendente do Material - " & Cod_Material : End With
            Dim Ars_Registros As New ADODB.Recordset
            Dim Sql As String = ""

            With Ars_Registros
                .ActiveConnection = ConexaoBd.CnBanco : .CursorLocation = CursorLocationEnum.adUseClient
                ' Kardex cost rows whose CD_CONTADOR is NULL count as pending for this material,
                ' company and branch. COUNT(*) always returns one row, so the result becomes True
                ' only when TOTAL is above zero.
                Sql = "SELECT COUNT(*) AS TOTAL FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO WHERE CD_CONTADOR IS NULL AND CD_MATERIAL = " & Cod_Material & " AND CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name(), "", Ars_Registros, Sql)
                Sql = String.Empty
                If .RecordCount > 0 Then
                    If !TOTAL.Value > 0 Then Get_Custo_Pendente = True
                End If
                .Close()
                Ars_Registros = Nothing
            End With
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name(), "", Nothing)
        End Try
    End Function
    ''' <summary>
    ''' Loads DS_REGRA_OBS and X_UTILIZA_DADOS_ADICIONAIS for the form whose Name equals
    ''' DS_NOMEFORM, in table SEL_FORMULARIOS. The match uses the form's Name property, not its
    ''' caption.
    ''' </summary>
    Public Function Get_Configuracoes_Programa(ByVal Formulario As System.Windows.Forms.Form) As System.Data.DataSet

        Dim Ds_Retorno As New DataSet
        Dim Ars_Registros As New ADODB.Recordset
        Try

            With frm_Principal
                .st_Status.Text = "Aguarde... Carregando Configurações do Programa."
                Set_Data_Pesquisa("SELECT DS_REGRA_OBS, X_UTILIZA_DADOS_ADICIONAIS FROM DBO.SEL_FORMULARIOS WHERE DS_NOMEFORM = '" & Formulario.Name & "'", Ds_Retorno, "SEL_FORMULARIOS", 0)
                Dim X_Condicao As String = String.Empty

                .st_Status.Text = "Pronto."
            End With
            Get_Configuracoes_Programa = Ds_Retorno
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name(), "", Nothing)
            Get_Configuracoes_Programa = Ds_Retorno
        End Try
    End Function
    ''' <summary>
    ''' Regra de OBS para Lancamentos de Serviços de Contratos ou OS
    ''' </summary>
    ''' <param name="Cod_Lancamento">Codigo LAnçamento</param>
    ''' <param name="Cod_Item">Codigo Item</param>
    Public Function Get_Regra_OBS_Ordem_Servico(ByVal Cod_Lancamento As String, ByVal Cod_Item As String, ByVal Ds_Observacao As String, ByVal Ds_Regra_OS As String) As String
        Dim Obs1 As String = ""
        Dim Obs2 As String = ""
        Dim X_OBS As String = ""
        Dim DS_Formula As String = ""
        Dim Vetor_Campos_Produtos() As String
        ReDim Vetor_Campos_Produtos(0)
        Dim X_Index As Long = 0
        Try
            ' Returns an empty string without querying when either code is not numeric.
            If Not IsNumeric(Cod_Lancamento) Or Not IsNumeric(Cod_Item) Then Get_Regra_OBS_Ordem_Servico = Obs2 : Exit Function
            Dim Ars_Servicos As New ADODB.Recordset : Dim X_Produtos As String = ""

            With frm_Principal : .st_Status.Text = "Aguarde... Pesquisando Regra Observações Serviços." : End With
            With Ars_Servicos
                .ActiveConnection = ConexaoBd.CnBanco : .CursorLocation = CursorLocationEnum.adUseClient
                ' Text columns are wrapped in ISNULL(...,'') so they arrive as empty text instead
                ' of NULL. The emission date is split into ANO, MES and DIA so a rule can place
                ' @DIA, @MES and @ANO separately.
                X_Produtos = "SELECT CD_SERVICO, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, " &
                            "ISNULL(DS_IDENTIFICACAO_DOT,'') AS DS_IDENTIFICACAO_DOT, ISNULL(DS_IDENTIFICACAO_FOGO,'') AS DS_IDENTIFICACAO_FOGO, ISNULL(DS_MATRICULA,'') AS DS_MATRICULA, ISNULL(DS_MODELO,'') AS DS_MODELO, " &
                            "ISNULL(DS_MARCA,'') AS DS_MARCA, YEAR(DT_EMISSAO) AS ANO, MONTH(DT_EMISSAO) AS MES, DAY(DT_EMISSAO) AS DIA " &
                            "FROM DBO.SEL_ORDEM_SERVICO_SERVICOS WHERE CD_ORDEM = " & Cod_Lancamento & " AND CD_ITEM = " & Cod_Item
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name(), "", Ars_Servicos, X_Produtos)
                X_Produtos = String.Empty
                If .RecordCount > 0 Then
                    Dim Ds_Quantidade As String = 0
                    Dim Ds_Vl_Unitario As String = 0
                    Dim Ds_Vl_Total As String = 0
                    Dim Ds_Identificacao_DOT As String = 0
                    Dim Ds_Identificacao_Fogo As String = 0
                    Dim Ds_Matricula As String = 0

                    ' A blank rule leaves Obs1 empty. The function then returns an empty string,
                    ' not Ds_Observacao.
                    If Not Trim(Ds_Regra_OS) = "" Then
                        ' The rule is split on vbCr only. With CRLF line endings, every later line
                        ' starts with vbLf, and those characters are removed just before
                        ' returning.
                        Obs1 = Ds_Regra_OS : Dim Vetor_Linhas() As String = Split(Obs1, vbCr)

                        ' A rule of two or more lines is handled line by line, so formula lines
                        ' and text lines can be mixed. A one-line rule takes the Else branch and
                        ' is checked for # only after its placeholders are filled.
                        If Vetor_Linhas.Length > 1 Then
                            Obs1 = ""
                            For Contador_Linhas = 0 To Vetor_Linhas.Length - 1
                                ' A line containing # is a formula. Its placeholders are filled,
                                ' the whole line is evaluated by Get_Calculo_SQL, and only the
                                ' computed result is kept in the text.
                                If Vetor_Linhas(Contador_Linhas).IndexOf("#") >= 0 Then
                                    '....fórmula (COM IDENTIFICACAO DE CAMPOS PARA SUBSTITUICAO)
                                    DS_Formula = Replace(Vetor_Linhas(Contador_Linhas), "#", "")

                                    ' The name array is rebuilt and reordered by
                                    ' Ordena_Vetor_String_Por_Tamanho for each formula line.
                                    ReDim Vetor_Campos_Produtos(.Fields.Count - 1)
                                    X_Index = 0
                                    'Faço uma cópia de todos os campos para o Vetor de Campos
                                    For Contador = 0 To .Fields.Count - 1 : Vetor_Campos_Produtos(Contador) = .Fields(Contador).Name : Next
                                    'Reorganizo o Vetor de Itens Alteráveis do Produto
                                    For Each Item In Ordena_Vetor_String_Por_Tamanho(Vetor_Campos_Produtos)
                                        Vetor_Campos_Produtos(X_Index) = Item : X_Index = X_Index + 1 : Next
                                    'Parte para a substituição dos campos pelos respectivos valores de acordo com o Tipo da Variável.
                                    For Max_Campo = 0 To Vetor_Campos_Produtos.Length - 1
                                        For Max_Campo_Fórmula = 0 To Vetor_Campos_Produtos.Length - 1
                                            If Vetor_Campos_Produtos(Max_Campo_Fórmula) = .Fields(Max_Campo).Name Then
                                                Dim X_Campo As String = .Fields(Max_Campo).Name
                                                Dim X_Valor_Campo As String = .Fields(Max_Campo).Value
                                                Dim X_Tipo As String = .Fields(Max_Campo).Type

                                                ' Decimal and numeric columns are formatted with
                                                ' "Standard", which adds group separators and two
                                                ' decimals in the current culture. Other types,
                                                ' including the integer ANO, MES and DIA, are
                                                ' inserted as their plain text value.
                                                Select Case .Fields(Max_Campo).Type.ToString()
                                                    Case "adDecimal", "adNumeric" 'Numérico
                                                        DS_Formula = Replace(DS_Formula, "@" & Vetor_Campos_Produtos(Max_Campo_Fórmula), Format(CDbl(.Fields(Max_Campo).Value), "Standard"))
                                                    Case Else ' Texto
                                                        DS_Formula = Replace(DS_Formula, "@" & Vetor_Campos_Produtos(Max_Campo_Fórmula), .Fields(Max_Campo).Value)
                                                End Select
                                            End If
                                        Next
                                    Next Max_Campo
                                    ' Take a culture that groups with . and uses , for decimals. A
                                    ' VL_UNITARIO of 1234.5 is formatted as 1.234,50, then turned
                                    ' into 1234.50 here, so @VL_UNITARIO*2# reaches
                                    ' Get_Calculo_SQL as 1234.50*2. Dots inside substituted text
                                    ' are stripped as well.
                                    DS_Formula = Replace(DS_Formula, ".", "") : DS_Formula = Replace(DS_Formula, ",", ".") : DS_Formula = Get_Calculo_SQL(DS_Formula)
                                    ' Each result is appended after a space. Surplus spaces are
                                    ' collapsed before returning.
                                    Obs1 = Obs1 & " " & DS_Formula

                                Else
                                    'Parte de Preparações dos Campos.
                                    ReDim Vetor_Campos_Produtos(.Fields.Count - 1)
                                    X_Index = 0
                                    'Faço uma cópia de todos os campos para o Vetor de Campos
                                    For Contador = 0 To .Fields.Count - 1 : Vetor_Campos_Produtos(Contador) = .Fields(Contador).Name : Next
                                    'Reorganizo o Vetor de Itens Alteráveis do Produto
                                    For Each Item In Ordena_Vetor_String_Por_Tamanho(Vetor_Campos_Produtos)
                                        Vetor_Campos_Produtos(X_Index) = Item : X_Index = X_Index + 1 : Next

                                    ' A text line is appended to Obs1, and the replacements below
                                    ' then run over all of Obs1, including text added by earlier
                                    ' lines.
                                    If Trim(Obs1) = "" Then Obs1 = Vetor_Linhas(Contador_Linhas) Else Obs1 = Obs1 & " " & Vetor_Linhas(Contador_Linhas)

                                    'Parte para a substituição dos campos pelos respectivos valores de acordo com o Tipo da Variável.
                                    For Max_Campo = 0 To Vetor_Campos_Produtos.Length - 1
                                        For Max_Campo_Cliente = 0 To Vetor_Campos_Produtos.Length - 1
                                            ' When the first column is replaced, a space is also
                                            ' prepended to Obs1. These leading spaces are removed
                                            ' later by the trim and the space-collapsing regex.
                                            If Max_Campo = 0 Then
                                                If Vetor_Campos_Produtos(Max_Campo_Cliente) = .Fields(Max_Campo).Name Then
                                                    Dim Ds_Tipo As String = .Fields(Max_Campo).Type.ToString()
                                                    Select Case Ds_Tipo
                                                        Case "adDecimal", "adNumeric" 'Numérico
                                                            Obs1 = " " & Replace(Obs1, "@" & Vetor_Campos_Produtos(Max_Campo_Cliente), Format(CDbl(.Fields(Max_Campo).Value), "Standard"))
                                                        Case Else ' Texto
                                                            Obs1 = " " & Replace(Obs1, "@" & Vetor_Campos_Produtos(Max_Campo_Cliente), .Fields(Max_Campo).Value)
                                                    End Select
                                                End If
                                            Else
                                                If Vetor_Campos_Produtos(Max_Campo_Cliente) = .Fields(Max_Campo).Name Then
                                                    Dim Ds_Tipo As String = .Fields(Max_Campo).Type.ToString()
                                                    Select Case Ds_Tipo
                                                        Case "adDecimal", "adNumeric" 'Numérico
                                                            Obs1 = Replace(Obs1, "@" & Vetor_Campos_Produtos(Max_Campo_Cliente), Format(CDbl(.Fields(Max_Campo).Value), "Standard"))
                                                        Case Else ' Texto
                                                            Obs1 = Replace(Obs1, "@" & Vetor_Campos_Produtos(Max_Campo_Cliente), .Fields(Max_Campo).Value)
                                                    End Select
                                                End If
                                            End If
                                        Next
                                    Next Max_Campo
                                End If
                            Next
                        Else
                            'Parte de Preparações dos Campos.
                            ReDim Vetor_Campos_Produtos(.Fields.Count - 1)
                            X_Index = 0
                            'Faço uma cópia de todos os campos para o Vetor de Campos
                            For Contador = 0 To .Fields.Count - 1 : Vetor_Campos_Produtos(Contador) = .Fields(Contador).Name : Next
                            'Reorganizo o Vetor de Itens Alteráveis do Produto
                            For Each Item In Ordena_Vetor_String_Por_Tamanho(Vetor_Campos_Produtos)
                                Vetor_Campos_Produtos(X_Index) = Item : X_Index = X_Index + 1 : Next
                            'Parte para a substituição dos campos pelos respectivos valores de acordo com o Tipo da Variável.
                            For Max_Campo = 0 To .Fields.Count - 1
                                For Max_Campo_Produto = 0 To Vetor_Campos_Produtos.Length - 1
                                    If Vetor_Campos_Produtos(Max_Campo_Produto) = .Fields(Max_Campo).Name Then
                                        Dim Ds_Tipo As String = .Fields(Max_Campo).Type.ToString()
                                        Select Case Ds_Tipo
                                            Case "adDecimal", "adNumeric" 'Numérico
                                                Obs1 = Replace(Obs1, "@" & Vetor_Campos_Produtos(Max_Campo_Produto), Format(CDbl(.Fields(Max_Campo).Value), "Standard"))
                                            Case Else ' Texto
                                                Obs1 = Replace(Obs1, "@" & Vetor_Campos_Produtos(Max_Campo_Produto), .Fields(Max_Campo).Value)
                                        End Select
                                    End If
                                Next
                            Next
                        End If
                    End If
                    'Faz Regra Observação
                    If Not Trim(Obs1) = "" Then
                        With frm_Principal : .st_Status.Text = "Aguarde... Pesquisando Regra Observações Impostos." : End With

                        ' Rule text that still contains # after substitution is evaluated as a
                        ' whole, with the same dot and comma conversion used for formula lines.
                        If Obs1.IndexOf("#") >= 0 Then
                            Obs1 = Replace(Obs1, "#", "") : Obs1 = Replace(Obs1, ".", "") : Obs1 = Replace(Obs1, ",", ".") : Obs1 = Get_Calculo_SQL(Obs1)
                        End If

                        Obs2 = Ds_Observacao

                        ' Any existing copy of " " & Obs1 is removed before the rule text is
                        ' appended. Calling again with an observation that already ends in the
                        ' same text then does not repeat it. For example, "Pedido 5 Placa ABC"
                        ' with Obs1 "Placa ABC" stays "Pedido 5 Placa ABC".
                        Obs2 = Replace(Obs2, " " & Obs1, "")
                        Obs2 = Obs2 & " " & Obs1
                        If Trim(X_OBS) = "" Then X_OBS = Obs2 Else X_OBS = X_OBS & " " & Obs2
                    End If
                End If
                ' The recordset is closed only if Abrir_RecordSet left it open.
                If Ars_Servicos.State = ADODB.ObjectStateEnum.adStateOpen Then Ars_Servicos.Close()
                Ars_Servicos = Nothing
            End With
            If Not Trim(X_OBS) = "" Then
                ' This removes the vbLf left at the start of each line by splitting on vbCr alone.
                Obs2 = Replace(X_OBS, vbLf, "")
                ' Runs of spaces collapse to one and the ends are trimmed, so "  Placa   ABC "
                ' becomes "Placa ABC".
                Obs2 = Trim(Regex.Replace(Obs2, " +", " "))
            End If
            With frm_Principal : .st_Status.Text = "Pronto." : End With
            Get_Regra_OBS_Ordem_Servico = Obs2
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name(), "", Nothing)
            ' After an error, whatever Obs2 holds at that point is returned. It is empty unless
            ' the error came after Ds_Observacao was merged in.
            Get_Regra_OBS_Ordem_Servico = Obs2
        End Try
    End Function
End Module

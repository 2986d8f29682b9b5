' Helper functions for the point-of-sale module. They look up a seller's commission rate and an
' entity's state, check the CFOP on the items of a sale, and load the branch's financial settings.
' They also check whether a header discount is allowed and find or register management reports on
' the fiscal printer. The database helpers build a SQL string, open an ADODB recordset on the
' shared ConexaoBd.CnBanco connection through Procedures.Abrir_RecordSet (or fill a DataSet
' through Set_Data_Pesquisa), read the fields they need and close it. Several write a progress
' message to frm_Principal.st_Status. Errors go to Trata_Erros with the method name, and a
' fallback value is returned in place of the exception; Get_Relatorio returns "" without
' reporting.
Imports ADODB
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports nMivorio.Configuracoes
Imports nMivorio.SATCFe
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios


Partial Module Funcoes

#Region "Funções"

#Region "Compras"

    ''' <summary>
    ''' Returns the commission rate for an item. It uses the item's own rate when that rate is a
    ''' positive number, and otherwise the rate of the seller Cod_Vendedor read from TBL_ENTIDADES.
    ''' </summary>
    Public Function Get_Comissao_Vendedor_Produto_Servico(ByVal Cod_Vendedor As String, ByVal Pr_Comissao_Produto_Servico As String, ByVal X_Servico As Boolean) As String
        ' Starts as the item's rate, so that value comes back whenever the seller lookup is
        ' skipped, finds no row or fails.
        Dim Res_Comissao As String = Pr_Comissao_Produto_Servico

        Try
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Comissão do Vendedor."

            ' A non-numeric item rate returns 0 at once, with no query. The status text set above
            ' is left as it is.
            If Not IsNumeric(Pr_Comissao_Produto_Servico) Then
                Res_Comissao = 0
                Return Res_Comissao
            End If

            ' The string is compared as a number. Only a rate of zero or below falls back to the
            ' seller, so "3" is returned unchanged while "0" triggers the lookup.
            If Pr_Comissao_Produto_Servico <= 0 Then
                ' A non-numeric seller code skips the query, and the item's rate (zero or below at
                ' this point) is returned.
                If IsNumeric(Cod_Vendedor) Then
                    Dim Rst As New ADODB.Recordset
                    Dim Sql As String = ""

                    With Rst
                        .ActiveConnection = ConexaoBd.CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient
                        ' State 1 is the ADO open state; an already open recordset is closed
                        ' before it is reopened with the new query.
                        If .State = 1 Then .Close()

                        ' The X_VENDEDOR = 1 condition means an entity not flagged as a seller
                        ' yields no row, and the item's rate is kept.
                        Sql = "SELECT PR_COMISSAO FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & Cod_Vendedor & " AND X_VENDEDOR = 1"

                        Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, "", Rst, Sql)
                        Sql = String.Empty

                        ' Only the first row's PR_COMISSAO is taken when a row exists.
                        If .RecordCount > 0 Then
                            Res_Comissao = .Fields("PR_COMISSAO").Value
                        End If

                        .Close()
                    End With

                    Rst = Nothing
                End If
            End If

            Get_Comissao_Vendedor_Produto_Servico = Res_Comissao

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, _
                             "", Nothing)
            ' On error the value held so far is returned: the item's rate, or the seller's rate if
            ' it was already read.
            Get_Comissao_Vendedor_Produto_Servico = Res_Comissao
        End Try

    End Function

#End Region

#Region "Entidades"

    ''' <summary>
    ''' Returns the state (DS_UF) of entity Cd_Entidade from SEL_ENTIDADES_UF, or "" when the query
    ''' fails. The form's name is passed along to Abrir_RecordSet and Trata_Erros.
    ''' </summary>
    Public Function Busca_UF_Entidades(ByVal Formulario As Form, ByVal Cd_Entidade As Long) As String

        Try
            Dim Rst As New ADODB.Recordset
            Dim Sql As String = ""
            Dim D_U_F As String = ""

            With Rst
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' Cd_Entidade is a Long, so the value placed in the SQL is always a plain number.
                Sql = "SELECT DS_UF FROM DBO.SEL_ENTIDADES_UF WHERE (CD_ENTIDADE = " & Cd_Entidade & ")"

                Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Formulario.Name, Rst, Sql)
                Sql = String.Empty

                ' Only the first row is read; an entity with no row leaves D_U_F as "" and the
                ' recordset is still closed below.
                If .RecordCount > 0 Then
                    D_U_F = .Fields("DS_UF").Value
                End If

                .Close()
            End With

            Rst = Nothing

            Busca_UF_Entidades = D_U_F

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, _
                             Formulario.Name, Nothing)
            ' Any exception gives "", the same result as an entity with no row, so callers cannot
            ' tell the two apart from the return value.
            Busca_UF_Entidades = ""

        End Try

    End Function

#End Region

#Region "Vendas"

    ''' <summary>
    ''' Checks that each row of table or view Tabela, optionally narrowed by Filtro, has a CFOP. It
    ''' returns True when all rows do and False when any row lacks one. An empty table name or an
    ''' exception also ends in False, the Boolean default.
    ''' </summary>
    Public Function Busca_CFOP_Lancamento(ByVal Tabela As String, ByVal Filtro As String) As Boolean

        Try
            ' Exit Function with no result assigned returns False before any query runs.
            If Len(Tabela) = 0 Then Exit Function

            Dim Rst As New ADODB.Recordset
            Dim Sql As String = ""

            ' Starts True, so an empty result set, with no rows to check, passes.
            Dim Ok_CFOP As Boolean = True

            With Rst
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Filtro must be a complete SQL condition without the WHERE keyword. A blank or
                ' spaces-only Filtro selects the whole table.
                If Trim(Filtro) <> "" Then
                    Sql = "SELECT CD_ITEM, DS_CFOP, CD_MATERIAL, DS_MATERIAL FROM " & Tabela & " WHERE " & Filtro
                Else
                    Sql = "SELECT CD_ITEM, DS_CFOP, CD_MATERIAL, DS_MATERIAL FROM " & Tabela

                End If

                Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, "", Rst, Sql)
                Sql = String.Empty

                If .RecordCount > 0 Then
                    .MoveFirst()

                    ' The loop does not stop at the first bad row. Every item without a CFOP gets
                    ' its own message box before False is returned.
                    While Not .EOF
                        If Not IsDBNull(.Fields("DS_CFOP").Value) Then
                            ' A CFOP stored as "0" counts as not informed, the same as the null
                            ' handled in the Else branch.
                            If .Fields("DS_CFOP").Value = "0" Then
                                MsgBox("Existem CFOP não Informados no Lançamento." & vbNewLine & _
                                       "Item: " & .Fields("CD_ITEM").Value & vbNewLine & _
                                       "Produto: " & .Fields("CD_MATERIAL").Value & " - " & .Fields("DS_MATERIAL").Value, _
                                       MsgBoxStyle.Critical, _
                                       My.Application.Info.Title)
                                Ok_CFOP = False
                            End If
                        Else
                            MsgBox("Existem CFOP não Informados no Lançamento." & vbNewLine & _
                                   "Item: " & .Fields("CD_ITEM").Value & vbNewLine & _
                                   "Produto: " & .Fields("CD_MATERIAL").Value & " - " & .Fields("DS_MATERIAL").Value, _
                                   MsgBoxStyle.Critical, _
                                   My.Application.Info.Title)
                            Ok_CFOP = False
                        End If

                        .MoveNext()
                    End While
                End If

                .Close()
            End With

            Rst = Nothing

            ' Only reached after the whole result set has been scanned and closed.
            Return Ok_CFOP

        Catch Ex As Exception
            ' After the error is reported the function ends without assigning a result, so the
            ' caller receives False.
            Call Trata_Erros(Ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, _
                             "", Nothing)

        End Try

    End Function

#End Region

#Region "Financeiro"

    ''' <summary>
    ''' Builds the SELECT for SEL_FINANCEIRO_CONFIGURACOES for the branch and company held in
    ''' Variaveis.Codigo_Filial and Variaveis.Codigo_Empresa at call time. No return type is
    ''' declared, so the String comes back typed as Object.
    ''' </summary>
    Public Function RetornarSqlPesquisaConfiguracoesFinanceiras()
        ' Only three columns get ISNULL defaults: DS_GRUPO_FORMA_PAGAMENTO becomes '', and the
        ' DS_CLASSIFICACAO_PESQUISA_CONTA_CTB_BAIXA_CR and _CP columns become '1' and '2'. All
        ' other columns return their stored nulls, and code reading them by name depends on this
        ' column list.
        Return "SELECT ISNULL(DS_GRUPO_FORMA_PAGAMENTO, '') AS DS_GRUPO_FORMA_PAGAMENTO, " & _
       "NR_CASAS_DECIMAIS_PERCENTUAL_CUSTO, DS_CONTA_CORRENTE_PADRAO_CHQ_EMITIDO, DS_CONTA_CORRENTE_TRF_PADRAO_CHQ_EMITIDO, " & _
       "DS_HISTORICO_CTB_PADRAO_CHQ_EMITIDO, DS_CONTA_CORRENTE_TRF_PADRAO_CHQ_RECEBIDO, CD_CONTA_CORRENTE_PADRAO_CHQ_EMITIDO, " & _
       "CD_CONTA_CORRENTE_TRF_PADRAO_CHQ_EMITIDO, CD_HISTORICO_CTB_PADRAO_CHQ_EMITIDO, CD_CONTA_CORRENTE_TRF_PADRAO_CHQ_RECEBIDO, " & _
       "X_OBRIGATORIO_CONTA_CORRENTE_TRANSFERENCIA_CHEQUES, X_DEDUZIR_DESCONTO_CUSTO_CR, X_DEDUZIR_DESCONTO_CUSTO_CP, " & _
       "X_LANCAR_JUROS_DIFERENCA_TITULO_AGRUPADO_ORIGEM, X_EXIBIR_CHEQUES_RECEBIDOS_CONCILIACAO, CD_FILIAL, CD_EMPRESA, " & _
       "CD_CONTA_CTB_ADIANTAMENTO, CD_CONTA_CTB_ADIANTAMENTO_FORNECEDOR, " & _
       "X_PERMITIR_AGRUPAR_TITULOS_MESES_EMISSAO_DIFERENTES, " & _
       "ISNULL(DS_CLASSIFICACAO_PESQUISA_CONTA_CTB_BAIXA_CR,'1') AS DS_CLASSIFICACAO_PESQUISA_CONTA_CTB_BAIXA_CR, " & _
       "ISNULL(DS_CLASSIFICACAO_PESQUISA_CONTA_CTB_BAIXA_CP,'2') AS DS_CLASSIFICACAO_PESQUISA_CONTA_CTB_BAIXA_CP, " & _
       "X_VERIFICAR_PENDENCIAS_FINANCEIRA_GRUPO_ENTIDADE, DS_IMPRESSORA_PADRAO_CHEQUE, " & _
       "X_EXIBIR_DEVOLUCOES_RAZAO_DUPLICATAS_CR, X_PERMITIR_AGRUPAR_TITULOS_MESES_DIFERENTES, X_HISTORICO_OBRIGATORIO_CR, " & _
       "X_HISTORICO_OBRIGATORIO_CP, X_EXIBIR_CHEQUES_RELATORIOS, X_EXIBIR_ADIANTAMENTO_RELATORIOS, " & _
       "X_PESQUISAR_DADOS_HISTORICO_CLIENTES, X_PESQUISAR_DADOS_HISTORICO_FORNECEDOR, X_ALERTA_CR_PENDENTE_BAIXAR_CP, " & _
       "X_ALERTA_CP_PENDENTE_BAIXAR_CR, NR_METODO_ADIANTAMENTO_DEVOLUCAO_NF, X_CONTROLAR_VENDEDOR_AGRUPAMENTO_FATURA, " & _
       "X_TRANSFERENCIA_FINANCEIRA_AUTOMATICA_DEVOLUCAO_NF, PR_JUROS_PADRAO, PR_MULTA_PADRAO, " & _
       "X_REGRA_PAGAMENTO_RECEBIMENTO_MAIOR, X_CONTA_DEBITO_OBRIGATORIO, X_CONTA_CREDITO_OBRIGATORIO, " & _
       "X_DESDOBRAR_CUSTOS_PARCELAS, X_DETALHAR_CUSTOS_LANCAMENTO_DIARIO_AUTOMATICAMENTE, " & _
       "X_DETALHAR_CUSTOS_CONTAS_APAGAR_AUTOMATICAMENTE, X_DETALHAR_CUSTOS_CONTAS_ARECEBER_AUTOMATICAMENTE, " & _
       "X_CONTROLE_AUTORIZACAO_PAGAMENTO, X_BLOQUEAR_NOSSO_NUMERO_IMPRESSAO_BOLETOS, X_RECALCULAR_PARCELAS, " & _
       "X_EXIBIR_PRODUTOS_DUPLICATA, CD_CARTEIRA_BOLETO_AGRUPADO, CD_FORMA_PAGAMENTO_BOLETO_AGRUPADO, " & _
       "DS_CARTEIRA_BOLETO_AGRUPADO, DS_FORMA_PAGAMENTO_BOLETO_AGRUPADO, CD_CONVENIO_BOLETO_AGRUPADO, " & _
       "DS_CONVENIO_BOLETO_AGRUPADO, NR_RISCO_BAIXO, NR_RISCO_ALTO, NR_RISCO_MEDIO, CD_MOEDA_PADRAO, " & _
       "CD_CONTA_CORRENTE_PADRAO, CD_CONTA_CONTABIL_PADRAO, CD_HISTORICO_PADRAO, DS_MOEDA_PADRAO, " & _
       "DS_CONTA_CORRENTE_PADRAO, DS_CONTA_CONTABIL_PADRAO, DS_HISTORICO_PADRAO, CD_MOEDA_PADRAO_CP, " & _
       "CD_CONTA_CORRENTE_PADRAO_CP, CD_CONTA_CONTABIL_PADRAO_CP, CD_HISTORICO_PADRAO_CP, " & _
       "DS_MOEDA_PADRAO_CP, DS_CONTA_CORRENTE_PADRAO_CP, DS_CONTA_CONTABIL_PADRAO_CP, " & _
       "DS_HISTORICO_PADRAO_CP, CD_CONTA_CTB_CLIENTE_EXTERIOR, " & _
       "X_OBRIGATORIO_CONTA_CORRENTE_ENTRADA_BAIXA_CHEQUE_RECEBIDO, NR_PADRAO_EXIBIR_CHEQUE_RECEBIDO, " & _
       "X_VALIDAR_MELHOR_DIA_FORMA_PAGAMENTO, X_EXIBE_SITUACAO_BAIXA_TITULO, " & _
       "X_SUGERIR_DATA_LANCAMENTO_DESDOBRO_IGUAL_LCTO, X_NUMERO_NFSE_AGRUPAMENTO_FATURA, " & _
       "NR_METODO_GERAR_TRANSFERENCIA_BAIXA_CHEQUE, X_EXIBIR_CENTRO_CUSTO_CONTA_GERENCIAL_BAIXA_MULTIPLA, " & _
       "NR_DIAS_VALIDADE_ANALISE_CREDITO, X_CONTABLIZA_MULTA_SEPARADO_BAIXA, " & _
       "X_PADRAO_BAIXAR_ADIANTAMENTO_BAIXA_MULTIPLA, X_EXPORTAR_REFERENTE_MOVIMENTACAO_CHQ_RECEBIDO, " & _
       "X_COPIAR_DESDOBRO_COPIAR_REGISTRO, X_COPIAR_OBSERVACOES_TITULO_BAIXA_CHEQUE, " & _
       "X_GERA_PARCELAS_AUTOMATICAMENTE_LANCAMENTO_CONTAS_PAGAR_RECEBER, " & _
       "X_PERMITE_BAIXA_TITULO_CHEQUE_VALOR_DIFERENTE, CD_CARTEIRA_PADRAO_CHEQUES_RECEBIDOS, " & _
       "X_SOLICITA_IMPRESSAO_RECIBO, X_DESDOBRAR_CUSTO_AUTOMATICAMENTE_ORIGEM_LANCAMENTO_DIARIO, " & _
       "NR_METODO_RECALCULAR_PARCELAS, X_DETALHAR_CUSTOS_TRANSFERENCIA_CONTAS_CORRENTES_AUTOMATICAMENTE, " & _
       "X_ABRIR_CUSTOS_AUTOMATICAMENTE_CP, X_ABRIR_CUSTOS_AUTOMATICAMENTE_CR, NR_DIAS_DATA_BASE_JUROS_MULTA, " & _
       "X_PERMITE_EXCLUSAO_CHEQUES_VINCULADOS_BAIXA, X_BAIXAR_TITULOS_RECEBIMENTO_VIA_TEF, " & _
       "X_GERAR_CR_OPERADORA_CARTAO_BAIXA_VIA_TEF, X_AGRUPAR_LANCAMENTOS_BAIXA_MULTIPLA_VIA_TEF FROM " & _
       "DBO.SEL_FINANCEIRO_CONFIGURACOES WHERE CD_FILIAL = " & Variaveis.Codigo_Filial & _
       " AND CD_EMPRESA = " & Variaveis.Codigo_Empresa
    End Function

    ''' <summary>
    ''' Loads the financial settings for the current branch and company into a new DataSet, in a
    ''' table named SEL_FINANCEIRO_CONFIGURACOES, through Set_Data_Pesquisa.
    ''' </summary>
    Public Function Get_Configuracoes_Financeiras() As DataSet
        Dim Result As New DataSet
        Dim Rst As New ADODB.Recordset

        Try
            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações Financeiras."

            ' The query text is built at this moment, so a change to the branch or company
            ' variables takes effect on the next call.
            Call Set_Data_Pesquisa(RetornarSqlPesquisaConfiguracoesFinanceiras, Result, "SEL_FINANCEIRO_CONFIGURACOES", 0)

            frm_Principal.st_Status.Text = "Pronto."

            Get_Configuracoes_Financeiras = Result

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, _
                             "", Nothing)
            ' On failure the same DataSet object is still returned, holding whatever was filled
            ' before the error. The status text stays on the loading message.
            Get_Configuracoes_Financeiras = Result
        End Try

    End Function

#End Region

#Region "Relatórios Gerenciais"

    ''' <summary>
    ''' Finds the management report named Ds_Relatorio on the configured fiscal printer and
    ''' registers it when absent. The result is a slot number for Pririro, Epson and Gertec, the
    ''' name itself for Daruma, and "" or "0" when the lookup or registration fails.
    ''' </summary>
    Public Function Get_Relatorio(ByVal Ds_Relatorio As String) As String
        Try

            ' Tabela is a String that holds either a slot number or a report name, and it starts
            ' as "0". Because the module allows loose typing, Tabela + 1 adds numerically, so "4"
            ' + 1 stores "5". A printer model that matches no Case returns "0".
            Dim Tabela As String = 0
            Dim Posicao As Long = 0

            '-----------------------------------------------------------------------------
            ' Pesquisando Relatório Gerencial...
            '-----------------------------------------------------------------------------
            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro     ' Pririro
                    ' Preallocated buffer of 660 spaces that the printer call fills with the list
                    ' of registered reports.
                    Dim Relatorios As String = Space(660)

                    'Funcao para verificar os relatorios gerenciais cadastrados em MFD
                    'O protótipo da função Pririro_FI_VerificaRelatorioGerencialMFD é:
                    'int Pririro_FI_VerificaRelatorioGerencialMFD(char *Relatorios) 
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_VerificaRelatorioGerencialMFD(Relatorios)

                    '-----------------------------------------------------------------------------
                    ' Verificar Se Relatório Existe.
                    '-----------------------------------------------------------------------------
                    If Trim(Relatorios) <> "" Then
                        '-----------------------------------------------------------------------------
                        ' Repostas da função: uma string de retorno contendo os dados do relatório pesquisado.
                        ' A resposta é organizada em vetores divididos por vírgula.
                        ' A análise de retorno das informações é proveniente de um vetor que possui um espaço em 
                        ' branco onde se encontra as informações correspondente ao relatório procurado. Se o relatório esta cadastrado, 
                        ' o mesmo é inserido nesse espaço.
                        'Exemplo:
                        ' Retorno: 01,02 ,03 ,04 ,      ,05 , ... , 20
                        ' 
                        ' No exemplo acima, o relatório número 03, foi inserido na posição 5 do vetor.

                        '-----------------------------------------------------------------------------
                        ' Verifica Débito Existe
                        '-----------------------------------------------------------------------------
                        If Relatorios.IndexOf(Ds_Relatorio) >= 0 Then
                            Dim TabelaGerencial As String()
                            Dim i As Long

                            ' The slot is the 1-based position of the first comma field containing
                            ' the name; a name in the third field gives "3". The match is by
                            ' substring, so a shorter name inside a longer registered one also
                            ' matches.
                            TabelaGerencial = Split(Relatorios, ",")

                            For i = 0 To (TabelaGerencial.Length - 1)
                                '-----------------------------------------------------------------------------
                                ' Posição Débito Encontrada
                                '-----------------------------------------------------------------------------
                                If TabelaGerencial(i).IndexOf(Ds_Relatorio) >= 0 Then
                                    Tabela = i + 1
                                    Exit For
                                End If
                            Next
                        Else
                            Dim TabelaGerencial As String()
                            Dim i As Long

                            TabelaGerencial = Split(Relatorios, ",")

                            ' Starting at 0 means that, when every field is blank, the report is
                            ' registered in slot 1.
                            Tabela = 0

                            For i = 0 To (TabelaGerencial.Length - 1)
                                ' A field counts as used when its 17 characters from position 5
                                ' are not blank. The last used field sets Tabela, so fields 1 to 4
                                ' in use gives 4, then 5 after the increment. Blank gaps before
                                ' that field are not reused.
                                If Trim(Mid(TabelaGerencial(i), 5, 17)) <> "" Then
                                    Tabela = i + 1
                                End If
                            Next
                            Tabela = Tabela + 1

                            ' Efetua Gravação do Relatório
                            Variaveis.iRetorno = Pririro_ECF.Pririro_FI_NomeiaRelatorioGerencialMFD(Tabela, Ds_Relatorio)
                            ' Any return other than 1 from the naming call makes the result "0".
                            If Variaveis.iRetorno <> 1 Then Tabela = 0
                        End If
                    End If

                    '-----------------------------------------------------------------------------
                    ' Caso Não Exista o Relatório Faz a Criação
                    '-----------------------------------------------------------------------------
                    If Not IsNumeric(Tabela) Then Tabela = 1

                Case ModeloImpressora.Daruma  ' Daruma
                    ' This model's buffer is 360 characters.
                    Dim Relatorios As String = Space(360)

                    ' Função para verificar os relatórios gerenciais cadastrados
                    ' O protótipo da função rLerRG_ECF_Daruma é:
                    ' int rLerRG_ECF_Daruma( char *szNomeRelatorio ) 
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.rLerRG_ECF_Daruma(Relatorios)

                    ' An empty answer from the printer leaves the Select with Tabela still "0",
                    ' and nothing is registered.
                    If Trim(Relatorios) = "" Then Exit Select
                    '-----------------------------------------------------------------------------
                    ' Verifica Se Relatório Já Existe
                    '-----------------------------------------------------------------------------
                    If Relatorios.IndexOf(Ds_Relatorio) >= 0 Then
                        ' For this model the report name itself is returned, not a slot number.
                        Tabela = Ds_Relatorio
                    Else
                        ' Efetua Gravação do Relatório
                        Variaveis.iRetorno = Daruma_ECF_FrameWork.confCadastrar_ECF_Daruma("RG", Ds_Relatorio, "|")

                        If Variaveis.iRetorno <> 1 Then
                            ' A failed registration gives "" for this model, where Pririro and
                            ' Gertec give "0".
                            Tabela = ""
                        Else
                            Tabela = Ds_Relatorio
                        End If
                    End If

                Case ModeloImpressora.Epson  ' Epson
                    ' This model's table is read as 20 fixed records of 21 characters each, in a
                    ' 421-character buffer.
                    Dim Relatorios As String = Space(421)

                    ' Verifica na Impressora se existem relatórios já cadastrados
                    Variaveis.iRetorno = Epson_ECF.EPSON_Obter_Tabela_Relatorios_Gerenciais(Relatorios)

                    '-----------------------------------------------------------------------------
                    ' Verifica se Já Existe o Relatório Cadastrado
                    '-----------------------------------------------------------------------------
                    Tabela = ""
                    ' A blank answer leaves Tabela as "", which the IsNumeric check below turns
                    ' into 1.
                    If Trim(Relatorios) <> "" Then
                        ' Efetua Leitura Relatório Gerencial.

                        If Relatorios.IndexOf(Ds_Relatorio) >= 0 Then
                            ' Record i starts at 1 + 21 × (i − 1), so record 3 starts at position
                            ' 43. The first record that contains the name gives the slot. If none
                            ' does, Tabela stays "" and becomes 1 below.
                            Posicao = 1
                            '-----------------------------------------------------------------------------
                            ' Relatório Encontrado
                            '-----------------------------------------------------------------------------
                            For i As Long = 1 To 20
                                If Mid(Relatorios, Posicao, 21).IndexOf(Ds_Relatorio) >= 0 Then
                                    Tabela = i
                                    Exit For
                                End If

                                Posicao = Posicao + 21
                            Next i
                        Else
                            ' Verifica Espaço Livre Para Gravação
                            Posicao = 3
                            ' The free-slot scan reads 15 characters from position 3 of each
                            ' record (3, 24, 45, …) and keeps the last non-blank record as the
                            ' highest slot in use.
                            Tabela = ""
                            For i As Long = 1 To 20
                                If Trim(Mid(Relatorios, Posicao, 15)) <> "" Then
                                    Tabela = i
                                End If

                                Posicao = Posicao + 21
                            Next i
                            ' When a record is in use, this gives the next slot: records 1 to 6 in
                            ' use gives 7. When no record had text, Tabela is still "", the
                            ' addition raises, and the Catch returns "".
                            Tabela = Tabela + 1
                            ' Only the name is passed to the configure call; the slot computed
                            ' above is not sent to the printer.
                            Variaveis.iRetorno = Epson_ECF.EPSON_Config_Relatorio_Gerencial(Ds_Relatorio)
                            ' For Epson a nonzero return from the configure call sends Tabela to
                            ' 1, while the Pririro and Gertec branches treat 1 as the success
                            ' code.
                            If Variaveis.iRetorno <> 0 Then
                                Tabela = 1
                            End If
                        End If
                    End If

                    ' Caso Não Existe o Relatório Faz a Criação
                    If Not IsNumeric(Tabela) Then Tabela = 1

                ' Gertec is driven through the same Pririro calls, buffer size and slot logic as
                ' case 1; the two branches need to change together to stay alike.
                Case ModeloImpressora.PririroUsb   ' Gertec
                    ' Same 660-character buffer as the ModeloImpressora.Pririro case.
                    Dim Relatorios As String = Space(660)
                    ' Função para verificar os relatórios gerenciais cadastrados em MFD
                    ' O protótipo da função Pririro_FI_VerificaRelatorioGerencialMFD é:
                    ' int Pririro_FI_VerificaRelatorioGerencialMFD(char *Relatorios) 
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_VerificaRelatorioGerencialMFD(Relatorios)

                    ' Repostas da função: uma string de retorno contendo os dados do relatório pesquisado.
                    ' A resposta é organizada em vetores divididos por vírgula.
                    ' A análise de retorno das informações é proveniente de um vetor que possui um espaço em 
                    ' branco onde se encontra as informações correspondente ao relatório procurado. Se o relatório esta cadastrado, 
                    ' o mesmo é inserido nesse espaço.
                    'Exemplo:
                    ' Retorno: 01,02 ,03 ,04 ,      ,05 , ... , 20
                    ' 
                    ' No exemplo acima, o relatório número 03, foi inserido na posição 5 do vetor.

                    If Trim(Relatorios) <> "" Then
                        ' ----------------------------------------------------------------------------
                        ' Verifica Se Relatório Já Existe no Equipamento
                        ' ----------------------------------------------------------------------------
                        If Relatorios.IndexOf(Ds_Relatorio) >= 0 Then
                            ' Posição Débito Encontrada
                            Dim TabelaGerencial As String()
                            Dim i As Long

                            ' The slot is the 1-based index of the first comma field containing
                            ' the name, as in the first case.
                            TabelaGerencial = Split(Relatorios, ",")

                            For i = 0 To (TabelaGerencial.Length - 1)
                                If TabelaGerencial(i).IndexOf(Ds_Relatorio) >= 0 Then
                                    Tabela = i + 1
                                    Exit For
                                End If
                            Next i
                        Else
                            Dim TabelaGerencial As String()
                            Dim i As Long
                            TabelaGerencial = Split(Relatorios, ",")
                            ' Starting at 0 makes slot 1 the choice when no field has text from
                            ' position 5 onward.
                            Tabela = 0

                            For i = 0 To (TabelaGerencial.Length - 1)
                                If Trim(Mid(TabelaGerencial(i), 5, 17)) <> "" Then
                                    Tabela = i + 1
                                End If
                            Next

                            Tabela = Tabela + 1
                            Variaveis.iRetorno = Pririro_ECF.Pririro_FI_NomeiaRelatorioGerencialMFD(Tabela, Ds_Relatorio)
                            ' A naming call that does not return 1 gives "0", as in the first
                            ' case.
                            If Variaveis.iRetorno <> 1 Then Tabela = 0
                        End If
                    End If

                    ' Caso Não Existe o Relatório Faz a Criação
                    If Not IsNumeric(Tabela) Then Tabela = 1
            End Select

            ' The value is a slot number, a report name, "0" or 1, depending on the printer model
            ' and the path taken above.
            Get_Relatorio = Tabela

        Catch Ex As Exception
            ' Exceptions return "" without calling Trata_Erros, so the user sees no error message
            ' from this function.
            Get_Relatorio = ""
        End Try

    End Function

#End Region

#Region "Movimentação"

    ''' <summary>
    ''' Returns True, after warning the user, when the X_Bloquear_Desconto_Cabecalho_Item setting is
    ''' on and the item-level discount is above zero. The caller then blocks the header discount.
    ''' Otherwise it returns False.
    ''' </summary>
    Public Function Validar_Desconto_Cabecalho_Item(ByVal Campo_Desconto_Item As String) As Boolean
        Dim X_Desconto As Boolean = False

        Try
            ' A non-numeric discount is treated as "0", so the numeric comparison below cannot
            ' fail on it and never blocks.
            If Not IsNumeric(Campo_Desconto_Item) Then Campo_Desconto_Item = "0"

            frm_Principal.st_Status.Text = "Aguarde... Validando Desconto Cabeçalho."
            '-----------------------------------------------------------------------------
            ' Verifica Parametro
            '-----------------------------------------------------------------------------
            If Variaveis.X_Bloquear_Desconto_Cabecalho_Item Then
                ' The string is compared as a number: "3" blocks the discount, while "0" or a
                ' negative value does not.
                If Campo_Desconto_Item > 0 Then
                    X_Desconto = True
                    MsgBox("Lançamento Atual Possui Desconto no Detalhamento de Itens!" & vbNewLine & _
                           "Desconto Bloqueado de Acordo com as Configurações do Sistema.", _
                           MsgBoxStyle.Exclamation, _
                           My.Application.Info.Title)
                End If
            End If

            frm_Principal.st_Status.Text = "Pronto."

            Validar_Desconto_Cabecalho_Item = X_Desconto

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, _
                             "", Nothing)
            ' On error the flag as set so far is returned, and the status text stays on the
            ' validating message.
            Validar_Desconto_Cabecalho_Item = X_Desconto
        End Try

    End Function

#End Region

#End Region

End Module

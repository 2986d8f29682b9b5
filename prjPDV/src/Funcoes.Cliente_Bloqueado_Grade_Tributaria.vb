' Checks whether a customer may buy on credit, builds the tax-grid lookup for a product and entity
' pair, loads the order settings for the logged company and branch, and supplies the SQL text for
' the logged user's settings. The query methods open an ADODB recordset on the shared
' ConexaoBd.CnBanco connection with a client-side cursor, read what they need, and close it again.
' They report progress through frm_Principal.st_Status. Failures go to Trata_Erros, and the
' function then returns a fallback of False or an empty DataSet. Get_Grade_Tributaria chains three
' lookups in order: the product's grid code, the entity's classification, and then the grid items
' filtered by both.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.ApplicationServices
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports ADODB
Imports System.Runtime.InteropServices

Partial Module Funcoes
    ''' <summary>
    ''' Returns True when the sale may go ahead. It returns False only after the blocked-billing
    ''' message or when an exception is caught, so callers cannot tell an error apart from a blocked
    ''' customer.
    ''' </summary>
    Public Function Get_Cliente_Bloqueado(ByVal Formulario As Form, ByVal Cod_Forma_Pagamento As Long, ByVal Cod_Entidade As Long) As Boolean
        Try

            ' Order and quote forms skip the whole check when their own validation flag is off.
            ' Any form name not listed here falls to Case Else and is always checked.
            Select Case Formulario.Name
                Case "frm_Orcamentos", "frm_Orcamentos_Balcao"
                    If X_Validar_Vendas_APrazo_Orcamento = False Then Return True
                Case "frm_Pedidos", "frm_Pedidos_Balcao", "frm_Pedidos_Rapido"
                    If X_Validar_Vendas_APrazo_Pedidos = False Then Return True
                Case Else
            End Select

            Dim Sql_Customizado As String

            Dim RD_Relatorio As New ADODB.Recordset
            Dim Comando As String = ""
            Dim Mensagem As String = ""
            Dim Cd_Registro As String = ""
            Dim Cd_Condicao_Pagamento As Long
            Dim X_Alterar_Prazo_Pagamento As Boolean

            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissão Vendas à Prazo."

            With RD_Relatorio
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor makes RecordCount return the real number of rows. The
                ' RecordCount test further down depends on that count.
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Only payment forms with X_TEF and X_TEF_POS both zero match this query. Any TEF
                ' payment form returns no rows and therefore passes the check. Cod_Forma_Pagamento
                ' is a Long, so the value concatenated into the SQL is always numeric.
                Comando = "SELECT CD_TIPO_PAGAMENTO, X_TEF_POS " & _
                          "FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO " & _
                          "WHERE (CD_FORMA_PAGAMENTO = " & Cod_Forma_Pagamento & " AND X_TEF = 0 AND X_TEF_POS = 0)"

                ' Open is retried for as long as Get_DeadLock returns True. The loop ends on the
                ' first successful open or when Get_DeadLock gives up. In the second case the
                ' recordset stays closed, the reads below raise, and the outer handler returns
                ' False.
                While True
                    Try
                        .Open(Comando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                        Exit While
                    Catch ex As Exception
                        If Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod().Name, "", ex.Message & vbNewLine & "Comando: " & Comando) = False Then Exit While
                    End Try
                End While

                Comando = String.Empty

                If .RecordCount > 0 Then
                    ' Only a non-zero CD_TIPO_PAGAMENTO leads to the entity lookup; a zero skips
                    ' it and the function returns True. Busca_Campo_Tabela's result for
                    ' X_FATURAMENTO_BLOQUEADO is used directly as the condition.
                    If .Fields("CD_TIPO_PAGAMENTO").Value <> 0 Then
                        If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                              "", _
                                              "X_FATURAMENTO_BLOQUEADO", _
                                              "TBL_ENTIDADES", _
                                              "CD_ENTIDADE = " & Cod_Entidade, _
                                              "", _
                                              "", _
                                              False) Then
                            MsgBox("ATENÇÃO! FATURAMENTO BLOQUEADO PARA ESSE CLIENTE NAS VENDAS A PRAZO!", vbCritical, My.Application.Info.Title)
                            ' This early return skips the shared Close further down, so the
                            ' recordset has to be closed here first.
                            .Close()
                            Return False
                        End If
                    End If
                End If

                .Close()

            End With

            RD_Relatorio = Nothing

            Return True

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns a DataSet whose table SEL_GRADE_TRIBUTARIA_ITENS holds the matching tax-grid rows.
    ''' The DataSet is returned empty when either code is non-numeric, when the product is not
    ''' found, when the product has no grid code, or when an exception is caught. X_Entrada picks
    ''' between the customer and supplier classification and the CME column filter.
    ''' Nr_Tipo_Documento and Nr_Outras_Transacoes narrow the rows further.
    ''' </summary>
    Public Function Get_Grade_Tributaria(ByVal Formulario As Form, ByVal Cod_Filial_Destino As String, ByVal Cod_Entidade As String, ByVal Cod_Produto As String, ByVal Ds_UF_Entidade As String, ByVal X_Entrada As Boolean, ByVal Nr_Tipo_Documento As Long, ByVal Nr_Outras_Transacoes As Long) As DataSet
        Dim Ds_Pesquisa_Grade_Tributaria As New DataSet

        Try
            Dim Sql_Customizado As String
            Dim Cod_Grade_Tributaria As String = ""
            Dim Cd_Classificacao As String = ""


            ' Both codes are concatenated straight into SQL below, so rejecting non-numeric text
            ' keeps those WHERE clauses numeric.
            If Not IsNumeric(Cod_Entidade) Then Return Ds_Pesquisa_Grade_Tributaria
            If Not IsNumeric(Cod_Produto) Then Return Ds_Pesquisa_Grade_Tributaria


            Dim RD_Busca_Grade_Tributaria As New ADODB.Recordset
            Dim Comando As String = ""


            With RD_Busca_Grade_Tributaria
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                Comando = "SELECT AL_ICMS_DENTRO_UF, CD_GRADE_TRIBUTARIA, CD_GRADE_TRIBUTARIA_SUBGRUPO " & _
                          "FROM DBO.SEL_MATERIAIS WHERE CD_MATERIAL = " & Cod_Produto
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                Formulario.Name, _
                                RD_Busca_Grade_Tributaria, _
                                Comando)
                Comando = String.Empty
                If .RecordCount > 0 Then
                    Dim Aliquota_Icms As String = Convert.ToString(.Fields("AL_ICMS_DENTRO_UF").Value)

                    ' The product's own grid code wins over the subgroup's. For example,
                    ' CD_GRADE_TRIBUTARIA NULL with CD_GRADE_TRIBUTARIA_SUBGRUPO 7 gives grid 7.
                    ' Grid 12 with subgroup 7 gives 12. When neither value is numeric, the empty
                    ' DataSet is returned.
                    If Not (IsNumeric(.Fields("CD_GRADE_TRIBUTARIA").Value)) And _
                       Not (IsNumeric(.Fields("CD_GRADE_TRIBUTARIA_SUBGRUPO").Value)) Then
                        .Close()
                        RD_Busca_Grade_Tributaria = Nothing
                        Return Ds_Pesquisa_Grade_Tributaria
                    Else
                        If IsNumeric(.Fields("CD_GRADE_TRIBUTARIA").Value) Then

                            Cod_Grade_Tributaria = .Fields("CD_GRADE_TRIBUTARIA").Value
                        ElseIf IsNumeric(.Fields("CD_GRADE_TRIBUTARIA_SUBGRUPO").Value) Then

                            Cod_Grade_Tributaria = .Fields("CD_GRADE_TRIBUTARIA_SUBGRUPO").Value
                        End If
                    End If
                Else
                    .Close()
                    RD_Busca_Grade_Tributaria = Nothing
                    Return Ds_Pesquisa_Grade_Tributaria
                End If
                .Close()

            End With

            RD_Busca_Grade_Tributaria = Nothing

            ' A final guard on the grid code, because it is concatenated unquoted into the
            ' CD_GRADE filter.
            If Not IsNumeric(Cod_Grade_Tributaria) Then Return Ds_Pesquisa_Grade_Tributaria


            Dim RD_Pesquisa_Entidade As New ADODB.Recordset
            Dim Comando_Pesquisa_Entidade As String = ""

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados da Entidade."

            With RD_Pesquisa_Entidade
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                Comando = "SELECT AL_ICMS_DENTRO, CD_CLASSIFICACAO, CD_CLASSIFICACAO_FORNECEDOR, DS_UF, NR_IE, X_GRADE_TRIBUTARIA AS X_GRADE_TRIBUTARIA_CLASSIFICACAO, X_GRADE_TRIBUTARIA_FORNECEDOR AS X_GRADE_TRIBUTARIA_CLASSIFICACAO_FORNECEDOR " & _
                    "FROM DBO.SEL_ENTIDADES WHERE CD_ENTIDADE = " & Cod_Entidade
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                Formulario.Name, _
                                RD_Pesquisa_Entidade, _
                                Comando)
                Comando = String.Empty
                If .RecordCount > 0 Then
                    Dim Ds_UF_Entidade_DataBase As String

                    Dim X_Isento As Boolean
                    Dim Al_Icms_Dentro As String


                    X_Isento = (Convert.ToString(.Fields("NR_IE").Value) = "ISENTO")
                    Al_Icms_Dentro = Convert.ToString(.Fields("AL_ICMS_DENTRO").Value)
                    ' An outgoing document uses the customer classification, and an entry uses the
                    ' supplier classification. Each is used only when its X_GRADE_TRIBUTARIA flag
                    ' is True and the code is not NULL. Otherwise Cd_Classificacao stays empty,
                    ' and the query later demands CD_CLASSIFICACAO IS NULL. A missing entity row
                    ' also leaves it empty.
                    If X_Entrada = False Then
                        If Not IsDBNull(.Fields("X_GRADE_TRIBUTARIA_CLASSIFICACAO").Value) _
                            AndAlso .Fields("X_GRADE_TRIBUTARIA_CLASSIFICACAO").Value = True _
                            AndAlso Not IsDBNull(.Fields("CD_CLASSIFICACAO").Value) Then
                            Cd_Classificacao = .Fields("CD_CLASSIFICACAO").Value
                        End If
                    Else

                        If Not IsDBNull(.Fields("X_GRADE_TRIBUTARIA_CLASSIFICACAO_FORNECEDOR").Value) _
                            AndAlso .Fields("X_GRADE_TRIBUTARIA_CLASSIFICACAO_FORNECEDOR").Value = True _
                            AndAlso Not IsDBNull(.Fields("CD_CLASSIFICACAO_FORNECEDOR").Value) Then
                            Cd_Classificacao = .Fields("CD_CLASSIFICACAO_FORNECEDOR").Value
                        End If
                    End If

                End If
                .Close()

            End With

            RD_Pesquisa_Entidade = Nothing

            ' A blank UF argument is filled from the entity record, because the grid filter below
            ' always compares DS_UF.
            If Trim(Ds_UF_Entidade) = "" Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando UF Entidade."
                Ds_UF_Entidade = Busca_UF_Entidades(Formulario, Cod_Entidade)
            End If

            ' Only when the entity's UF differs from the UF shown in the main form is
            ' AL_ICMS_DENTRO read for the company's branch. That branch is the destination branch
            ' when one is given as a number, otherwise the logged branch.
            If frm_Principal.st_UF.Text <> Ds_UF_Entidade Then
                If Not IsNumeric(Cod_Filial_Destino) Then
                    Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                       "", _
                                       "AL_ICMS_DENTRO", _
                                       "SEL_EMPRESAS_FILIAIS", _
                                       "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, _
                                       "", _
                                       "", _
                                       False)
                Else
                    Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                       "", _
                                       "AL_ICMS_DENTRO", _
                                       "SEL_EMPRESAS_FILIAIS", _
                                       "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Cod_Filial_Destino, _
                                       "", _
                                       "", _
                                       False)
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Grade Tributária."

            ' The branch follows the same rule as above: the numeric Cod_Filial_Destino if given,
            ' else Codigo_Filial.
            Dim Sql_Pesquisa_Grade_Tributaria As String = "(CD_EMPRESA = " & Codigo_Empresa & ")"

            If Not IsNumeric(Cod_Filial_Destino) Then
                Sql_Pesquisa_Grade_Tributaria &= " AND (CD_FILIAL = " & Codigo_Filial & ")"
            Else
                Sql_Pesquisa_Grade_Tributaria &= " AND (CD_FILIAL = " & Cod_Filial_Destino & ")"
            End If

            ' Example: no classification, UF SP and grid 12 append " AND DS_UF = 'SP' AND CD_GRADE
            ' = 12 AND CD_CLASSIFICACAO IS NULL". With classification 3 the last part becomes
            ' "CD_CLASSIFICACAO = 3". Single quotes in the UF are doubled so the string literal
            ' stays closed.
            If Not IsNumeric(Cd_Classificacao) Then
                Sql_Pesquisa_Grade_Tributaria &= " AND DS_UF  = '" & Replace(Ds_UF_Entidade, "'", "''") & "' AND CD_GRADE = " & Cod_Grade_Tributaria & " AND CD_CLASSIFICACAO IS NULL"
            Else
                Sql_Pesquisa_Grade_Tributaria &= " AND DS_UF  = '" & Replace(Ds_UF_Entidade, "'", "''") & "' AND CD_GRADE = " & Cod_Grade_Tributaria & " AND CD_CLASSIFICACAO = " & Cd_Classificacao
            End If

            ' Only the value 1 adds a filter, requiring a simple-remittance CME. Any other value
            ' leaves the rows unfiltered on that column.
            Select Case Nr_Outras_Transacoes
                Case 1
                    Sql_Pesquisa_Grade_Tributaria &= " AND CD_CME_SIMPLES_REMESSA > 0"
            End Select

            ' An entry always requires an entry CME. An outgoing document requires a sale CME only
            ' when X_Validar_Natureza_Saida_Grade_Tributaria is set.
            If X_Entrada = True Then

                Sql_Pesquisa_Grade_Tributaria &= " AND CD_CME_ENTRADA > 0"
            Else

                If X_Validar_Natureza_Saida_Grade_Tributaria = True Then
                    Sql_Pesquisa_Grade_Tributaria &= " AND CD_CME_SAIDA > 0"
                End If
            End If

            ' This must follow the filter building, which tested the empty value to choose IS
            ' NULL. From here on "0" is used only as the literal CD_CLASSIFICACAO_ENTIDADE column
            ' in the SELECT, where an empty string would break the SQL.
            If Not IsNumeric(Cd_Classificacao) Then Cd_Classificacao = "0"
            ' With a document type, rows for that exact type and rows with no type both qualify.
            ' Ordering descending puts the exact match first, since SQL Server sorts NULL lowest.
            ' Example: type 55 returns the 55 rows before the NULL rows. ORDER BY is appended last
            ' because nothing may follow it in the WHERE text. Without a type, only rows with no
            ' type qualify.
            If Nr_Tipo_Documento > 0 Then
                Sql_Pesquisa_Grade_Tributaria &= " AND (CD_TIPODOCUMENTO = " & Nr_Tipo_Documento & " OR CD_TIPODOCUMENTO IS NULL) ORDER BY CD_TIPODOCUMENTO DESC"
            Else
                Sql_Pesquisa_Grade_Tributaria &= " AND (CD_TIPODOCUMENTO IS NULL)"
            End If

            ' The classification used is echoed back as a constant column, so callers see 0 when
            ' the grid row applies to no classification.
            Comando = "SELECT CD_GRADE, CD_ESTADO, " & Cd_Classificacao & " AS CD_CLASSIFICACAO_ENTIDADE, DS_UF, DS_OBSERVACOES, " & _
            "CD_CME_SIMPLES_REMESSA, DS_CME_SIMPLES_REMESSA, " & _
            "CD_CME_SAIDA, DS_CME_SAIDA, " & _
            "CD_CME_ENTRADA, DS_CME_ENTRADA, " & _
            "AL_ICMS, AL_ICMS_SUBST, AL_ICMS_MARGEM_LUCRO, " & _
            "NR_PERCENTUAL_RED_ICMS, NR_PERCENTUAL_RED_ICMSST, " & _
            "NR_MARGEM_SITUACAO_TRIBUTARIA, NR_MARGEM_SITUACAO_TRIBUTARIA_AJUSTAVEL, NR_MARGEM_LUCRO, " & _
            "VL_PAUTA, AL_PIS, AL_COFINS FROM DBO.SEL_GRADE_TRIBUTARIA_ITENS WHERE " & Sql_Pesquisa_Grade_Tributaria


            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Grade Tributária."
            ' Set_Data_Pesquisa is given the finished command, the DataSet to fill and the table
            ' name that callers read the rows from.
            Set_Data_Pesquisa(Comando, Ds_Pesquisa_Grade_Tributaria, "SEL_GRADE_TRIBUTARIA_ITENS", 0)

            Return Ds_Pesquisa_Grade_Tributaria
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
            Return Ds_Pesquisa_Grade_Tributaria
        End Try
    End Function

    ''' <summary>
    ''' Returns a DataSet with table TBL_CONFIGURACOES_PEDIDOS for the logged company and branch
    ''' (Codigo_Empresa, Codigo_Filial). The DataSet is empty if no row exists or an exception is
    ''' caught. The recordset is declared outside Try so it exists across the whole method.
    ''' </summary>
    Public Function Get_Configuracoes_Pedidos() As DataSet
        Dim Ds_Configuracoes As New DataSet
        Dim RD_Configuracoes As New ADODB.Recordset
        Try

            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações dos Pedidos."

            Dim Comando As String = ""

            Comando = "SELECT X_ATUALIZA_VALOR_VENDA_ALTERA_FORMA_PAGAMENTO, X_EXPORTAR_OBS_ORDEM_PRODUCAO, X_EXIBIR_DADOS_ESTOQUE, X_FINALIZA_ORDEM_PRODUCAO_GERADA, X_EXIBIR_ITENS_PESQUISA, " & _
                      "NR_REGISTROS_HISTORICO_ULTIMAS_VENDAS_PEDIDOS, X_GERAR_ITENS_ORDEM_ALFABETICA, X_VALIDA_ESTOQUE, X_USA_RESTRICAO, " & _
                      "X_OBS_CARTEIRA_NF, X_OBS_FORMA_PAGAMENTO_NF, X_OBS_VENDEDOR_NF, X_CALCULA_DESCONTO " & _
                      "FROM DBO.TBL_CONFIGURACOES_PEDIDOS WHERE CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa

            With RD_Configuracoes
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Same deadlock retry as the credit check: Open repeats while Get_DeadLock returns
                ' True. If Get_DeadLock gives up, Fill below runs against a closed recordset and
                ' the outer handler returns the empty DataSet.
                While True
                    Try
                        .Open(Comando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                        Exit While
                    Catch ex As Exception
                        If Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod().Name, "", ex.Message) = False Then Exit While
                    End Try
                End While

                Comando = String.Empty

                Dim Ds_Configuracoes_Adapter As New OleDbDataAdapter
                ' OleDbDataAdapter.Fill has an overload that copies an ADODB recordset's rows into
                ' a DataTable named by the last argument. No OleDb connection or command is needed
                ' for that.
                Ds_Configuracoes_Adapter.Fill(Ds_Configuracoes, RD_Configuracoes, "TBL_CONFIGURACOES_PEDIDOS")

                ' A State of 1 is adStateOpen, so Close is called only on a recordset that is
                ' still open.
                If .State = 1 Then .Close()
            End With

            RD_Configuracoes = Nothing

            Comando = String.Empty
            ' Resets the status bar only on success. The error path leaves the last "Aguarde..."
            ' text showing.
            frm_Principal.st_Status.Text = "Pronto."

            Return Ds_Configuracoes
        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            Return Ds_Configuracoes
        End Try
    End Function

    ''' <summary>
    ''' Only builds the SELECT text and runs nothing; the caller executes it. Codigo_Usuario is
    ''' concatenated unquoted, so the text is valid only while that value is numeric. Because the
    ''' text is built on each call, it always uses the current user code.
    ''' </summary>
    Public Function RetornarConsultaConfiguracoesUsuario() As String
        Return "SELECT X_PERMITIR_ABRIR_GAVETA_PDV, X_EXIBIR_COMPROMISSOS_PENDENTE, X_COMISSAO_ORCAMENTO, X_EDOC, X_EXIBIR_PENDENCIAS_FINANCEIRAS_ORCAMENTOS, " & _
                "NR_DIAS_LOGAR_SISTEMA, X_PERMITIR_GERAR_SOLICITACAO_TRF, X_PERMITIR_GERAR_SOLICITACAO_TRF_SEM_ESTOQUE, X_PERMITIR_GERAR_SOLICITACAO_TRF_DIFERENCA_ESTOQUE, " & _
                "CD_DEPARTAMENTO, DS_DEPARTAMENTO, " & _
                "X_PERMITIR_ALTERAR_DESCONTO_ORCAMENTO_NF, X_AUTORIZA_NF_ENTRADA_QTDE_DIFERENTE_OC, X_AUTORIZA_NF_ENTRADA_QTDE_DIFERENTE_OC, " & _
                "VL_MAXIMO_AVANCAR_SITUACAO_ORCAMENTOS, X_PERMITE_ALTERAR_VALOR_LIMITE_CREDITO, X_VISUALIZA_PRODUTO_INATIVOS, X_COPIAR_ORCAMENTO, X_EXIBIR_MARGEM_ORCAMENTOS, " & _
                "X_PERMITIR_VALOR_ABAIXO_MINIMO_CONDICOES_ESPECIAIS, X_USAR_PADRAO_PARCIAL_IMPORTAR_PEDIDO, X_PERMITIR_ZERAR_ITENS_ENTREGA_NF, CD_TIPO_ATENDIMENTO_OS_PADRAO, CD_GRUPO, NR_OPERACAO_CONFIRMAR_SITUACAO_NF, PR_MAXIMO_DESCONTO_SAIDAS, " & _
                "X_PERMITIR_DESCONTO_ITEM, X_PERMITIR_GERAR_LANCAMENTO_FINANCEIRO_UNICO_CR, X_ALTERA_ORCAMENTO_VENCIDO, X_ALTERA_REQUISICAO_PARCIAL, X_ALTERA_VALOR_REQUISICAO, X_PERMITIR_EDITAR_VALOR_MARKUP_CALCULADO, X_HABILITAR_FILTRO_ORCAMENTOS_PENDENTES, X_EXIBIR_CARACTERISTICA_PRODUTO_CONSULTA_ESTOQUE, " & _
                "X_SUGERIR_DATA_ATUAL_LOGIN, X_BAIXA_FINANCEIRO_COM_REMESSA, X_EXIBIR_ORCAMENTOS_PENDENTES_SOMENTE_FILIAL_LOGADA, X_EXIBIR_PEDIDOS_PENDENTES_SOMENTE_FILIAL_LOGADA, " & _
                "X_PERMITIR_DESBLOQUEAR_REGISTRO, X_PERMITIR_FUNCAO_ATUALIZAR_VL_UNITARIO, X_PERMITIR_INFORMAR_ALMOXARIFADO, X_PERMITIR_DIGITAR_QUANTIDADE_CONFERENCIA_ESTOQUE, X_PERMITE_NF_COMPRA_SEM_ORDEM_COMPRA, X_FINALIZAR_ENTRADA_TRANSFERENCIA, " & _
                "X_BLOQUEAR_TELA_REQUISICAO_AUTORIZACAO_PENDENTE, X_AUTORIZAR_REQUISICAO, X_MENSAGEM_REQUISICAO_PENDENTES, NR_SEGUNDOS_PESQUISA_REQUISICAO_PENDENTES, X_EXIBIR_SOMENTE_REQUISICAO_NAO_AUTORIZADOS, NR_MINIMO_CARACTER_PESQUISAS, NR_ESTILO_IMPRESSAO, NR_DESTINO_IMPRESSAO, X_BAIXAR_FINANCEIRO_DEVOLUCAO, " & _
                "X_PERMITIR_SELECIONAR_PROMOCAO, X_EXIBIR_CONFIGURAR_IMPRESSAO, X_EXIBIR_SOMENTE_ORCAMENTOS_NAO_AUTORIZADOS, NR_SEGUNDOS_PESQUISA_ORCAMENTOS_PENDENTES, X_MENSAGEM_ORCAMENTOS_PENDENTES, X_BLOQUEAR_TELA_AUTORIZACAO_PENDENTE, X_AUTORIZAR_ORCAMENTO, " & _
                "X_CONFERENCIA_PRODUTOS_OUTRAS_NF, X_CONFERENCIA_PRODUTOS, X_CONFERENCIA_PRODUTOS_NF_ENTRADA, X_CONFERENCIA_PRODUTOS_NF_ENTRADA_TRF, X_CONFERENCIA_PRODUTOS_NF_VENDA, X_CONFERENCIA_PRODUTOS_CONTAGEM, X_EXIBIR_PENDENCIAS_FINANCEIRAS_LANCAMENTO, " & _
                "X_UTILIZAR_FORMA_PAGAMENTO_TITULO_AGRUPAMENTO_FATURA, X_BAIXA_CHEQUE, NR_DIAS_ALTERAR_LANCAMENTOS, " & _
                "NR_METODO_PADRAO_AGRUPAMENTO_FATURA, X_PERMITIR_ALTERAR_OPCOES_AGRUPAMENTO_FATURA, " & _
                "X_CONTROLA_IMPRESSAO_NOTA_FISCAL, DS_IMPRESSORA_PADRAO_DANFE, X_PERMITIR_CONFIGURAR_COLUNAS, " & _
                "X_PERMITIR_BAIXAR_ADIANTAMENTO_ENTIDADE, X_PERMITIR_REIMPRIMIR_NOTA_FISCAL, X_AUTORIZA_PAGAMENTO, X_EXIBIR_COMPROMISSOS_OUTROS_USUARIOS, X_PERMITIR_CRIAR_COMPROMISSOS_OUTROS_USUARIOS, X_COMISSAO_NF, X_ALTERAR_CME, X_ALTERAR_ICMS, " & _
                "X_BLOQUEAR_GERAR_NF_AUTOMATICA, X_VISUALIZAR_TOTAL_ORDEM_SERVICO, NR_SEGUNDOS_PESQUISA_ORDEMCOMPRA_PENDENTES, " & _
                "NR_SEGUNDOS_PESQUISA_ESTOQUE_MINIMO, X_PERMITIR_COPIAR_NF_VENDA, X_PERMITIR_ALTERAR_FORMA_PGTO_REQUISICAO, X_PERMITIR_ALTERAR_CARTEIRA_REQUISICAO, X_ALTERA_VALOR_PRE_VENDA, NR_PERMISSAO_GERAR_MARKUP, X_SOLICITAR_SENHA_INTERNET_PROXY, X_PERMITE_LANCAR_PEDIDO_ORDEM_COMPRA_REPETIDA, X_AUTORIZA_ATIVAR_INATIVAR_CLIENTE, X_VENDEDOR, " & _
                "X_PERMITIR_ALTERAR_ORDEM_COMPRA_AUTORIZADA, X_PERMITE_IMPRIMIR_DANFE_CANCELADA, X_PERMITIR_GERAR_CONTAS_APAGAR_APARTIR_DA_PROJECAO_FINANCEIRA, X_PERMITE_CANCELAR_PEDIDO, X_PERMITE_IMPORTAR_ORDEM_COMPRA_PARCIALMENTE, X_PERMITE_FINALIZAR_CONFERENCIA_CEGA, X_SOLICITAR_BAIXA_ADIANTAMENTO_NFV, X_AUTORIZA_DESCONTO_TITULO_VENCIDO, " & _
                "NR_PERMISSAO_ACESSO_IMPRESSAO_RELATORIO_CONFERENCIA, X_PERMITE_ATUALIZAR_SITUACAO_TITULOS, X_ADMINISTRADOR, X_EXIBIR_ORDEM_SERVICO_PENDENTE, " & _
                "X_PERMITE_COPIAR_PEDIDO, X_PERMITE_IMPORTAR_MULTIPLAS_ORDENS, X_PERMITE_EXCLUSAO_MULTIPLA_BAIXA_TITULO, X_PERMITE_LIBERAR_VENDA_APRAZO, DS_PRIMEIRA_ABA_PAINEL_GERENCIAL, DS_SEGUNDA_ABA_PAINEL_GERENCIAL, DS_TERCEIRA_ABA_PAINEL_GERENCIAL, DS_QUARTA_ABA_PAINEL_GERENCIAL, X_PAINEL_FATURAMENTO_CLIENTES_MAIS_VENDAS, X_PAINEL_FATURAMENTO_PRODUTOS_MAIS_VENDAS, X_PAINEL_FATURAMENTO_FATURAMENTO_PRAZO_AVISTA, X_PAINEL_FATURAMENTO_FATURAMENTO_PERIODO, X_PAINEL_FATURAMENTO_ESTADOS_MAIS_VENDAS, X_PAINEL_FATURAMENTO_CIDADES_MAIS_VENDAS, X_PAINEL_FINANCEIRO_CONTAS_A_RECEBER, X_PAINEL_FINANCEIRO_CONTAS_A_PAGAR, X_PAINEL_FINANCEIRO_PRAZO_MEDIO_RECEBIMENTO, X_PAINEL_FINANCEIRO_PRAZO_MEDIO_PAGAMENTO, X_PERMITIR_AGRUPAR_FATURA_VENCIDA, X_PERMITE_AGRUPAR_FATURA_AGRUPADA, X_PAINEL_FATURAMENTO_FORMAS_PAGAMENTO, X_PAINEL_FINANCEIRO_BOLETOS_EMITIDOS, X_PAINEL_FINANCEIRO_CHEQUES_RECEBIDOS, X_PAINEL_FINANCEIRO_CHEQUES_EMITIDOS, " & _
                "X_PERMITE_ALTERAR_VALOR_UNITARIO_SAT, " & _
                "X_PERMITE_DESCONTO_ITEM_PDV, X_PERMITE_SUPRIMENTO, X_PERMITE_SANGRIA, X_CANCELA_ITEM_CUPOM_FISCAL, " & _
                "X_PERMITE_DESCONTO_PDV, X_PERMITE_FECHAMENTO_NFCESAT_DAV " & _
                "FROM DBO.SEL_USUARIOS_PESQUISA_SIMPLIFICADA WHERE CD_CODUSUARIO = " & Codigo_Usuario

    End Function

End Module

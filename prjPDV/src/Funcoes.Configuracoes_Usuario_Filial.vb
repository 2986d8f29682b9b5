' Loads user, branch-series, payment-method and branch settings from the database into DataSets,
' and also builds an EAN-13 character string, a check digit and a credit-limit summary line. Each
' loader shows a wait message in frm_Principal's status bar. It then opens a client-side,
' read-only ADODB recordset on the shared CnBanco connection, retrying while Get_DeadLock returns
' True, copies the rows into a named DataTable through OleDbDataAdapter.Fill, closes the recordset
' and sets the status back to "Pronto.". The filters come from Codigo_Usuario, Codigo_Filial and
' Codigo_Empresa, which are read here rather than passed in, so they must hold the current values
' before any loader runs. On any exception the loaders report through Trata_Erros and return
' whatever DataSet they had, possibly with no tables, so callers must check Tables.Count and table
' names before reading rows.
Imports System.Data.OleDb

Partial Module Funcoes


    ''' <summary>
    ''' Returns the current user's permission and preference flags as a DataSet whose single table
    ''' is named "TBL_USUARIOS". Callers read the columns by name from that table, so renaming or
    ''' removing a column in the SELECT below also means changing every reader.
    ''' </summary>
    Public Function Get_Configuracoes_Usuario() As DataSet

        ' Created before the Try so that the catch block can return it too; after a failure it may
        ' hold no tables at all.
        Dim lDs_Config_Usuario As New DataSet
        Dim lRs_Config_Usuario As New ADODB.Recordset
        Dim lSQL As String = ""

        Try

            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações do Usuário."

            ' The WHERE clause concatenates Codigo_Usuario straight into the text, so it must hold
            ' a numeric user code. With an unset or unknown code the query returns zero rows
            ' rather than raising an error.
            lSQL = "SELECT X_PERMITIR_ABRIR_GAVETA_PDV, " & _
                   "X_EXIBIR_COMPROMISSOS_PENDENTE, " & _
                   "X_COMISSAO_ORCAMENTO, " & _
                   "X_EDOC, " & _
                   "X_EXIBIR_PENDENCIAS_FINANCEIRAS_ORCAMENTOS, " & _
                   "NR_DIAS_LOGAR_SISTEMA, " & _
                   "X_PERMITIR_GERAR_SOLICITACAO_TRF, " & _
                   "X_PERMITIR_GERAR_SOLICITACAO_TRF_SEM_ESTOQUE, " & _
                   "X_PERMITIR_GERAR_SOLICITACAO_TRF_DIFERENCA_ESTOQUE, " & _
                   "CD_DEPARTAMENTO, " & _
                   "DS_DEPARTAMENTO, " & _
                   "X_PERMITIR_ALTERAR_DESCONTO_ORCAMENTO_NF, " & _
                   "X_AUTORIZA_NF_ENTRADA_QTDE_DIFERENTE_OC, " & _
                   "X_AUTORIZA_NF_ENTRADA_QTDE_DIFERENTE_OC, " & _
                   "VL_MAXIMO_AVANCAR_SITUACAO_ORCAMENTOS, " & _
                   "X_PERMITE_ALTERAR_VALOR_LIMITE_CREDITO, " & _
                   "X_VISUALIZA_PRODUTO_INATIVOS, " & _
                   "X_COPIAR_ORCAMENTO, " & _
                   "X_EXIBIR_MARGEM_ORCAMENTOS, " & _
                   "X_PERMITIR_VALOR_ABAIXO_MINIMO_CONDICOES_ESPECIAIS, " & _
                   "X_USAR_PADRAO_PARCIAL_IMPORTAR_PEDIDO, " & _
                   "X_PERMITIR_ZERAR_ITENS_ENTREGA_NF, " & _
                   "CD_TIPO_ATENDIMENTO_OS_PADRAO, " & _
                   "CD_GRUPO, " & _
                   "NR_OPERACAO_CONFIRMAR_SITUACAO_NF, " & _
                   "PR_MAXIMO_DESCONTO_SAIDAS, " & _
                   "X_PERMITIR_DESCONTO_ITEM, " & _
                   "X_PERMITIR_GERAR_LANCAMENTO_FINANCEIRO_UNICO_CR, " & _
                   "X_ALTERA_ORCAMENTO_VENCIDO, " & _
                   "X_ALTERA_REQUISICAO_PARCIAL, " & _
                   "X_ALTERA_VALOR_REQUISICAO, " & _
                   "X_PERMITIR_EDITAR_VALOR_MARKUP_CALCULADO, " & _
                   "X_HABILITAR_FILTRO_ORCAMENTOS_PENDENTES, " & _
                   "X_EXIBIR_CARACTERISTICA_PRODUTO_CONSULTA_ESTOQUE, " & _
                   "X_SUGERIR_DATA_ATUAL_LOGIN, " & _
                   "X_BAIXA_FINANCEIRO_COM_REMESSA, " & _
                   "X_EXIBIR_ORCAMENTOS_PENDENTES_SOMENTE_FILIAL_LOGADA, " & _
                   "X_EXIBIR_PEDIDOS_PENDENTES_SOMENTE_FILIAL_LOGADA, " & _
                   "X_PERMITIR_DESBLOQUEAR_REGISTRO, " & _
                   "X_PERMITIR_FUNCAO_ATUALIZAR_VL_UNITARIO, " & _
                   "X_PERMITIR_INFORMAR_ALMOXARIFADO, " & _
                   "X_PERMITIR_DIGITAR_QUANTIDADE_CONFERENCIA_ESTOQUE, " & _
                   "X_PERMITE_NF_COMPRA_SEM_ORDEM_COMPRA, " & _
                   "X_FINALIZAR_ENTRADA_TRANSFERENCIA, " & _
                   "X_BLOQUEAR_TELA_REQUISICAO_AUTORIZACAO_PENDENTE, " & _
                   "X_AUTORIZAR_REQUISICAO, " & _
                   "X_MENSAGEM_REQUISICAO_PENDENTES, " & _
                   "NR_SEGUNDOS_PESQUISA_REQUISICAO_PENDENTES, " & _
                   "X_EXIBIR_SOMENTE_REQUISICAO_NAO_AUTORIZADOS, " & _
                   "NR_MINIMO_CARACTER_PESQUISAS, " & _
                   "NR_ESTILO_IMPRESSAO, " & _
                   "NR_DESTINO_IMPRESSAO, " & _
                   "X_BAIXAR_FINANCEIRO_DEVOLUCAO, " & _
                   "X_PERMITIR_SELECIONAR_PROMOCAO, " & _
                   "X_EXIBIR_CONFIGURAR_IMPRESSAO, " & _
                   "X_EXIBIR_SOMENTE_ORCAMENTOS_NAO_AUTORIZADOS, " & _
                   "NR_SEGUNDOS_PESQUISA_ORCAMENTOS_PENDENTES, " & _
                   "X_MENSAGEM_ORCAMENTOS_PENDENTES, " & _
                   "X_BLOQUEAR_TELA_AUTORIZACAO_PENDENTE, " & _
                   "X_AUTORIZAR_ORCAMENTO, " & _
                   "X_CONFERENCIA_PRODUTOS_OUTRAS_NF, " & _
                   "X_CONFERENCIA_PRODUTOS, " & _
                   "X_CONFERENCIA_PRODUTOS_NF_ENTRADA, " & _
                   "X_CONFERENCIA_PRODUTOS_NF_ENTRADA_TRF, " & _
                   "X_CONFERENCIA_PRODUTOS_NF_VENDA, " & _
                   "X_CONFERENCIA_PRODUTOS_CONTAGEM, " & _
                   "X_EXIBIR_PENDENCIAS_FINANCEIRAS_LANCAMENTO, " & _
                   "X_UTILIZAR_FORMA_PAGAMENTO_TITULO_AGRUPAMENTO_FATURA, " & _
                   "X_BAIXA_CHEQUE, " & _
                   "NR_DIAS_ALTERAR_LANCAMENTOS, " & _
                   "NR_METODO_PADRAO_AGRUPAMENTO_FATURA, " & _
                   "X_PERMITIR_ALTERAR_OPCOES_AGRUPAMENTO_FATURA, " & _
                   "X_CONTROLA_IMPRESSAO_NOTA_FISCAL, " & _
                   "DS_IMPRESSORA_PADRAO_DANFE, " & _
                   "X_PERMITIR_CONFIGURAR_COLUNAS, " & _
                   "X_PERMITIR_BAIXAR_ADIANTAMENTO_ENTIDADE, " & _
                   "X_PERMITIR_REIMPRIMIR_NOTA_FISCAL, " & _
                   "X_AUTORIZA_PAGAMENTO, " & _
                   "X_EXIBIR_COMPROMISSOS_OUTROS_USUARIOS, " & _
                   "X_PERMITIR_CRIAR_COMPROMISSOS_OUTROS_USUARIOS, " & _
                   "X_COMISSAO_NF, " & _
                   "X_ALTERAR_CME, " & _
                   "X_ALTERAR_ICMS, " & _
                   "X_BLOQUEAR_GERAR_NF_AUTOMATICA, " & _
                   "X_VISUALIZAR_TOTAL_ORDEM_SERVICO, " & _
                   "NR_SEGUNDOS_PESQUISA_ORDEMCOMPRA_PENDENTES, " & _
                   "NR_SEGUNDOS_PESQUISA_ESTOQUE_MINIMO, " & _
                   "X_PERMITIR_COPIAR_NF_VENDA, " & _
                   "X_PERMITIR_ALTERAR_FORMA_PGTO_REQUISICAO, " & _
                   "X_PERMITIR_ALTERAR_CARTEIRA_REQUISICAO, " & _
                   "X_ALTERA_VALOR_PRE_VENDA, " & _
                   "NR_PERMISSAO_GERAR_MARKUP, " & _
                   "X_SOLICITAR_SENHA_INTERNET_PROXY, " & _
                   "X_PERMITE_LANCAR_PEDIDO_ORDEM_COMPRA_REPETIDA, " & _
                   "X_AUTORIZA_ATIVAR_INATIVAR_CLIENTE, " & _
                   "X_VENDEDOR, " & _
                   "X_PERMITIR_ALTERAR_ORDEM_COMPRA_AUTORIZADA, " & _
                   "X_PERMITE_IMPRIMIR_DANFE_CANCELADA, " & _
                   "X_PERMITIR_GERAR_CONTAS_APAGAR_APARTIR_DA_PROJECAO_FINANCEIRA, " & _
                   "X_PERMITE_CANCELAR_PEDIDO, " & _
                   "X_PERMITE_IMPORTAR_ORDEM_COMPRA_PARCIALMENTE, " & _
                   "X_PERMITE_FINALIZAR_CONFERENCIA_CEGA, " & _
                   "X_SOLICITAR_BAIXA_ADIANTAMENTO_NFV, " & _
                   "X_AUTORIZA_DESCONTO_TITULO_VENCIDO, " & _
                   "NR_PERMISSAO_ACESSO_IMPRESSAO_RELATORIO_CONFERENCIA, " & _
                   "X_PERMITE_ATUALIZAR_SITUACAO_TITULOS, " & _
                   "X_ADMINISTRADOR, " & _
                   "X_EXIBIR_ORDEM_SERVICO_PENDENTE, " & _
                   "X_PERMITE_COPIAR_PEDIDO, " & _
                   "X_PERMITE_IMPORTAR_MULTIPLAS_ORDENS, " & _
                   "X_PERMITE_EXCLUSAO_MULTIPLA_BAIXA_TITULO, " & _
                   "X_PERMITE_LIBERAR_VENDA_APRAZO, " & _
                   "DS_PRIMEIRA_ABA_PAINEL_GERENCIAL, " & _
                   "DS_SEGUNDA_ABA_PAINEL_GERENCIAL, " & _
                   "DS_TERCEIRA_ABA_PAINEL_GERENCIAL, " & _
                   "DS_QUARTA_ABA_PAINEL_GERENCIAL, " & _
                   "X_PAINEL_FATURAMENTO_CLIENTES_MAIS_VENDAS, " & _
                   "X_PAINEL_FATURAMENTO_PRODUTOS_MAIS_VENDAS, " & _
                   "X_PAINEL_FATURAMENTO_FATURAMENTO_PRAZO_AVISTA, " & _
                   "X_PAINEL_FATURAMENTO_FATURAMENTO_PERIODO, " & _
                   "X_PAINEL_FATURAMENTO_ESTADOS_MAIS_VENDAS, " & _
                   "X_PAINEL_FATURAMENTO_CIDADES_MAIS_VENDAS, " & _
                   "X_PAINEL_FINANCEIRO_CONTAS_A_RECEBER, " & _
                   "X_PAINEL_FINANCEIRO_CONTAS_A_PAGAR, " & _
                   "X_PAINEL_FINANCEIRO_PRAZO_MEDIO_RECEBIMENTO, " & _
                   "X_PAINEL_FINANCEIRO_PRAZO_MEDIO_PAGAMENTO, " & _
                   "X_PERMITIR_AGRUPAR_FATURA_VENCIDA, " & _
                   "X_PERMITE_AGRUPAR_FATURA_AGRUPADA, " & _
                   "X_PAINEL_FATURAMENTO_FORMAS_PAGAMENTO, " & _
                   "X_PAINEL_FINANCEIRO_BOLETOS_EMITIDOS, " & _
                   "X_PAINEL_FINANCEIRO_CHEQUES_RECEBIDOS, " & _
                   "X_PAINEL_FINANCEIRO_CHEQUES_EMITIDOS, " & _
                   "X_PERMITE_ALTERAR_VALOR_UNITARIO_SAT, " & _
                   "X_PERMITE_DESCONTO_ITEM_PDV, " & _
                   "X_PERMITE_SUPRIMENTO, " & _
                   "X_PERMITE_SANGRIA, " & _
                   "X_CANCELA_ITEM_CUPOM_FISCAL, " & _
                   "X_PERMITE_DESCONTO_PDV, " & _
                   "X_PERMITE_FECHAMENTO_NFCESAT_DAV " & _
                   "FROM DBO.SEL_USUARIOS_PESQUISA_SIMPLIFICADA " & _
                   "WHERE CD_CODUSUARIO = " & Codigo_Usuario

            With lRs_Config_Usuario
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' Retries the Open for as long as Get_DeadLock returns True for the error message.
                ' Any other outcome ends the loop: either a successful open or Get_DeadLock
                ' returning False.
                Do
                    Try
                        .Open(lSQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                        Exit Do
                    Catch ex As Exception
                        If Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", ex.Message) = False Then
                            Exit Do
                        End If
                    End Try
                Loop

                lSQL = String.Empty

                Dim lDa_Config_Usuario As New OleDbDataAdapter

                ' Uses the Fill overload that takes an ADO Recordset object. The target table is
                ' named "TBL_USUARIOS" rather than after the view being queried, and callers look
                ' it up under that name.
                lDa_Config_Usuario.Fill(lDs_Config_Usuario, lRs_Config_Usuario, "TBL_USUARIOS")

                ' Closes the recordset only when it is open, because ADO raises an error when
                ' Close is called on a recordset that is already closed.
                If .State = ADODB.ObjectStateEnum.adStateOpen = True Then .Close()
                lRs_Config_Usuario = Nothing
            End With

            lSQL = String.Empty

            ' This status reset is reached only on the success path. After an exception, the
            ' status bar keeps whatever text it had when the exception occurred.
            frm_Principal.st_Status.Text = "Pronto."

            Return lDs_Config_Usuario

        Catch ex As Exception
            ' The method name is taken by reflection, so the "Natureza do Evento" text stays
            ' correct even if the code is copied into another method.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
            Return lDs_Config_Usuario
        End Try

    End Function

    ''' <summary>
    ''' Loads the X_DIGITACAO_RETROATIVA flag for the current branch and company into a table named
    ''' "TBL_EMPRESAS_FILIAIS_SERIE_NOTAS". It follows the same open, retry, fill and close sequence
    ''' as Get_Configuracoes_Usuario.
    ''' </summary>
    Public Function Get_Configuracoes_Serie_NF() As DataSet

        Dim lDs_Config_Usuario As New DataSet
        Dim lRs_Config_Usuario As New ADODB.Recordset
        Dim lSQL As String = ""

        Try

            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações Série NF."

            ' No series column is filtered, so every series row stored for the branch and company
            ' comes back. Callers that read only Rows(0) see just the first of those rows.
            lSQL = "SELECT X_DIGITACAO_RETROATIVA " & _
                   "FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS " & _
                   "WHERE CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa

            With lRs_Config_Usuario
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Do
                    Try
                        .Open(lSQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                        Exit Do
                    Catch ex As Exception
                        If Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", ex.Message) = False Then
                            Exit Do
                        End If
                    End Try
                Loop

                lSQL = String.Empty

                Dim lDa_Config_Usuario As New OleDbDataAdapter

                ' Callers must read the result under this table name, which matches the source
                ' table.
                lDa_Config_Usuario.Fill(lDs_Config_Usuario, lRs_Config_Usuario, "TBL_EMPRESAS_FILIAIS_SERIE_NOTAS")

                If .State = ADODB.ObjectStateEnum.adStateOpen = True Then .Close()
                lRs_Config_Usuario = Nothing
            End With

            lSQL = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

            Return lDs_Config_Usuario

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
            Return lDs_Config_Usuario
        End Try

    End Function

    ''' <summary>
    ''' Returns PR_MAXIMO_DESCONTO_PRODUTO_PROMOCAO for one payment method in a table named
    ''' "SEL_FINANCEIRO_FORMAS_PAGAMENTO".
    ''' </summary>
    Public Function Get_Configuracoes_FrPagto(ByVal Cod_Forma_Pagamento As String) As DataSet

        Dim lDs_Config_FrPagto As New DataSet
        Dim lRs_Config_FrPagto As New ADODB.Recordset
        Dim lSQL As String = ""

        Try

            ' Non-numeric input, such as "" or "abc", returns an empty DataSet with no tables,
            ' without running the query or touching the status bar. Only text that passes
            ' IsNumeric is ever concatenated into the WHERE clause.
            If IsNumeric(Cod_Forma_Pagamento) = False Then Return lDs_Config_FrPagto


            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações dos Pedidos."

            lSQL = "SELECT PR_MAXIMO_DESCONTO_PRODUTO_PROMOCAO " & _
                   "FROM DBO.SEL_FINANCEIRO_FORMAS_PAGAMENTO " & _
                   "WHERE CD_FORMA_PAGAMENTO = " & Cod_Forma_Pagamento

            With lRs_Config_FrPagto
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Do
                    Try
                        .Open(lSQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                        Exit Do
                    Catch ex As Exception
                        If Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", ex.Message) = False Then
                            Exit Do
                        End If
                    End Try
                Loop

                lSQL = String.Empty

                Dim lDa_Config_FrPagto As New OleDbDataAdapter

                ' The table is named after the view, so callers look up
                ' "SEL_FINANCEIRO_FORMAS_PAGAMENTO".
                lDa_Config_FrPagto.Fill(lDs_Config_FrPagto, lRs_Config_FrPagto, "SEL_FINANCEIRO_FORMAS_PAGAMENTO")

                If .State = ADODB.ObjectStateEnum.adStateOpen = True Then .Close()
                lRs_Config_FrPagto = Nothing
            End With

            lSQL = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

            Return lDs_Config_FrPagto

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
            Return lDs_Config_FrPagto
        End Try

    End Function

    ''' <summary>
    ''' Turns a 13-digit EAN code into a character string: a start character, "!", six characters,
    ''' "-", six characters and a closing "!". Any input whose length is not 13 returns ""
    ''' immediately.
    ''' </summary>
    Public Function EAN13(ByVal Barra As String) As String

        Try

            If Len(Barra) <> 13 Then Return ""

            Dim CodeStart As String
            Dim CodeMiddle As String
            Dim CodeEnd As String
            Dim Bars1 As String
            Dim Bars2 As String
            Dim i As Byte
            Dim CharsCode As String
            Dim Coic As String

            CodeStart = ""
            CodeMiddle = ""
            CodeEnd = ""
            Bars1 = ""
            Bars2 = ""
            CharsCode = ""
            Coic = ""

            ' The first digit picks a pattern for the remaining 12 digits. These are the standard
            ' EAN-13 parity sets: A marks the L set, B the G set and C the right-hand R set. A
            ' first character that is not a digit leaves CharsCode empty, so no digit characters
            ' are produced and the result is "#!-!".
            If Mid(Barra, 1, 1) = "0" Then
                CharsCode = "AAAAAACCCCCC"
            ElseIf Mid(Barra, 1, 1) = "1" Then
                CharsCode = "AABABBCCCCCC"
            ElseIf Mid(Barra, 1, 1) = "2" Then
                CharsCode = "AABBABCCCCCC"
            ElseIf Mid(Barra, 1, 1) = "3" Then
                CharsCode = "AABBBACCCCCC"
            ElseIf Mid(Barra, 1, 1) = "4" Then
                CharsCode = "ABAABBCCCCCC"
            ElseIf Mid(Barra, 1, 1) = "5" Then
                CharsCode = "ABBAABCCCCCC"
            ElseIf Mid(Barra, 1, 1) = "6" Then
                CharsCode = "ABBBAACCCCCC"
            ElseIf Mid(Barra, 1, 1) = "7" Then
                CharsCode = "ABABABCCCCCC"
            ElseIf Mid(Barra, 1, 1) = "8" Then
                CharsCode = "ABABBACCCCCC"
            ElseIf Mid(Barra, 1, 1) = "9" Then
                CharsCode = "ABBABACCCCCC"
            End If

            ' The start character is Chr(first digit + 35); for example, a leading 7 gives
            ' Chr(42), which is "*". Val returns 0 for a non-digit, so such input gives "#".
            CodeStart = Chr(Val(Left(Barra, 1)) + 35)
            CodeMiddle = "-"
            CodeEnd = "!"

            Bars1 = Mid(Barra, 2, 12)

            ' Each digit d becomes Chr(d+48), giving "0".."9", for set A; Chr(d+65), giving
            ' "A".."J", for set B; and Chr(d+97), giving "a".."j", for set C. Non-digit characters
            ' pass through Val and are encoded as 0.
            For i = 1 To 12
                Coic = Mid(CharsCode, i, 1)

                If Coic = "A" Then
                    Bars2 = Bars2 + Chr(Val(Mid(Bars1, i, 1)) + 48)
                ElseIf Coic = "B" Then
                    Bars2 = Bars2 + Chr(Val(Mid(Bars1, i, 1)) + 65)
                ElseIf Coic = "C" Then
                    Bars2 = Bars2 + Chr(Val(Mid(Bars1, i, 1)) + 97)
                End If
            Next i

            ' Worked example: "7891234567895" uses pattern ABABABCCCCCC on "891234567895". That
            ' gives "8J1C3E" and "fghijf", so the result is "*!8J1C3E-fghijf!". Mid(Bars2, 7, 12)
            ' simply takes the remaining six characters.
            Return CodeStart & CodeEnd & Mid(Bars2, 1, 6) & CodeMiddle & Mid(Bars2, 7, 12) & CodeEnd

        Catch ex As Exception
            ' No Return follows, so after an error the function yields Nothing instead of "".
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Computes one check digit from a digit string, usually the first 12 digits of an EAN-13 code.
    ''' The digits are weighted by their position counted from the left, not from the right.
    ''' </summary>
    Public Function EAN13_DV(ByVal Cod_Barra As String) As String

        Try

            Dim Cont As Integer
            Dim SomaPares As Integer = 0
            Dim SomaImpares As Integer = 0
            Dim Soma As Integer

            ' The loop runs from the end, but only the position parity matters, so the order of
            ' the sums has no effect. An empty string skips the loop and yields "0". Any non-digit
            ' character makes CDbl throw, which leads to the "0" returned from the catch block.
            For Cont = Len(Cod_Barra) To 1 Step -1
                If Cont Mod 2 = 0 Then
                    'Soma os Digitos de Ordem Par
                    SomaPares = SomaPares + CDbl(Mid(Cod_Barra, Cont, 1))
                Else
                    'Soma os Digitos de Ordem Impar
                    SomaImpares = SomaImpares + CDbl(Mid(Cod_Barra, Cont, 1))
                End If
            Next Cont

            ' Because 9 ≡ -1 and 7 ≡ -3 (mod 10), the last digit of 9·odd + 7·even equals (10 -
            ' (odd + 3·even) mod 10) mod 10. That is the usual weight-1/weight-3 check digit.
            SomaImpares = SomaImpares * 9
            SomaPares = SomaPares * 7

            Soma = SomaImpares + SomaPares
            Cont = 0
            SomaImpares = 0
            SomaPares = 0

            ' Worked example: for "789123456789", the odd positions sum to 36 and the even
            ' positions to 33. 36·9 + 33·7 = 324 + 231 = 555, so the result is "5". Right converts
            ' the Integer to text before taking the last character.
            Return Microsoft.VisualBasic.Right(Soma, 1)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
            ' The Integer 0 is converted to the String "0" on return.
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Builds a one-line text of an entity's credit limit and remaining balance. The data comes
    ''' from the tables that Get_Saldo_Limite_Credito returns.
    ''' </summary>
    Public Function Get_Limite_Credito_Extenso(ByVal Cod_Entidade As String) As String

        Try

            ' Non-numeric entity codes return "" without querying.
            If IsNumeric(Cod_Entidade) = False Then Return ""

            Dim Limite_Credito_Extenso As String = ""
            Dim l_Valor_Limite_Credito As String = "0"
            Dim l_Valor_Debito As String = "0"
            Dim l_Valor_Cheque As String = "0"

            Dim Ds_Limite_Credito As New DataSet
            Ds_Limite_Credito = Get_Saldo_Limite_Credito(Cod_Entidade)

            ' A DataSet with no tables, for example after a failed load, returns "". A named table
            ' that is missing makes Tables(...) return Nothing, and the resulting exception also
            ' ends in "".
            If Ds_Limite_Credito.Tables.Count > 0 Then

                If Ds_Limite_Credito.Tables("TBL_ANALISE_CREDITO").Rows.Count > 0 Then
                    ' The limit is first formatted with "Standard", which uses the current
                    ' culture's separators and two decimals, and later converted back with CDbl.
                    ' Both steps must run under the same culture.
                    l_Valor_Limite_Credito = Format(CDbl(Ds_Limite_Credito.Tables("TBL_ANALISE_CREDITO").Rows(0)("VL_LIMITE").ToString), "Standard")
                    If IsNumeric(l_Valor_Limite_Credito) = False Then l_Valor_Limite_Credito = "0"
                End If

                ' A limit of zero or less, or a TBL_ANALISE_CREDITO table with no rows, leaves the
                ' text empty.
                If CDbl(l_Valor_Limite_Credito) > 0 Then

                    If Ds_Limite_Credito.Tables("SEL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS").Rows.Count > 0 Then
                        l_Valor_Debito = Ds_Limite_Credito.Tables("SEL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS").Rows(0)("VL_SALDO").ToString
                        If IsNumeric(l_Valor_Debito) = False Then l_Valor_Debito = "0"
                    End If

                    If Ds_Limite_Credito.Tables("SEL_FINANCEIRO_CHEQUES_RECEBIDOS").Rows.Count > 0 Then
                        l_Valor_Cheque = Ds_Limite_Credito.Tables("SEL_FINANCEIRO_CHEQUES_RECEBIDOS").Rows(0)("VL_SALDO").ToString
                        If IsNumeric(l_Valor_Cheque) = False Then l_Valor_Cheque = "0"
                    End If

                    ' Balance = limit - (open receivables VL_SALDO + received cheques VL_SALDO);
                    ' each value defaults to 0 when its row is absent. For example, a limit of
                    ' 5000, a debit of 1200.50 and cheques of 300 give "Limite de Crédito:
                    ' 5,000.00  Saldo : 3,499.50", using the current culture's separators and
                    ' three leading spaces.
                    Limite_Credito_Extenso = Space(3) & "Limite de Crédito: " & _
                                                        Format(CDbl(l_Valor_Limite_Credito), "Standard") & _
                                                        "  Saldo : " & _
                                                        Format(CDbl(l_Valor_Limite_Credito - (CDbl(l_Valor_Debito) + CDbl(l_Valor_Cheque))), "Standard")
                End If

            End If

            Return Limite_Credito_Extenso

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Returns only the SQL text for the company settings and does not run it. Codigo_Empresa is
    ''' concatenated into the text when this function is called, not when the query is later run.
    ''' </summary>
    Public Function RetornarSqlConfiguracoesEmpresa() As String
        Return "SELECT NR_TIPO_EMPRESA, X_USA_CONTROLE_LOTES, X_NATUREZA_ESTOQUE_USUARIO, X_USA_CONTROLE_ALMOXARIFADO, NR_PREFIXO_EAN FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = " & Codigo_Empresa
    End Function

    ''' <summary>
    ''' Returns the branch-settings SQL for the current branch and company. Get_Configuracoes_Filial
    ''' opens it directly, so any column added here shows up in that method's table.
    ''' </summary>
    Public Function RetornarSqlBuscarConfiguracoesFilial() As String
        Return "SELECT CD_HISTORICO_ADIANTAMENTO_CLIENTE, NR_REGIME_APURACAO_CUSTOS, NR_CASAS_DECIMAIS_QUANTIDADES, NR_CASAS_DECIMAIS_VALOR_UNITARIO, X_USA_CONTROLE_ENTREGA, X_NOME_VENDA_MATERIAIS, NR_RENASEM, CD_HISTORICO_ADIANTAMENTO_FORNECEDOR, X_VALIDAR_LICENCA_POLICIA_FEDERAL_ENTIDADE, X_HABILITAR_PERSONALIZACAO_MENU FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa
    End Function
    ''' <summary>
    ''' Loads branch settings into a table named "TBL_EMPRESAS_FILIAIS", using the same retry, fill
    ''' and close steps as the other loaders.
    ''' </summary>
    Public Function Get_Configuracoes_Filial() As DataSet

        Dim lDs_Config_Filial As New DataSet
        Dim lRs_Config_Filial As New ADODB.Recordset

        Try

            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações Filial."

            With lRs_Config_Filial
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Do
                    Try
                        .Open(RetornarSqlBuscarConfiguracoesFilial(), , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                        Exit Do
                    Catch ex As Exception
                        If Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", ex.Message) = False Then
                            Exit Do
                        End If
                    End Try
                Loop

                Dim lDa_Config_Filial As New OleDbDataAdapter

                lDa_Config_Filial.Fill(lDs_Config_Filial, lRs_Config_Filial, "TBL_EMPRESAS_FILIAIS")

                If .State = ADODB.ObjectStateEnum.adStateOpen = True Then .Close()
                lRs_Config_Filial = Nothing
            End With

            frm_Principal.st_Status.Text = "Pronto."

            Return lDs_Config_Filial

        Catch ex As Exception
            ' State 1 is ADO's adStateOpen. The recordset is closed here before the error is
            ' reported, so it is not left open on the shared connection. The IsNot Nothing check
            ' covers the case where the recordset was already released inside the With block.
            If lRs_Config_Filial IsNot Nothing AndAlso lRs_Config_Filial.State = 1 Then lRs_Config_Filial.Close()
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
            Return lDs_Config_Filial
        End Try

    End Function

End Module

' Runs the billing ("faturar") steps for the document whose CD_LANCAMENTO is shown in lbl_Cod.
' These steps are the wallet (carteira) notices, the pending-debt and credit-limit gates, the
' confirmation, the fiscal number and status change, the stock postings, the tax notes, payment
' and receivables handling, and the order-item status reset. Every SQL statement builds its filter
' from the same form fields: lbl_Cod.Text, txt_FrPagto, txt_Cliente and txt_Carteira.
' Faturar_Lancamento, Atualizar_Estoque, Atualizar_Estoque_Servico and the first phase of
' Verificar_Forma_Pagamento each wrap their own work in a Transacao_Iniciar/Transacao_Finalizar
' pair.
Imports System.Reflection
Imports ADODB

Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only informs the user and returns nothing. No message appears when the wallet row is missing
    ''' or when X_Faturar_Automaticamente is set. Val stops at the first non-numeric character, so
    ''' "12A" looks up wallet 12 and an empty box looks up wallet 0.
    ''' </summary>
    Private Sub Verificar_Impressao_Boleto_Duplicata()
        Atualizar_Menu_Status("Aguarde... Verificando se Carteira Imprime Duplicata/Boleto.")
        Dim TbCarteira As New Recordset
        With TbCarteira
            ' A client-side cursor is needed so that RecordCount below holds the real row count
            ' instead of -1.
            .ActiveConnection = ConexaoBd.CnBanco
            .CursorLocation = CursorLocationEnum.adUseClient
        End With
        Dim SQL As String = "SELECT X_IMPRIME_BOLETO, X_DUPLICATA FROM DBO.TBL_FINANCEIRO_CARTEIRA WHERE CD_CARTEIRA = " & Val(txt_Carteira.Text)
        Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbCarteira, SQL)
        SQL = String.Empty
        If TbCarteira.RecordCount > 0 Then
            If Not X_Faturar_Automaticamente Then
                ' The combined case is tested first because the ElseIf chain shows only one
                ' message. If both flags were tested singly first, the "boleto and duplicata"
                ' warning would never be reached.
                If TbCarteira.Fields("X_IMPRIME_BOLETO").Value = True And TbCarteira.Fields("X_DUPLICATA").Value = True Then
                    MsgBox("Atenção! Para a Carteira Atual deve ser Gerado Boleto e Duplicata!", vbInformation, My.Application.Info.Title)
                ElseIf TbCarteira.Fields("X_IMPRIME_BOLETO").Value = True Then
                    MsgBox("Atenção! Para a Carteira Atual deve ser Gerado Boleto!", vbInformation, My.Application.Info.Title)
                ElseIf TbCarteira.Fields("X_DUPLICATA").Value = True Then
                    MsgBox("Atenção! Para a Carteira Atual deve ser Gerado Duplicata!", vbInformation, My.Application.Info.Title)
                End If
            End If
        End If
        ' The recordset is closed explicitly so the connection is not left holding the result set.
        TbCarteira.Close()
        TbCarteira = Nothing
    End Sub

    ''' <summary>
    ''' A True result means billing must stop. It is True only when a pending debt exists and the
    ''' user declines or fails the credit authorization. NFe and NFSe documents skip the check and
    ''' return False.
    ''' </summary>
    Private Overloads Function Finalizar_Por_Pendencia_Financeira(ByRef X_NFe As Boolean, ByRef X_NFSe As Boolean) As Boolean
        Atualizar_Menu_Status("Aguarde... Verificando pendências financeiras.")
        If X_NFe = False And X_NFSe = False Then
            ' When both CD_PEDIDO and CD_ORCAMENTO are numeric, the quote setting below overwrites
            ' the order setting. When neither is numeric, X_Exibir_Pendecia_Financeira keeps
            ' whatever value it already had.
            If IsNumeric(TbNotaFaturamento.Fields("CD_PEDIDO").Value) Then
                X_Exibir_Pendecia_Financeira = X_Validar_Pendencia_Financeira_Pedido_Importado
            End If
            If IsNumeric(TbNotaFaturamento.Fields("CD_ORCAMENTO").Value) Then
                X_Exibir_Pendecia_Financeira = X_Validar_Pendencia_Financeira_Orcamento_Importado
            End If
            If X_Exibir_Pendecia_Financeira Then
                If X_Cliente_Tem_Pendencia_Financeira() Then
                    ' IIf returns Object here, but the result is simply the negation of the
                    ' authorization answer.
                    Return IIf(Not Autorizar_Credito_Venda(), True, False)
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same gate as the pending-debt check, but it trips when the client lacks credit limit. True
    ''' means stop billing; NFe and NFSe return False without checking.
    ''' </summary>
    Private Overloads Function Finalizar_Por_Passar_Limite_Credito(ByRef X_NFe As Boolean, ByRef X_NFSe As Boolean) As Boolean
        Atualizar_Menu_Status("Aguarde... Verificando limite de crédito.")
        If X_NFe = False And X_NFSe = False Then
            ' The quote flag wins over the order flag when both codes are numeric, so the last
            ' assignment decides.
            If IsNumeric(TbNotaFaturamento.Fields("CD_PEDIDO").Value) Then
                X_Validar_Limite_Credito = X_Validar_Credito_Pedido_Importado
            End If
            If IsNumeric(TbNotaFaturamento.Fields("CD_ORCAMENTO").Value) Then
                X_Validar_Limite_Credito = X_Validar_Credito_Orcamento_Importado
            End If
            If X_Validar_Limite_Credito Then
                If Not X_Tem_Limite_Credito() Then
                    Return IIf(Not Autorizar_Credito_Venda(), True, False)
                End If
            End If
        End If
        Return False
    End Function

    Private Function X_Cliente_Tem_Pendencia_Financeira() As Boolean
        ' The client filter uses Val, so a non-numeric client box filters on CD_CLIENTE = 0. Only
        ' titles with VL_SALDO > 0 count as pending.
        If Get_Pendencias_Cliente(txt_FrPagto.Text, _
                                  "DT_VENCIMENTO", _
                                  "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", _
                                  txt_Cliente.Text, _
                                  "CD_CLIENTE = " & Val(txt_Cliente.Text) & " AND VL_SALDO > 0", True, True) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function X_Tem_Limite_Credito() As Boolean
        ' Passes the note total as text together with the payment form and client, leaving the
        ' limit comparison to Verifica_Limite_Credito.
        Return Verifica_Limite_Credito(True, txt_FrPagto.Text, txt_Cliente.Text, ed_VlTotalNF.Text, "TBL_NOTAS_FATURAMENTO")
    End Function

    ''' <summary>
    ''' Answering No returns False at once without opening the authorization form. On Yes,
    ''' frm_Chamou records this form as the caller before frm_Autoriza_Credito is shown. The result
    ''' is whatever the shared X_Autorizou_Credito flag holds afterwards.
    ''' </summary>
    Private Function Autorizar_Credito_Venda() As Boolean
        If MsgBox("DESEJA AUTORIZAR CRÉDITO/VENDA?", vbYesNo + vbQuestion, My.Application.Info.Title) = vbYes Then
            frm_Chamou = Me.Name
            Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
            Return X_Autorizou_Credito
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' There is no declared return type, so this returns Object holding a Boolean. An inactive
    ''' series blocks billing in every mode, including reprocessing and automatic billing. The
    ''' Yes/No prompt appears only for a manual first billing.
    ''' </summary>
    Private Function X_Confirmar_Faturar_Lancamento(ByRef X_Reprocessar_Faturamento As Boolean)
        If Not Valida_Serie_Inativa(txt_SerieNF.Text) Then
            ' Flags the series box through the main form's ErrorProvider so the field in error is
            ' marked, not just reported by message.
            Provider_Erro(frm_Principal.ErrorProvider, Me.txt_SerieNF, "Série Inativa, selecione outra.")
            MsgBox("Não é Possível Faturar pois a série selecionada esta inativa!", vbExclamation + vbOKOnly, My.Application.Info.Title)
            Return False
        ElseIf X_Reprocessar_Faturamento = False And X_Faturar_Automaticamente = False Then
            If MsgBox("Confirma " & "FATURAR" & " o " & "Lançamento" & " Cód.: " & lbl_Cod.Text & "?", vbYesNo + vbQuestion, My.Application.Info.Title) = vbYes Then
                Return True
            Else
                Return False
            End If
        Else
            Return True
        End If
    End Function

    Private Overloads Function Tipo_Forma_Pagamento() As Integer
        ' Reads CD_TIPO_PAGAMENTO for the payment form typed in txt_FrPagto. A non-numeric box
        ' searches for payment form 0.
        Return Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "CD_TIPO_PAGAMENTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Val(txt_FrPagto.Text), "", "", False)
    End Function

    Private Function Numero_Parcelas_Geradas() As Integer
        ' lbl_Cod.Text is concatenated without conversion, so it must already hold a numeric code
        ' or the SQL fails.
        Return Busca_Count("TBL_NOTAS_FATURAMENTO_PARCELAS", "CD_LANCAMENTO = " & lbl_Cod.Text)
    End Function

    ''' <summary>
    ''' Pending and cancelled documents first get a fiscal number. If that fails, R_Ok becomes False
    ''' and the status updates are skipped, but the transaction is still finalized. The result is
    ''' False when either the numbering or Transacao_Finalizar fails.
    ''' </summary>
    Private Function Faturar_Lancamento(ByRef X_Reprocessar_Faturamento As Boolean,
                                        ByRef X_NotaFiscal As Boolean,
                                        ByRef X_NFe As Boolean) As Boolean
        Atualizar_Menu_Status("Aguarde... Faturando Documento.")
        Dim R_Ok As Boolean = True
        If Not Transacao_Iniciar(Me) Then
            Return False
        Else
            ' Documento_Status() is called again before each branch instead of being cached once.
            If Documento_Status() = STATUS_PENDENTE Or Documento_Status() = STATUS_CANCELADO Then
                ' X_NotaFiscal is Boolean here but the parameter is Integer ByRef, so True goes in
                ' as -1 and satisfies the "<> 0" test inside.
                If Not Obter_Documento_NotaFiscal(X_NotaFiscal, X_Reprocessar_Faturamento, X_NFe) Then
                    R_Ok = False
                End If
            End If
            If R_Ok Then
                If Documento_Status() = STATUS_PENDENTE Then
                    Faturar_Lancamento_Pendente(X_Reprocessar_Faturamento)
                End If
                If Documento_Status() = STATUS_CANCELADO Then
                    Faturar_Lancamento_Cancelado()
                End If
            End If
            If Not Transacao_Finalizar(Me) Then
                R_Ok = False
            End If
            Return R_Ok
        End If
    End Function

    ''' <summary>
    ''' Always sets CD_STATUS = 2. The dates written depend on the mode: a first billing typed in
    ''' real time also stamps DT_EMISSAO, and stamps DT_SAIDA/HR_SAIDA when
    ''' X_Ajustar_Data_Hora_Saida is set. Retroactive entry and reprocessing keep the stored dates.
    ''' </summary>
    Private Sub Faturar_Lancamento_Pendente(ByRef X_Reprocessar_Faturamento As Boolean)
        If X_Reprocessar_Faturamento = False Then
            If Not X_Digitacao_Retroativa Then
                If X_Ajustar_Data_Hora_Saida Then
                    ' Style 112 of CONVERT turns GETDATE() into an eight-character yyyymmdd
                    ' string, which drops the time from the date columns. HR_SAIDA takes the full
                    ' GETDATE() value.
                    ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO " & _
                                              "SET CD_STATUS = 2, " & _
                                              "DT_EMISSAO = CONVERT(CHAR(8), GETDATE(), 112), " & _
                                              "DT_SAIDA = CONVERT(CHAR(8), GETDATE(), 112), " & _
                                              "HR_SAIDA = GETDATE() " & _
                                              "WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ")")
                Else
                    ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO " & _
                                              "SET CD_STATUS = 2, " & _
                                              "DT_EMISSAO = CONVERT(CHAR(8), GETDATE(), 112) " & _
                                              "WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ")")
                End If
            Else
                ' In retroactive entry the dates typed by the user must survive, so only the
                ' status changes.
                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO " & _
                                          "SET CD_STATUS = 2 " & _
                                          "WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ")")
            End If
            ' GravarMD5 is called after every write to this row, using the same CD_LANCAMENTO
            ' filter as the UPDATE.
            GravarMD5(String.Format("CD_LANCAMENTO = {0}", lbl_Cod.Text), "TBL_NOTAS_FATURAMENTO", "")
        Else
            ' Reprocessing keeps the original emission and exit dates and only reapplies status 2.
            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO " & _
                                      "SET CD_STATUS = 2 " & _
                                      "WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ")")
            GravarMD5(String.Format("CD_LANCAMENTO = {0}", lbl_Cod.Text), "TBL_NOTAS_FATURAMENTO", "")
        End If
    End Sub

    ''' <summary>
    ''' Re-bills a cancelled document to status 2 without touching DT_EMISSAO. Only the exit date
    ''' and time may be refreshed, as controlled by X_Ajustar_Data_Hora_Saida.
    ''' </summary>
    Private Sub Faturar_Lancamento_Cancelado()
        Atualizar_Menu_Status("Aguarde... Faturando Documento.")
        If X_Ajustar_Data_Hora_Saida Then
            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO " & _
                                      "SET CD_STATUS = 2, " & _
                                      "DT_SAIDA = CONVERT(CHAR(8), GETDATE(), 112), " & _
                                      "HR_SAIDA = GETDATE() " & _
                                      "WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ")")
        Else
            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO " & _
                                      "SET CD_STATUS = 2 " & _
                                      "WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ")")
        End If
        GravarMD5(String.Format("CD_LANCAMENTO = {0}", lbl_Cod.Text), "TBL_NOTAS_FATURAMENTO", "")
    End Sub

    ''' <summary>
    ''' A document that already has a number and is being reprocessed uses the reprocessing lookup.
    ''' Every other case asks for a new number. A returned number of 0 means failure and makes the
    ''' caller skip the status change.
    ''' </summary>
    Private Function Obter_Documento_NotaFiscal(ByRef X_NotaFiscal As Integer, _
                                                ByRef X_Reprocessar_Faturamento As Boolean, _
                                                ByRef X_NFe As Boolean) As Boolean
        Atualizar_Menu_Status("Aguarde... Pesquisando Número da Última Nota da Filial.")
        'Obter numeração de nota fiscal da nota de faturamento (Pré Nota).
        If X_NotaFiscal <> 0 And X_Reprocessar_Faturamento = True Then
            If Documento_NotaFiscal_Numero_Reprocessar(X_NFe) = 0 Then
                Return False
            End If
        Else
            If Documento_NotaFiscal_Numero(X_NFe) = 0 Then
                Return False
            End If
        End If
        ' The NFe access key is derived only after a number has been obtained, since the early
        ' returns above prevent reaching this point without one.
        If X_NFe Then
            Obter_ChaveAcesso_NFE()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Runs in its own transaction and calls PROCEDURE_CALCULA_ESTOQUE once per item row of the
    ''' document, in recordset order. A document without items makes no calls, still finalizes the
    ''' transaction and returns True.
    ''' </summary>
    Private Function Atualizar_Estoque() As Boolean
        Atualizar_Menu_Status("Aguarde... Atualizando Estoque.")
        'Atualizar Estoque conforme a quantidade Faturada-----------------------------------------------------
        If Not Transacao_Iniciar(Me) Then
            Return False
        Else
            Dim TbAuxiliar As New Recordset
            With TbAuxiliar
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            ' The join repeats the header columns (company, branch, emission date) on every item
            ' row, so each procedure call has all of its arguments from one row.
            Dim SQL As String = "SELECT DBO.TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO, " & _
                                        "DBO.TBL_NOTAS_FATURAMENTO_ITENS.CD_ID, " & _
                                        "DBO.TBL_NOTAS_FATURAMENTO.DT_EMISSAO, " & _
                                        "DBO.TBL_NOTAS_FATURAMENTO.CD_FILIAL, " & _
                                        "DBO.TBL_NOTAS_FATURAMENTO.CD_EMPRESA, " & _
                                        "DBO.TBL_NOTAS_FATURAMENTO_ITENS.CD_MATERIAL " & _
                                 "FROM DBO.TBL_NOTAS_FATURAMENTO " & _
                                        "INNER JOIN DBO.TBL_NOTAS_FATURAMENTO_ITENS " & _
                                        "ON DBO.TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO = DBO.TBL_NOTAS_FATURAMENTO_ITENS.CD_LANCAMENTO " & _
                                 "WHERE(DBO.TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO = " & lbl_Cod.Text & ")"
            Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbAuxiliar, SQL)
            SQL = String.Empty
            If TbAuxiliar.RecordCount > 0 Then
                Do While TbAuxiliar.EOF = False
                    ' The arguments are positional: company, the literal 41, lancamento, item
                    ' CD_ID, emission date as six-character yyMMdd in quotes, branch, then
                    ' material. Because the date is read back from the table, it is the DT_EMISSAO
                    ' written by the billing step when that step ran first.
                    ConexaoBd.CnBanco.Execute("PROCEDURE_CALCULA_ESTOQUE " & TbAuxiliar.Fields("CD_EMPRESA").Value & ", 41," & _
                                                                              TbAuxiliar.Fields("CD_LANCAMENTO").Value & ", " & _
                                                                              TbAuxiliar.Fields("CD_ID").Value & ", '" & _
                                                                              Format(TbAuxiliar.Fields("DT_EMISSAO").Value, "yyMMdd") & "', " & _
                                                                              TbAuxiliar.Fields("CD_FILIAL").Value & ", " & _
                                                                              TbAuxiliar.Fields("CD_MATERIAL").Value)
                    TbAuxiliar.MoveNext()
                Loop
            End If
            TbAuxiliar.Close()
            TbAuxiliar = Nothing
            If Not Transacao_Finalizar(Me) Then
                Return False
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Mirrors Atualizar_Estoque for the service rows, again one procedure call per row inside its
    ''' own transaction.
    ''' </summary>
    Private Function Atualizar_Estoque_Servico() As Boolean
        Atualizar_Menu_Status("Aguarde... Atualizando Estoque - Serviços.")
        'Atualizar Estoque conforme a quantidade Faturada SERVIÇOS-----------------------------------------------------
        If Not Transacao_Iniciar(Me) Then
            Return False
        Else
            Dim TbAuxiliar As New Recordset
            With TbAuxiliar
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            Dim SQL As String = "SELECT DBO.TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO, " & _
                                        "DBO.TBL_NOTAS_FATURAMENTO_SERVICOS.CD_ID, " & _
                                        "DBO.TBL_NOTAS_FATURAMENTO.DT_EMISSAO, " & _
                                        "DBO.TBL_NOTAS_FATURAMENTO.CD_FILIAL, " & _
                                        "DBO.TBL_NOTAS_FATURAMENTO.CD_EMPRESA, " & _
                                        "DBO.TBL_NOTAS_FATURAMENTO_SERVICOS.CD_SERVICO " & _
                                 "FROM DBO.TBL_NOTAS_FATURAMENTO " & _
                                        "INNER JOIN DBO.TBL_NOTAS_FATURAMENTO_SERVICOS " & _
                                        "ON DBO.TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO = DBO.TBL_NOTAS_FATURAMENTO_SERVICOS.CD_LANCAMENTO " & _
                                 "WHERE(DBO.TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO = " & lbl_Cod.Text & ")"
            Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbAuxiliar, SQL)
            SQL = String.Empty
            If TbAuxiliar.RecordCount > 0 Then
                Do While TbAuxiliar.EOF = False
                    ' The argument order is the same as for items, but with the literal 49 and
                    ' CD_SERVICO in the last position.
                    ConexaoBd.CnBanco.Execute("PROCEDURE_CALCULA_ESTOQUE " & TbAuxiliar.Fields("CD_EMPRESA").Value & ", 49," & _
                                                                              TbAuxiliar.Fields("CD_LANCAMENTO").Value & ", " & _
                                                                              TbAuxiliar.Fields("CD_ID").Value & ", '" & _
                                                                              Format(TbAuxiliar.Fields("DT_EMISSAO").Value, "yyMMdd") & "', " & _
                                                                              TbAuxiliar.Fields("CD_FILIAL").Value & ", " & _
                                                                              TbAuxiliar.Fields("CD_SERVICO").Value)
                    TbAuxiliar.MoveNext()
                Loop
            End If
            TbAuxiliar.Close()
            TbAuxiliar = Nothing
            If Not Transacao_Finalizar(Me) Then
                Return False
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' The cumulative PIS/COFINS/CSLL notes depend only on X_Regra_Pis_Cofins_CSLL. Retention notes
    ''' are added only when the retention total is positive, either as one note for the whole
    ''' invoice (TOTALIZADO_NF) or one per item.
    ''' </summary>
    Private Sub Gerar_Informacoes_Imposto()
        Atualizar_Menu_Status("Aguarde... Gerando informações de imposto.")
        If X_Regra_Pis_Cofins_CSLL Then
            Gerar_Informacoes_Imposto_Cumulativo()
        End If
        ' CDbl throws on an empty or non-numeric retention box, so this requires the field to hold
        ' a number.
        If CDbl(ed_VlRetencoes.Text) > NUMERO_ZERO Then
            If Nr_Metodo_Gerar_Observacao_Imposto_Servico = TOTALIZADO_NF Then
                Gerar_Informacoes_Imposto_Cumulativo_TotalNF()
            Else
                Gerar_Informacoes_Imposto_Cumulativo_Item()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works in two phases. The first, inside a transaction, posts either a cash entry or
    ''' installments with receivables; any exception there cancels the transaction and returns
    ''' False. The second checks cheques, and only a missing set of cheque records makes the result
    ''' False.
    ''' </summary>
    Private Function Verificar_Forma_Pagamento() As Boolean
        Dim R_Ok As Boolean = True
        'Fazer lançamento a receber caso não existam parcelas.-----------------------------------------------------------------------------
        Try
            Atualizar_Menu_Status("Aguarde... Verificando forma de pagamento.")
            If Not Transacao_Iniciar(Me) Then
                Return False
            Else
                ' When Verifica_Forma_Pagamento accepts the payment form, a cash entry is
                ' generated and installments are skipped entirely.
                If Verifica_Forma_Pagamento(txt_FrPagto.Text) Then
                    Gera_Caixa()
                Else
                    ' Installments are generated only when the document has none, so rerunning
                    ' does not duplicate existing ones.
                    If Documento_Verifica_Parcela() = NUMERO_ZERO Then
                        Documento_Gera_Parcelas()
                    End If
                    'Se Houver Parcelas Gera Contas a Receber's
                    If Numero_Parcelas_Geradas() > 0 Then
                        ' Receivables are created only if installments exist after the generation
                        ' step, because Documento_Gera_Parcelas may have produced none.
                        Gera_Contas_AReceber(X_Movimenta_Limite_Credito_Documento_Fatura)
                    End If
                End If
                If Not Transacao_Finalizar(Me) Then
                    Return False
                End If
            End If
        Catch ex As Exception
            Transacao_Cancelar(Me)
            Return False
        End Try
        'GERAR CHEQUES RECEBIDOS
        Try
            Atualizar_Menu_Status("Aguarde... Verificando se Forma de Pagamento é Cheque.")
            If X_Cheque() Then
                Atualizar_Menu_Status("Aguarde... Verificando se Cheques Foram Cadastrados.")
                ' A count of zero stops the process. The cheque entry form is then opened with
                ' frm_Nome set to this form so the user can register the cheques.
                If Numero_Cheques_Recebidos() <= NUMERO_ZERO Then
                    MsgBox("Para a Forma de Pagamento Atual é Necessário Cadastrar os Cheques!" & vbNewLine & _
                           "Processo não Pode Continuar.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                    R_Ok = False
                    frm_Nome = Me.Name
                    CentraMDIFilho(frm_Principal, frm_Financeiro_Cheques_Recebidos, 0L)
                ElseIf Valor_Cheques() <= NUMERO_ZERO Then
                    MsgBox("Valores do Cheques não Conferem com o Total da Nota Fiscal.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                    frm_Nome = Me.Name
                    CentraMDIFilho(frm_Principal, frm_Financeiro_Cheques_Recebidos, 0L)
                End If
            End If
        Catch ex As Exception
            Transacao_Cancelar(Me)
            Return False
        End Try
        Return R_Ok
    End Function

    Private Function X_Cheque() As Boolean
        ' Reads the X_CHEQUE flag of the selected payment form; Val makes an empty box look up
        ' form 0.
        Return Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "X_CHEQUE", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Val(txt_FrPagto.Text), "", "", False)
    End Function

    Private Function Numero_Cheques_Recebidos() As Integer
        'Verifica Se Já Existe Cheque Nesta Forma de Pagamento
        Return Busca_Count("TBL_FINANCEIRO_CHEQUES_RECEBIDOS", "CD_NOTA_FATURAMENTO = " & lbl_Cod.Text)
    End Function

    Private Function Valor_Cheques() As Double
        ' Sums VL_CHEQUE over the same rows that Numero_Cheques_Recebidos counts.
        Return Sum_Campo_Tabela("VL_CHEQUE", "TBL_FINANCEIRO_CHEQUES_RECEBIDOS", "CD_NOTA_FATURAMENTO = " & lbl_Cod.Text)
    End Function

    Private Sub Atualizar_Numero_Parcelas()
        Atualizar_Menu_Status("Aguarde... Atualizando Número de Parcelas.")
        ' NR_PARCELAS is recounted from the installment table at the time of the call, so it
        ' reflects any installments generated or removed earlier.
        ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO " & _
                                  "SET NR_PARCELAS = " & Busca_Count("TBL_NOTAS_FATURAMENTO_PARCELAS", "CD_LANCAMENTO = " & lbl_Cod.Text) & " " & _
                                  "WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ")")
        GravarMD5(String.Format("CD_LANCAMENTO = {0}", lbl_Cod.Text), "TBL_NOTAS_FATURAMENTO", "")
    End Sub

    Private Sub Atualizar_Status_Itens_Pedido_Parcial()
        Atualizar_Menu_Status("Aguarde... Atualizando Status Itens Pedido Parcial.")
        ' Both the item and the service link rows of the order are reset, so a partially billed
        ' order shows these lines as active for this billing document.
        ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PEDIDOS_ITENS_FATURAMENTO " & _
                                  "SET X_CANCELADO = 0 " & _
                                  "WHERE CD_LANCAMENTO_FATURAMENTO = " & lbl_Cod.Text)
        ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PEDIDOS_SERVICOS_FATURAMENTO " & _
                                  "SET X_CANCELADO = 0 " & _
                                  "WHERE CD_LANCAMENTO_FATURAMENTO = " & lbl_Cod.Text)
    End Sub

End Class

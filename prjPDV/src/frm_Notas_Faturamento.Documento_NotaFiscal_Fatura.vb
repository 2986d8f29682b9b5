' Assigns the next fiscal document number and an NSU to the current sales invoice, and runs the
' full invoicing sequence for it. Documento_NotaFiscal screens the electronic-invoice status and
' hands off to Documento_Fatura. Documento_Fatura runs a chain of checks that may each stop the
' process, saves the record, asks the user to confirm, and then calls Faturar_Lancamento followed
' by installment, stock, accounting, payment and hashing steps. Documento_NotaFiscal_Numero reads
' the series' last number for the current company and branch, writes the next one to the invoice
' and returns 1 or 0. All of them work through the form's controls (lbl_Cod, ed_Filial,
' txt_SerieNF), the shared connection CnBanco and form-level flags.
Imports System.Reflection
Imports Mivorio.Empresarial.Bibliotecas.Enumeradores
Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns 1 when the invoice got its NSU, whether or not a new document number was needed.
    ''' Returns 0 when the series has no row for this company and branch, when the next number
    ''' already exists for another entry, or when an error escapes the retry loop.
    ''' </summary>
    Private Function Documento_NotaFiscal_Numero(ByVal X_NFe As Boolean) As Byte
        ' Success flag that starts at 1 and is set to 0 by each failure path. The NSU block runs
        ' only while it is still 1, and the flag is narrowed to Byte at the end.
        Dim X_Retorno As Long = 1

        Try
            Aguarda_Tempo()

            Dim TbLocal As New ADODB.Recordset
            Dim X_SQLv1 As String
            X_SQLv1 = ""

            'REM ###################################################
            'REM #   PESQUISANDO NUMERO DO DOCUMENTO FISCAL        #
            'REM ###################################################
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Nr. Documento."
            ' DoEvents lets the status bar repaint before the blocking query runs.
            Application.DoEvents()

            With TbLocal
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' State 1 is ADODB's open state. Closing first lets the same recordset be reopened
                ' with a new query.
                If .State = 1 Then .Close()

                ' ISNULL makes a series that has issued no note read as 0, so its first number
                ' becomes 1. Val turns blank or non-numeric series and branch text into 0, so the
                ' query then looks for series 0 or branch 0 instead of raising an error.
                X_SQLv1 = "SELECT ISNULL(NR_ULTIMA_NOTA,0) AS NR_DOCUMENTO " & _
                          "FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS " & _
                          "WHERE (CD_SERIE = " & Val(txt_SerieNF.Text) & ") AND (CD_EMPRESA = " & Codigo_Empresa & ") " & _
                          "AND (CD_FILIAL = " & Val(ed_Filial.Text) & ")"
                Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbLocal, X_SQLv1)
                X_SQLv1 = String.Empty

                Dim X_ProEVento As Integer
                ' An empty result means the typed series is not configured for this company and
                ' branch.
                If .RecordCount > 0 Then
                    ' The body runs once. It repeats only when the catch below recognises a
                    ' deadlock.
                    Do
                        Try
                            ' The test reads the form's invoice recordset TbNotaFaturamento, not
                            ' TbLocal. A number is generated only when the invoice's current
                            ' NR_DOCUMENTO is not numeric. When it already holds a number, nothing
                            ' in this block changes, and the method still goes on to the NSU step
                            ' with a result of 1.
                            If IsNumeric(TbNotaFaturamento.Fields("NR_DOCUMENTO").Value) = False Then
                                X_ProEVento = 0
                                ' The next number is the last one plus one; a series whose last
                                ' note is 120 gives 121. The candidate is then checked for an
                                ' existing NFV entry in the same series, company and branch, and
                                ' it is written only when none is found.
                                X_ProEVento = .Fields("NR_DOCUMENTO").Value + 1
                                'REM ###################################################
                                'REM #          LOCALIZANDO DUPLICIDADE LANCAMENTO       #
                                'REM ###################################################
                                If Not Busca_Duplicidade_Lancamento_Serie(txt_SerieNF.Text, X_ProEVento, "NFV", lbl_Cod.Text, Codigo_Empresa, ed_Filial.Text) Then
                                    'REM ###################################################
                                    'REM #         GERANDO NR. DO DOCUMENTO NOTA FISCAL      #
                                    'REM ###################################################
                                    frm_Principal.st_Status.Text = "Aguarde... Gerando Nr. da Nota do Documento."
                                    Application.DoEvents()
                                    ' Writes the number onto the invoice row keyed by lbl_Cod.
                                    ' CLng raises an error for non-numeric code text.
                                    CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET NR_DOCUMENTO = " & X_ProEVento & _
                                                    " WHERE (CD_LANCAMENTO = " & CLng(lbl_Cod.Text) & ")")
                                    ' GravarMD5 follows each update of TBL_NOTAS_FATURAMENTO in
                                    ' this method, with the same CD_LANCAMENTO filter, so the
                                    ' row's stored hash is refreshed after every change.
                                    GravarMD5(String.Format("CD_LANCAMENTO = {0}", CLng(lbl_Cod.Text)), "TBL_NOTAS_FATURAMENTO", "")

                                    'REM ###################################################
                                    'REM #      GRAVANDO ULTIMO NUMERO DO DOCUMENTO          #
                                    'REM ###################################################
                                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Última NF Emitida."
                                    Application.DoEvents()
                                    ' The series' last-number record is moved to this number. The
                                    ' invoice's entry under the series is then recorded as "NFV",
                                    ' and a one-second pause follows before the loop ends.
                                    Gravar_Serie_Atualizada(txt_SerieNF.Text, X_ProEVento, lbl_Cod.Text, Codigo_Empresa, ed_Filial.Text)

                                    '#####################################################
                                    '# GERA LANCAMENTO DA SERIE DO LANCAMENTO ATUAL
                                    '#####################################################
                                    Gravar_Lancamento_Serie(txt_SerieNF.Text, X_ProEVento, "NFV", lbl_Cod.Text, Codigo_Empresa, ed_Filial.Text)
                                    '#################################################################

                                    System.Threading.Thread.Sleep(1000)
                                Else
                                    ' When the number is already taken, the duplicate is shown and
                                    ' 0 is returned. Neither the invoice nor the series is updated
                                    ' on this path.
                                    Exibe_Duplicidade_Lancamento_Serie(txt_SerieNF.Text, X_ProEVento, "NFV", lbl_Cod.Text, Codigo_Empresa, ed_Filial.Text)
                                    X_Retorno = 0
                                End If
                            End If
                            ' Reached on the success path, the duplicate path and the path where
                            ' the invoice already had a number; each of them ends the loop.
                            Exit Do
                        Catch ex As Exception
                            ' Get_DeadLock decides from the error message. When it returns True,
                            ' the body runs again with the value already held in TbLocal; the
                            ' series is not queried again.
                            If Not Get_DeadLock(MethodBase.GetCurrentMethod().Name, Me.Name, ex.Message) Then
                                ' Any other error leaves the loop with X_Retorno unchanged, so the
                                ' NSU step below still runs.
                                Exit Do
                            End If
                        End Try
                    Loop
                Else
                    ' The user is told the series is not linked to this branch, and the NSU step
                    ' is skipped because the flag is now 0.
                    MsgBox("Série da Nota Fiscal Informada no Lançamento Atual não está Vinculada a Filial Atual", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    X_Retorno = 0
                End If

                ' Closing here lets TbLocal be reused for the NSU query.
                .Close()
            End With

            ''#######################################################
            ''# NUMERO LANCAMENTO 
            ''#######################################################
            If X_Retorno = 1 Then
                ' The NSU is assigned only when numbering succeeded or was not needed.
                With TbLocal
                    If .State = 1 Then .Close()

                    ' The series' last NSU is advanced first, so its row stays locked until the
                    ' invoicing transaction ends, and then read back for this invoice. A null
                    ' becomes 0, so the first NSU is 1.
                    CnBanco.Execute("UPDATE DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS SET NR_ULTIMA_NSU = ISNULL(NR_ULTIMA_NSU,0) + 1" & _
                                    " WHERE (CD_SERIE = " & Val(txt_SerieNF.Text) & ")" & _
                            " AND (CD_EMPRESA = " & Codigo_Empresa & ")" & _
                            " AND (CD_FILIAL = " & Val(ed_Filial.Text) & ")")
                    ' The read happens after the increment on the same connection, so it returns
                    ' the value just written.
                    X_SQLv1 = "SELECT ISNULL(NR_ULTIMA_NSU,0) AS NR_NSU " & _
                              "FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS " & _
                              "WHERE (CD_SERIE = " & Val(txt_SerieNF.Text) & ") AND (CD_EMPRESA = " & Codigo_Empresa & ") " & _
                              "AND (CD_FILIAL = " & Val(ed_Filial.Text) & ")"
                    Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbLocal, X_SQLv1)
                    X_SQLv1 = String.Empty

                    ' The filter is the same one used by the update above, so a row here is the
                    ' row that was just incremented.
                    If .RecordCount > 0 Then
                        frm_Principal.st_Status.Text = "Aguarde... Gerando NSU."
                        Application.DoEvents()
                        ' The invoice receives the advanced NSU, stamped with the database server
                        ' time. For example, 7 becomes 8.
                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET NR_NSU = " & .Fields("NR_NSU").Value & ", DT_GERACAO_NSU = GETDATE()" & _
                                        " WHERE (CD_LANCAMENTO = " & CLng(lbl_Cod.Text) & ")")
                        ' Refreshes the invoice row's hash after the NSU and its timestamp are
                        ' written.
                        GravarMD5(String.Format("CD_LANCAMENTO = {0}", CLng(lbl_Cod.Text)), "TBL_NOTAS_FATURAMENTO", "")
                    Else
                        ' No NSU is written, and the method returns 0.
                        MsgBox("Série da Nota Fiscal Informada no Lançamento Atual não está Vinculada a Filial Atual", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        X_Retorno = 0
                    End If
                    .Close()
                End With
            End If
            '#################################################################
            TbLocal = Nothing

            ' Converts the flag to the Byte result, which is either 1 or 0.
            Documento_NotaFiscal_Numero = CByte(X_Retorno)
        Catch ex As Exception
            ' Any error outside the retry loop, including one in the NSU step, returns 0 without
            ' showing a message.
            X_Retorno = 0
            Documento_NotaFiscal_Numero = CByte(X_Retorno)
        End Try
    End Function

    ''' <summary>
    ''' Entry point for invoicing the current entry. It refuses cancelled or denied electronic
    ''' invoices and otherwise calls Documento_Fatura with note type 1. X_NFe, X_NFSe and the
    ''' reprocess flag are passed through unchanged.
    ''' </summary>
    Private Sub Documento_NotaFiscal(ByVal X_NFe As Boolean, ByVal X_NFSe As Boolean, Optional ByVal X_Reprocessar_Faturamento As Boolean = False)
        Try
            Dim TbEmpresaFilial As ADODB.Recordset
            Dim X_SQLv1 As String

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configurações do Formulário."
            Application.DoEvents()

            ' Mid(…, 1, 3) takes the leading status code of the text, so "101 …" gives "101",
            ' which blocks a cancelled NF-e. Codes 301 and 302 block a denied one.
            If Mid(ed_Status_NFE.Text, 1, 3) = "101" Then
                'REM ##############################################################
                'REM #               VERIFICAR DADOS DO DOCUMENTO FISCAL          #
                'REM ##############################################################
                MsgBox("Não é Possível Faturar uma NF-e Cancelada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            ElseIf Mid(ed_Status_NFE.Text, 1, 3) = "301" Or Mid(ed_Status_NFE.Text, 1, 3) = "302" Then
                'REM ##############################################################
                'REM #              VERIFICAR DADOS DO DOCUMENTO FISCAL           #
                'REM ##############################################################
                MsgBox("Não é Possível Faturar uma NF-e Denegada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Else
                ' The branch setting is read only when Documento_Status returns 2 and the invoice
                ' total is above 0. With And, both sides are always evaluated.
                If Documento_Status() = 2 And Val(ed_VlTotalNF.Text) > 0 Then
                    TbEmpresaFilial = New ADODB.Recordset
                    With TbEmpresaFilial
                        .ActiveConnection = CnBanco
                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                        ' Reads the form setting of the branch typed in ed_Filial. Val turns blank
                        ' text into branch 0.
                        X_SQLv1 = "SELECT X_SEG_NR_FORM FROM DBO.TBL_EMPRESAS_FILIAIS WHERE (CD_FILIAL = " & Val(ed_Filial.Text) & ")"
                        Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbEmpresaFilial, X_SQLv1)
                        X_SQLv1 = String.Empty

                        ' Both False and True lead to the same Documento_Fatura call with note
                        ' type 1.
                        Select Case .Fields("X_SEG_NR_FORM").Value
                            Case False
                                Documento_Fatura(1, X_NFe, X_NFSe, X_Reprocessar_Faturamento)

                            Case True
                                Documento_Fatura(1, X_NFe, X_NFSe, X_Reprocessar_Faturamento)

                        End Select
                        ' The recordset is closed and released once the branch setting has been
                        ' used.
                        .Close()
                    End With
                    TbEmpresaFilial = Nothing
                Else
                    ' In every other status, invoicing goes on directly without reading the branch
                    ' setting.
                    Documento_Fatura(1, X_NFe, X_NFSe, X_Reprocessar_Faturamento)
                End If
            End If
        Catch ex As Exception
            ' Errors are reported with the method name appended to the message.
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Invoices the current entry in three phases. First come checks that return early, then
    ''' preparation and saving of the record with further checks and a user confirmation, and
    ''' finally Faturar_Lancamento with the updates that depend on it. X_Reprocessar_Faturamento
    ''' skips the SEFAZ check and the stock-balance check.
    ''' </summary>
    Private Sub Documento_Fatura(ByVal X_NotaFiscal As Byte, ByVal X_NFe As Boolean, ByVal X_NFSe As Boolean, Optional ByVal X_Reprocessar_Faturamento As Boolean = False)
        Try
            '#################################################################################
            '# VERIFICANDO DADOS DO DOCUMENTO ANTES DE FATURAR
            '#################################################################################
            Call Atualizar_Menu_Status("Aguarde... Verificando dados do documento atual.")

            'REM ################################################
            'REM # LANCAMENTO INCOMPLETO
            'REM ################################################
            If X_Lancamento_Incompleto() Then
                ' Every check up to the user confirmation leaves with Exit Sub. The loading
                ' indicator has not been started yet, so nothing needs closing on these exits.
                Exit Sub
            End If

            'REM ################################################
            'REM # DOCUMENTO IMPORTADO
            'REM ################################################
            If X_Documento_Importado() Then
                Exit Sub
            End If

            'REM ################################################
            'REM # NOTA FISCAL JA FATURADA
            'REM ################################################
            If X_Nota_Faturada(X_NFe, X_NFSe) Then
                Exit Sub
            End If

            'REM ################################################
            'REM # NOTA FISCAL ELETRONICA JA FATURADA
            'REM ################################################
            If X_Nota_Eletronica_Faturada(X_NFe) Then
                ' The same check runs twice, once with the NF-e flag and once with the NFS-e flag.
                Exit Sub
            End If

            'REM ################################################
            'REM # NOTA FISCAL ELETRONICA JA FATURADA SERVICO MUNICIPAL
            'REM ################################################
            If X_Nota_Eletronica_Faturada(X_NFSe) Then
                Exit Sub
            End If

            'REM ################################################
            'REM # DOCUMENTO SEM VALOR...
            'REM ################################################
            If X_Documento_Sem_Valor() Then
                Exit Sub
            End If

            'REM ################################################
            'REM # QUANTIDADE DE VOLUMES ZERADA...
            'REM ################################################
            If X_Alertar_Volume_Nota_Esta_Zerado Then
                ' Zero volumes stop invoicing only when the alert option is on.
                If X_Quantidade_Volumes_Zerada() Then
                    Exit Sub
                End If
            End If

            ' When reprocessing, the check for a document already sent to SEFAZ is skipped, so an
            ' entry that was already transmitted can go through again.
            If Not X_Reprocessar_Faturamento Then
                'REM ################################################
                'REM # DOCUMENTO JA FATURADO NA SEFAZ
                'REM ################################################
                If X_Documento_Faturado_Sefaz() = True Then Exit Sub
            End If

            'REM ################################################
            'REM # BLOQUEIO DE FATURAMENTO PARA O CLIENTE ATUAL
            'REM ################################################
            If X_Revalidar_Bloquear_Vendas_Prazo Then
                ' The customer block is checked again only when that revalidation option is on.
                If X_Faturamento_Bloqueado_Para_Cliente() Then
                    Exit Sub
                End If
            End If

            'REM ################################################
            'REM # ALTERANDO OBSERVACAO NO CASO DE CLIENTE NOVO
            'REM ################################################
            If X_Gerar_Codigo_Nome_Obs_NF Then
                ' This observation step and the ones after it run before Gravar(0) and
                ' Gera_Mensagens; each is gated by its own option, except the DIFAL step, which
                ' runs every time.
                Call Observacao_Nome_Cliente()
            End If

            'REM ################################################
            'REM # ADICIONANDO OBSERVACAO LEI DA TRANSPARENCIA TOTAL DA NOTA
            'REM ################################################
            If Nr_Metodo_Gerar_Obs_Lei_Transparencia = TOTALIZADO_NF Then
                ' The transparency-law note for the whole invoice is added only when the
                ' configured method is TOTALIZADO_NF.
                Call Observacao_Lei_Transparencia_Totalizada()
            End If

            'REM ################################################
            'REM # ADICIONANDO OBSERVACAO SIMPLES NACIONAL
            'REM ################################################
            If X_Gerar_MSG_Simples_Nacional_Automatico Then
                Call Observacao_Simples_Nacional(True)
            End If

            'REM ##############################################################
            'REM #      GERANDO REGRAS DE OBSERVAÇÃO PARA O ITEM DE PEDIDO    #
            'REM ##############################################################
            If X_Gera_Regra_OBS_Emissao_Entrada Then
                Call Gerar_Mensagem_Regra()
            End If

            'REM ################################################
            'REM # OBSERVACAO LEI DIFAL DE ALIQUOTA
            'REM ################################################
            Call Observacao_DIFAL()

            '############################################################
            '# EFETIVANDO A VENDA REALIZADA COM DADOS DO ORÇAMENTO
            '############################################################
            Call Gravar(0)

            ' Messages are generated after the record is saved.
            Call Gera_Mensagens()

            ' This validation runs after saving, so a failure here stops invoicing but leaves the
            ' saved record in place.
            If X_Campos_Nao_Validados() Then
                Exit Sub
            End If

            If X_Revalidar_Frete_Outros_Origem Then
                ' Origin freight and other totals are checked again only when that option is on.
                Call Validar_Totais_LancamentoVenda_Origem(Me, lbl_Cod.Text)
            End If

            'REM ################################################################################################################
            'REM # REPOSICIONANDO REGISTRO, CASO TENHA SIDO ENVIADA MENSAGEM "LEI DA TRANSPARENCIA" NO CASO DE TOTALIZADO NA NOTA 
            'REM ################################################################################################################
            Codigo_Pesquisado = CLng(lbl_Cod.Text)
            ' Reloads the entry from the database into the form, so the checks that follow see the
            ' saved data and any added messages.
            Call Localizar()

            ' The CFOP check runs on the reloaded items.
            If X_Material_Sem_CFOP() Then
                Exit Sub
            End If

            'REM ################################################################################################################
            'REM # VERIFICA PRODUTO CONTROLADO VALIDA LIMITE IN VENDA MENSAL
            'REM ################################################################################################################
            Call Verificar_Produto_Controlado_Limite_Venda_Mensal()

            Call Atualizar_Menu_Status("Aguarde... Buscando Data Servidor.")

            '################################################################################################################
            '# Pegando Data Servidor
            '################################################################################################################
            Dt_Servidor_Documento_Fatura = Busca_DataHora_Servidor(1)

            ' These three form-level flags are reset on every run, so values from an earlier
            ' invoice do not carry over. The export check further down is reached only if a call
            ' in between sets X_Exportacao_Documento_Fatura again. The transporter step after
            ' invoicing runs only while X_Venda_Ordem_Documento_Fatura stays False.
            X_Venda_Ordem_Documento_Fatura = False
            X_Exportacao_Documento_Fatura = False
            X_Movimenta_Limite_Credito_Documento_Fatura = True

            'REM ################################################################################################################
            'REM # VERIFICA PRODUTOS SE EXISTE SALDO NO ESTOQUE
            'REM ################################################################################################################
            If Not X_Reprocessar_Faturamento Then
                ' The stock-balance check is skipped when reprocessing.
                If Not X_Produto_Tem_Estoque() Then
                    Exit Sub
                End If
            End If

            If X_Exportacao_Documento_Fatura Then
                If X_Falta_Dados_Exportacao_Alerta() Then
                    Exit Sub
                End If
            End If

            ' Invoicing stops when the payment form is not configured.
            If X_Forma_Pagamento_Nao_Configurada_Alerta() Then
                Exit Sub
            End If


            'REM ################################################
            'REM # VERIFICAR BOLETO BANCARIO
            'REM ################################################
            Call Verificar_Impressao_Boleto_Duplicata()

            ' The checks for pending finance and for exceeding the credit limit each receive the
            ' NF-e and NFS-e flags, and a True result ends the process.
            If Finalizar_Por_Pendencia_Financeira(X_NFe, X_NFSe) Then
                Exit Sub
            End If

            If Finalizar_Por_Passar_Limite_Credito(X_NFe, X_NFSe) Then
                Exit Sub
            End If

            ' Invoicing stops when the installments are incorrect.
            If X_Parcelas_Incorretas() Then
                Exit Sub
            End If

            'REM ################################################
            'REM # REGRA NOVA PARA MSG DIFAL
            'REM ################################################
            If X_Confirmar_Faturar_Lancamento(X_Reprocessar_Faturamento) = False Then
                ' User confirmation is the last point where the process can end before the loading
                ' indicator starts.
                Exit Sub
            End If

            ' From here on the indicator is shown. Later failures use Exit Try instead of Exit
            ' Sub, so the Loading_Fim call after the Try block still runs.
            Call Loading_Inicia()

            ' Every step in this block depends on Faturar_Lancamento returning True. On False,
            ' only the final Loading_Fim runs.
            If Faturar_Lancamento(X_Reprocessar_Faturamento, X_NotaFiscal, X_NFe) Then
                'REM ################################################################################################################
                'REM # REPOSICIONANDO REGISTRO, PARA CASO TENHAM SIDO POSSIVELMENTE ENVIADAS MENSAGENS
                'REM ################################################################################################################
                Codigo_Pesquisado = CLng(txt_Codigo.Text)
                ' Reloads the entry by txt_Codigo, the one lookup in this method that is not keyed
                ' by lbl_Cod.
                Call Localizar()

                ' The indicator is started again after the reload.
                Call Loading_Inicia()

                'REM ################################################
                'REM # GERANDO PARCELAS A PRAZO 
                'REM ################################################
                If Tipo_Forma_Pagamento() = APRAZO Then
                    ' Installments are generated only for a term payment that has none yet, so
                    ' running again does not create a second set.
                    If Documento_Verifica_Parcela() = NUMERO_ZERO Then
                        Call Documento_Gera_Parcelas()
                    End If
                End If

                'REM ################################################
                'REM # ATUALIZANDO ESTOQUE
                'REM ################################################
                If Not Atualizar_Estoque() Then
                    ' Exit Try skips every remaining step but still reaches Loading_Fim.
                    Exit Try
                End If

                'REM ################################################
                'REM # ATUALIZANDO ESTOQUE SERVICO
                'REM ################################################
                If X_Controlar_Estoque_Servicos Then
                    ' Service stock is updated only when that option is on, and a failure ends the
                    ' block the same way as a product stock failure.
                    If Not Atualizar_Estoque_Servico() Then
                        Exit Try
                    End If
                End If




                'REM ################################################
                'REM # GERANDO CONTABILIZACAO
                'REM ################################################
                Call Gera_Contabilizacao()

                Call Gera_Controle_Entrega()

                'REM ################################################
                'REM # GERANDO DESDOBRAMENTO DE CUSTOS AUTOMATICO
                'REM ################################################
                Call Gera_Desdobramento_Custos_Automatico(0, lbl_Cod.Text)

                'REM ################################################
                'REM # ATUALIZANDO NUMERO DE PARCELAS NO CLIENTE
                'REM ################################################
                Call Atualizar_Numero_Parcelas()

                'REM ################################################
                'REM # ATUALIZA OBSERVACOES TRANSPORTADOR X REDESPACHO
                'REM ################################################
                If Not X_Venda_Ordem_Documento_Fatura Then
                    ' The transporter and reship observations are updated only while the sale is
                    ' not marked as a sale order.
                    Call Atualiza_Observacoes_Transportador_Redespacho()
                End If

                'REM ################################################
                'REM # ATUALIZANDO STATUS DE ITENS PARCIAIS
                'REM ################################################
                Call Atualizar_Status_Itens_Pedido_Parcial()

                'REM ################################################################################################################
                'REM # ATUALIZA RELACIONAMENTOS
                'REM ################################################################################################################
                Call Atualiza_Relacionamentos(lbl_Cod.Text)

                'REM ################################################################################################################
                'REM # REPOSICIONANDO REGISTRO, CASO TENHA SIDO ENVIADA MENSAGEM REFERENTE AO VENDEDOR SEM ALIQUOTA DE COMISSAO
                'REM ################################################################################################################
                Codigo_Pesquisado = CLng(lbl_Cod.Text)
                ' Reloads the entry after the relationship updates, before the ticket, installment
                ' and order steps.
                Call Localizar()

                'REM ################################################
                'REM # ATUALIZANDO DADOS TICKET CEREAIS
                'REM ################################################
                Call Atualizar_Dados_Ticket_Cereais()

                'REM #################################################################################################
                'REM # exibindo alerta, caso NFV nao tenha parcelas com a forma de pagamento caso OS
                'REM # muito util nessa situacao, exibindo alerta antes de gerar exportacao
                'REM #################################################################################################
                Call Verificar_Existencia_Parcelas()

                'REM ################################################################################################################
                'REM # GERAR PEDIDO DE VENDA
                'REM ################################################################################################################
                Call Gerar_Venda_Ordem()

                'REM ################################################################################################################
                'REM # VERIFICANDO FORMA DE PAGAMENTO PARCELAS
                'REM ################################################################################################################
                If Verificar_Forma_Pagamento() = False Then Exit Try

                ' Settlement of an advance is offered only when that option is on.
                If X_Solicitar_Baixa_Adiantamento_NFV Then
                    Call Documento_Baixa_Adiantamento()
                End If

                'REM ################################################
                'REM # GERA COMPLEMENTAR DE NOTAS DE SAIDAS
                'REM ################################################
                Call Gera_Complementar_Notas_Saidas_Automatico(Me, CInt(lbl_Cod.Text), "NFV")

                ' Boleto data and the customer's last sale value are updated after the
                ' complementary notes.
                Call Gera_Dados_Boleto_Automatico()
                Call Atualizar_Valor_Ultima_Venda()

                'REM ################################################################
                'REM # ATUALIZANDO STATUS DO PEDIDO E ADICIONANDO NUMERO DA NOTA
                'REM ################################################################
                Call Atualizar_Status_Pre_Venda(STATUS_FATURADO)
                ' The pre-sale is marked as invoiced, and then the series print check receives the
                ' same note type and NF-e and NFS-e flags this method was given.
                Call Verificar_Serie_Imprime_Fatura(X_NotaFiscal, X_NFe, X_NFSe)

                'REM #############################################################
                'REM # CASO AINDA NÃO GEROU LINHA NO KARDEX... PROVAVELMENTE MATERIAL NAO TEM LAYOUT FISCAL
                'REM #############################################################
                If Not Verifica_Linha_Kardex_Estoque("NFV", lbl_Cod.Text, "41", Codigo_Empresa, Codigo_Filial) Then
                    ' Calls Atualizar_Estoque a second time when no kardex line exists for this
                    ' NFV entry. Its result is not checked here.
                    Atualizar_Estoque()
                End If

                Dim X_Forma_Pag As String = String.Empty
                ' Looks up the ECF description of the payment form entered in txt_FrPagto. Val
                ' turns a blank code into 0.
                X_Forma_Pag = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_FORMA_PAGAMENTO_ECF", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Val(txt_FrPagto.Text), "", "", False)

                ' Trim makes a blank description count as a missing one.
                If Trim(X_Forma_Pag) <> "" Then
                    ' The same description is recorded twice, with 1 and then 2 as the first
                    ' argument.
                    Call Gravar_Meio_Pagamento(1, lbl_Cod.Text, "", X_Forma_Pag)
                    Call Gravar_Meio_Pagamento(2, lbl_Cod.Text, "", X_Forma_Pag)
                Else
                    ' "Dinheiro" is recorded in both calls when the payment form has no ECF
                    ' description.
                    Call Gravar_Meio_Pagamento(1, lbl_Cod.Text, "", "Dinheiro")
                    Call Gravar_Meio_Pagamento(2, lbl_Cod.Text, "", "Dinheiro")
                End If

                ' Hashes are refreshed last, after every stock and invoice change in this block.
                ' The order is stock rows of this company and branch for the invoice's materials,
                ' then the invoice header, then its items.
                GravarMD5("", "TBL_MATERIAIS_ESTOQUE", String.Format("SELECT * FROM TBL_MATERIAIS_ESTOQUE E INNER JOIN TBL_NOTAS_FATURAMENTO_ITENS T ON E.CD_MATERIAL = T.CD_MATERIAL WHERE T.CD_LANCAMENTO = {0} AND E.CD_FILIAL = {1} AND E.CD_EMPRESA = {2}", CLng(lbl_Cod.Text), Codigo_Filial, Codigo_Empresa))
                GravarMD5(String.Format("CD_LANCAMENTO = {0}", CLng(lbl_Cod.Text)), "TBL_NOTAS_FATURAMENTO", "")
                GravarMD5(String.Format("CD_LANCAMENTO = {0}", CLng(lbl_Cod.Text)), "TBL_NOTAS_FATURAMENTO_ITENS", "")

            End If


        Catch Ex As Exception
            ' The inner Try has an empty Catch, so errors while settling the transaction are
            ' ignored and the original error is still reported.
            Try
                ' When no series entry is counted for this NFV entry, the transaction is
                ' cancelled. Otherwise a transaction is begun and then finalized.
                If Conta_Lancamento_Serie("NFV", lbl_Cod.Text, Codigo_Empresa, Codigo_Filial) = 0 Then
                    Call Transacao_Cancelar(Me)
                Else
                    Call Transacao_Iniciar(Me)
                    Call Transacao_Finalizar(Me)
                End If
            Catch
            End Try

            ' Closes the indicator before the error is shown.
            Call Loading_Fim()

            ' Reports the original error with the method name appended.
            Call Trata_Erros(Ex.Message + vbCrLf + "Natureza do Evento: " + MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

        ' Reached after normal completion, after an Exit Try and after the Catch block.
        Call Loading_Fim()
    End Sub
End Class

' Runs the invoicing of a non-sale note ("outras notas") from this form and the database updates
' that follow it. Documento_Fatura drives the flow: it runs a chain of guard checks, saves the
' form and invoices the entry, then calls the other methods here for stock, financial titles,
' import additions, markup, the cereal ticket and the installment count. Every step keys its SQL
' on the note code in lbl_Cod.Text and reads other form fields directly. Each direct UPDATE of a
' row is followed by GravarMD5 on the same rows. Financial generation runs inside its own
' transaction, while the error handler decides whether to commit or cancel an open transaction.
Imports System.Threading
Imports ADODB

Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens one transaction for payables and receivables. A failure in either one does not stop
    ''' the other, but rolls both back. The single flag collects failures from both and from the
    ''' commit.
    ''' </summary>
    Private Function Gerar_Financeiro_Tipo_Documento() As Boolean
        ' The flag starts True and is only ever set to False. With both generation flags off, the
        ' transaction is still opened and committed, and the result then depends only on that
        ' commit.
        Dim X_Gerou_Financeiro_CP As Boolean = True

        ' If no transaction can be opened, nothing is generated, and Documento_Fatura's Exit Try
        ' skips accounting and every later step.
        If Transacao_Iniciar(Me) = False Then
            Return False
        End If

        If X_GERA_FIN_CP Then
            If Gera_Contas_APagar() = False Then
                X_Gerou_Financeiro_CP = False
            End If
        End If

        If X_GERA_FIN_CR Then
            If Gera_Contas_AReceber() = False Then
                X_Gerou_Financeiro_CP = False
            End If
        End If

        ' A failed generation rolls back what either one wrote, so no title stays half made and a
        ' later run generates it whole. The installment check below runs after it.
        If X_Gerou_Financeiro_CP = False Then
            Transacao_Cancelar(Me)
        ElseIf Transacao_Finalizar(Me) = False Then
            X_Gerou_Financeiro_CP = False
        End If

        ' This check runs after the commit or rollback, so a False from here does not undo titles
        ' already committed. For example, a payment form whose CD_TIPO_PAGAMENTO is 1 with zero
        ' rows in TBL_NOTAS_EMITIDAS_PARCELAS shows the warning and returns False.
        If X_GERA_FIN_CP = True Or X_GERA_FIN_CR = True Then
            ' CLng throws on an empty or non-numeric payment form field; the exception reaches
            ' Documento_Fatura's handler.
            If CDbl(Busca_Campo_Tabela _
           (System.Reflection.MethodBase.GetCurrentMethod().Name,
            Me.Name,
            "CD_TIPO_PAGAMENTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO",
            "CD_FORMA_PAGAMENTO = " & CLng(txt_FrPagto.Text))) = 1 Then

                If Busca_Count("TBL_NOTAS_EMITIDAS_PARCELAS", "CD_NOTA = " & lbl_Cod.Text) <= 0 Then
                    MsgBox("Parcelas Financeiras não foram Geradas!" & vbNewLine & _
                           "Verifique o detalhamento de Parcelas.", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                    X_Gerou_Financeiro_CP = False
                End If
            End If
        End If

        Return X_Gerou_Financeiro_CP
    End Function

    Public Function Gerar_Adicoes() As Boolean
        ' SQL first carries the status bar text and is reused for the query afterwards.
        Dim SQL As String = "Aguarde... Pesquisando Adições."
        Atualizar_Menu_Status(SQL)

        ' Only notes with at least one import addition row are touched; for all others DS_OBS
        ' stays as it was.
        If Busca_Count("TBL_NOTAS_EMITIDAS_ITENS_DECLARACAO_IMPORTACAO_ADICOES", "CD_NOTA = " & lbl_Cod.Text) > 0 Then
            SQL = String.Empty

            Dim rs As New Recordset
            With rs
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' SUM without GROUP BY returns exactly one row, so the RecordCount test below passes
            ' whenever this query runs.
            SQL = "SELECT SUM(VL_PIS) AS VL_PIS, SUM(VL_COFINS) AS VL_COFINS, SUM(VL_OUTRAS) AS VL_OUTRAS" & _
            " FROM dbo.TBL_NOTAS_EMITIDAS_ITENS_DECLARACAO_IMPORTACAO_ADICOES" & _
            " WHERE(CD_NOTA = " & lbl_Cod.Text & ")"

            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rs, SQL)

            SQL = String.Empty

            If rs.RecordCount > 0 Then
                Dim Ds_Obs As String = ""
                If Trim(txt_OBS.Text) <> "" Then
                    Ds_Obs = txt_OBS.Text

                    ' Removing the same strings before appending them keeps a rerun from doubling
                    ' the text, but only while the totals are unchanged. For example, "Lote A
                    ' Valor Pis: 10.00 …" rerun with PIS 10.00 becomes "Lote A" plus fresh text.
                    ' If PIS is now 12.00, the old " Valor Pis: 10.00" stays in place. "Standard"
                    ' formats with two decimals and the current culture's separators.
                    Ds_Obs = Replace(Ds_Obs, " Valor Pis: " & Format(CDbl(rs.Fields("VL_PIS").Value), "Standard"), "")
                    Ds_Obs = Replace(Ds_Obs, " Valor Cofins: " & Format(CDbl(rs.Fields("VL_COFINS").Value), "Standard"), "")
                    Ds_Obs = Replace(Ds_Obs, " Valor Outras: " & Format(CDbl(rs.Fields("VL_OUTRAS").Value), "Standard"), "")
                End If

                Ds_Obs = Ds_Obs & " Valor Pis: " & Format(CDbl(rs.Fields("VL_PIS").Value), "Standard")
                Ds_Obs = Ds_Obs & " Valor Cofins: " & Format(CDbl(rs.Fields("VL_COFINS").Value), "Standard")
                Ds_Obs = Ds_Obs & " Valor Outras: " & Format(CDbl(rs.Fields("VL_OUTRAS").Value), "Standard")

                frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações Impostos Adições."
                Application.DoEvents()

                ' Single quotes are doubled so the observation text stays a valid SQL string
                ' literal.
                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET DS_OBS = '" & Replace(Ds_Obs, "'", "''") & "' WHERE CD_NOTA = " & lbl_Cod.Text)

                GravarMD5(String.Format("CD_NOTA = {0}", lbl_Cod.Text), "TBL_NOTAS_EMITIDAS")
            End If

            rs.Close()
            rs = Nothing
        End If
    End Function

    Private Function Atualiza_Ticket() As Boolean
        ' CD_CEREAIS links the note to a cereal movement entry; the note number is written back to
        ' that entry.
        Dim s_sql As String = Busca_Campo_Tabela _
(System.Reflection.MethodBase.GetCurrentMethod().Name,
Me.Name,
"CD_CEREAIS", "TBL_NOTAS_EMITIDAS",
"CD_NOTA = " & lbl_Cod.Text)

        ' When the link holds no number, no movement is updated.
        If IsNumeric(s_sql) Then
            Dim cmd As New Command
            cmd.ActiveConnection = CnBanco
            cmd.CommandType = CommandTypeEnum.adCmdText
            cmd.CommandText = "UPDATE DBO.TBL_CEREAIS_MOVIMENTO_ENTRADA_SAIDA SET CD_STATUS = 2, NR_NFE = ?" & _
            " WHERE (CD_LANCAMENTO = ?)"
            ' Parameters bind to the ? markers in append order, NR_NFE first. CLng throws if
            ' ed_Documento is not numeric.
            cmd.Parameters.Append(cmd.CreateParameter("NR_NFE", DataTypeEnum.adBigInt, ParameterDirectionEnum.adParamInput, , CLng(ed_Documento.Text)))
            cmd.Parameters.Append(cmd.CreateParameter("CD_LANCAMENTO", DataTypeEnum.adBigInt, ParameterDirectionEnum.adParamInput, , CLng(s_sql)))
            cmd.Execute()
        End If
    End Function

    Private Sub Atualizar_Numero_Parcelas()
        Dim SQL As String = "Aguarde... Atualizando Número de Parcelas."
        Atualizar_Menu_Status(SQL)

        ' The installment count is embedded as a literal. For example, three rows in
        ' TBL_NOTAS_EMITIDAS_PARCELAS give NR_PARCELAS = 3. It runs after financial generation, so
        ' it reflects the installments present at that point.
        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET NR_PARCELAS = " & Busca_Count("TBL_NOTAS_EMITIDAS_PARCELAS", "CD_NOTA = " & lbl_Cod.Text) & " WHERE (CD_NOTA = " & lbl_Cod.Text & ")")

        GravarMD5(String.Format("CD_NOTA = {0}", lbl_Cod.Text), "TBL_NOTAS_EMITIDAS")
    End Sub

    ''' <summary>
    ''' Documento_Fatura passes a Byte for X_NotaFiscal, so any nonzero value arrives here as True.
    ''' </summary>
    Private Sub Verificar_Serie_Imprime_Fatura(ByRef X_NotaFiscal As Boolean,
                                               ByRef X_NFe As Boolean)

        ' The comparison binds tighter than And, so this reads X_NotaFiscal And (X_NFe = False).
        ' Relatorio(0) runs only for a non-electronic note.
        If X_NotaFiscal And X_NFe = False Then
            Relatorio(0)
        End If
    End Sub

    Private Sub Documento_Fatura(ByVal X_NotaFiscal As Byte,
                                 ByVal X_NFe As Boolean,
                                 Optional ByVal X_Reprocessar_Faturamento As Boolean = False)
        Dim SQL As String

        Try
            SQL = "Aguarde... Verificando dados do documento atual."
            Atualizar_Menu_Status(SQL)

            Carrega_Configuracao_Tipo_Documento()

            ' Each guard returns True when invoicing must stop. These exits happen before
            ' Gravar(1) saves the form and before Loading_Inicia.
            If X_Lancamento_Incompleto() Then Exit Sub
            If X_Documento_Importado() Then Exit Sub
            If X_Nota_Faturada(X_NFe) Then Exit Sub
            If X_Nota_Eletronica_Faturada(X_NFe) Then Exit Sub
            If X_Finalidade_NFe_Referenciada(X_NFe) Then Exit Sub
            If X_Documento_Sem_Valor() Then Exit Sub
            If X_Nota_Sem_Item() Then Exit Sub
            If X_Alertar_Volume_Nota_Esta_Zerado = True Then
                If X_Quantidade_Volumes_Zerada() Then Exit Sub
            End If

            '----> Aqui não entra nunca com o reprocessar ativo.
            '----> A intenção é ver se existe Nota ou Nfe
            '----> alguma vez faturada para não fazer um novo lançamento.
            If Not X_Reprocessar_Faturamento Then
                If X_Documento_Faturado_Sefaz() Then Exit Sub
            End If

            If X_Alerta_Produto_Inativo_Outras_Notas Then
                X_Alerta_Produto_Inativo()
            End If

            If X_Gera_Regra_OBS_Emissao_Entrada Then
                Gerar_Mensagem_Regra()
            End If

            Observacao_DIFAL()

            ' The form is saved before the remaining checks, so the rule messages and DIFAL
            ' observation built above persist even if a later check stops the invoicing.
            Gravar(1)
            Gera_Mensagens()

            If X_Produto_Conferido() Then Exit Sub
            If X_Material_Sem_CFOP() Then Exit Sub
            ' Reprocessing skips the stock availability check as well as the Sefaz check above.
            If Not X_Reprocessar_Faturamento Then If Not X_Produto_Tem_Estoque() Then Exit Sub
            Informar_Cliente_Vinculado()

            If X_Confirmar_Faturar_Lancamento(X_Reprocessar_Faturamento) = False Then Exit Sub
            If X_Parcelas_Incorretas() Then Exit Sub

            Loading_Inicia()

            '----> Verifica se todos os itens do Lançamento possuem o Financeiro de acordo
            '----> com o Tipo de Documento. Se não existir cria os parametros faltantes.
            Verificar_Financeiro()

            ' Exit Try leaves without rolling anything back and goes straight to the Loading_Fim
            ' after the Try block.
            If Faturar_Lancamento(X_Reprocessar_Faturamento, X_NotaFiscal, X_NFe) = False Then Exit Try

            ' The form is reloaded so the steps below read the invoiced state of the entry.
            Codigo_Pesquisado = CLng(txt_Codigo.Text)

            Localizar()

            Gerar_Adicoes()

            '----> Tratamento de Observação Classificação CC-e.
            Atualiza_Observacoes_Venda_Ordem()

            ' With future stock, the cost and stock table updates are skipped, but the Kardex
            ' consistency check below still runs.
            If X_Estoque_Futuro = False Then
                '----> Atualizar custo Final com o último custo de Compra.
                Atualizar_CustoFinal_UltimaCompra()

                '----> Atualizar Tabela de Estoque (Materiais por Filial).
                If Atualizar_Estoque() = False Then Exit Try
            End If

            '----> Rotina de Consistência de Estoque.
            If Verifica_Linha_Kardex_Estoque _
            ("NFO", txt_Codigo.Text, IIf(Trim(lbl_Operacao.Text) = "ENTRADA", "2", "43"), Codigo_Empresa, Codigo_Filial) = False Then
                ' When the Kardex lines for this entry do not match, stock is recalculated.
                ' Entries pass "2" and every other operation passes "43".
                Atualizar_Estoque()
            End If

            '----> Gerar Financeiro do tipo de Documento.
            If Gerar_Financeiro_Tipo_Documento() = False Then Exit Try

            '----> Gerar Contabilizações.
            Gera_Contabilizacao()

            '----> Entrega
            If X_GERA_DEBITO_ENTREGA Then
                Gera_Controle_Entrega()
            End If

            '----> Gera Complementares automaticamente.
            Gera_Complementar_Notas_Saidas_Automatico(Me, lbl_Cod.Text, "NFO")

            '----> Faturamento do Custeio Operacional.
            Gera_Desdobramento_Custos_Automatico(1, lbl_Cod.Text)

            ' The comparison here is untrimmed, unlike the trimmed one used for the Kardex code.
            If lbl_Operacao.Text = "ENTRADA" Then
                '----> Atualiza as informações Originais de IPI e Markup.
                Atualiza_Valores()
            End If

            '----> Atualiza Tabela Base de Cereais.
            Atualiza_Ticket()

            '----> Atualizar Número de Parcelas.
            Atualizar_Numero_Parcelas()

            Loading_Fim()

            Codigo_Pesquisado = CLng(lbl_Cod.Text)

            ' The reload here uses lbl_Cod rather than txt_Codigo.
            Localizar()

            '----> Gerar Baixa por Devolução Lançamento.
            Gerar_Baixa_Devolucao()

            Verificar_Serie_Imprime_Fatura(X_NotaFiscal, X_NFe)

            SQL = String.Empty
            SQL = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                     Me.Name,
                                     "DS_FORMA_PAGAMENTO_ECF",
                                     "TBL_FINANCEIRO_FORMAS_PAGAMENTO",
                                     "CD_FORMA_PAGAMENTO = " & CLng(txt_FrPagto.Text))

            ' Both meio de pagamento codes, 5 and 6, receive the same description, falling back to
            ' "Dinheiro" when the payment form has no ECF description.
            If Trim(SQL) <> "" Then
                Gravar_Meio_Pagamento(5, lbl_Cod.Text, "", SQL)
                Gravar_Meio_Pagamento(6, lbl_Cod.Text, "", SQL)
            Else
                Gravar_Meio_Pagamento(5, lbl_Cod.Text, "", "Dinheiro")
                Gravar_Meio_Pagamento(6, lbl_Cod.Text, "", "Dinheiro")
            End If

            ' Refreshes the stored hash of every stock row, for this company and branch, whose
            ' material appears on the note.
            GravarMD5("", "TBL_MATERIAIS_ESTOQUE",
                      String.Format("SELECT * FROM TBL_MATERIAIS_ESTOQUE E INNER JOIN TBL_NOTAS_EMITIDAS_ITENS T ON E.CD_MATERIAL = T.CD_MATERIAL " &
                      "WHERE T.CD_NOTA = {0} AND E.CD_FILIAL = {1} AND E.CD_EMPRESA = {2}",
                        lbl_Cod.Text, Codigo_Filial, Codigo_Empresa))

        Catch Ex As Exception
            Loading_Fim()

            ' An open transaction is committed when a series launch already exists for the note
            ' and cancelled otherwise. Errors from this step are swallowed so Trata_Erros still
            ' reports the original exception.
            Try
                If Conta_Lancamento_Serie("NFO", lbl_Cod.Text, Codigo_Empresa, Codigo_Filial) = 0 Then
                    Transacao_Cancelar(Me)
                Else
                    Transacao_Finalizar(Me)
                End If
            Catch errx As Exception

            End Try

           Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)

        End Try

        ' This runs after a normal finish, an Exit Try and the catch, but not after the guard
        ' exits, which happen before Loading_Inicia.
        Loading_Fim()
    End Sub

    ''' <summary>
    ''' Updates replacement cost and markup for each item of an entry note, after waiting for a
    ''' pending cost if the branch's markup configuration asks for it.
    ''' </summary>
    Private Sub Atualiza_Valores()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Buscando Itens do Lançamento - Markup."
            Application.DoEvents()

            Dim rs As New Recordset
            Dim sSQL As String

            With rs
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            sSQL = "SELECT CD_ID" & _
            ", CD_NOTA" & _
            ", CD_ITEM" & _
            ", CD_MATERIAL" & _
            ", CD_CME" & _
            ", VL_UNITARIO" & _
            ", VL_UNITARIO_CONVERTIDO" & _
            ", DS_REGRA_CUSTO_FINAL" & _
            ", X_ATUALIZA_VALOR_REPOSICAO" & _
            " FROM DBO.SEL_NOTAS_EMITIDAS_ITENS" & _
            " WHERE CD_NOTA = " & lbl_Cod.Text

            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rs, sSQL)

            sSQL = String.Empty

            Dim lContador As Long

            If rs.RecordCount > 0 Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Forma de Cálculo do Markup."
                Application.DoEvents()

                ' The markup calculation mode is read per company and branch; only mode 1 takes
                ' action before the item loop.
                Select Case Busca_Campo_Tabela _
                    (System.Reflection.MethodBase.GetCurrentMethod().Name,
                     Me.Name,
                     "NR_FORMA_CALCULO", "TBL_EMPRESAS_FILIAIS_CONFIGURACOES_MARKUP",
                     "(CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & CLng(ed_Filial.Text) & ")")
                    Case 0
                        'Custo final cadastro do produto.

                    Case 1
                        'Custo Pendente.
                        lContador = 0

                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Custo Pendente Produto."
                        Application.DoEvents()

                        ' Only the first item's material is polled, because the recordset is still
                        ' on its first row. With Nr_Segundos_Servidor_Aplicacao at 30, the UI
                        ' thread waits at most about 30 one-second sleeps.
                        Do While Get_Custo_Pendente(rs.Fields("CD_MATERIAL").Value) = True
                            If lContador >= Nr_Segundos_Servidor_Aplicacao Then Exit Do

                            Thread.Sleep(1000)

                            lContador = lContador + 1
                        Loop

                    Case 2
                        'Custo Notas de Entradas Agrupadas

                End Select

                Do Until rs.EOF
                    frm_Principal.st_Status.Text = "Aguarde... Verificando se Atualiza Valor de Reposição."
                    Application.DoEvents()

                    If rs.Fields("X_ATUALIZA_VALOR_REPOSICAO").Value = True Then
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Valor de Reposição."
                        Application.DoEvents()

                        ' The converted unit price is preferred whenever it is positive; otherwise
                        ' the plain unit price is used.
                        If CDbl(rs.Fields("VL_UNITARIO_CONVERTIDO").Value) > 0 Then
                            ' The comma is swapped for a dot so decimal-comma cultures produce a
                            ' valid SQL number, for example 12,5 becomes 12.5.
                            CnBanco.Execute("UPDATE DBO.TBL_MATERIAIS SET VL_CUSTO_REPOSICAO = " & _
                                            Replace(CDbl(rs.Fields("VL_UNITARIO_CONVERTIDO").Value), ",", ".") & _
                                            " WHERE CD_MATERIAL = " & _
                                            rs.Fields("CD_MATERIAL").Value)
                        Else
                            CnBanco.Execute("UPDATE DBO.TBL_MATERIAIS SET VL_CUSTO_REPOSICAO = " & _
                                            Replace(CDbl(rs.Fields("VL_UNITARIO").Value), ",", ".") & _
                                            " WHERE CD_MATERIAL = " & _
                                            rs.Fields("CD_MATERIAL").Value)
                        End If

                        GravarMD5(String.Format("CD_MATERIAL = {0}", rs.Fields("CD_MATERIAL").Value), "TBL_MATERIAIS")
                    End If

                    ' Permissions 0 and 2 generate markup for every item; permission 1 skips it.
                    Select Case Nr_Permissao_Gerar_Markup
                        Case 0, 2
                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Markup"
                            Application.DoEvents()

                            Gera_Markup(rs.Fields("CD_NOTA").Value, _
                                        rs.Fields("CD_ITEM").Value, _
                                        rs.Fields("CD_MATERIAL").Value, _
                                        rs.Fields("CD_CME").Value, _
                                        ed_Documento.Text, _
                                        lbl_Entidade.Text)
                        Case 1
                            'NÃO GERA Markup
                    End Select

                    rs.MoveNext()
                Loop
            End If

            rs.Close()
            rs = Nothing

            frm_Principal.st_Status.Text = "Pronto."

        Catch Ex As Exception
           ' An exception stops the loop, so the remaining items are left without replacement cost
           ' or markup updates.
           Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)

        End Try
    End Sub
End Class

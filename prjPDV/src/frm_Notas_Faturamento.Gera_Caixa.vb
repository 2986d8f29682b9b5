' Posts a billing note's cash receipt into the daily current-account entries, then applies
' tax-retention deductions, optionally triggers accounting, and splits the entries. The same form
' also has handlers for printing the duplicate and re-querying an NF-e protocol. Gera_Caixa runs
' as one pass. It first checks for an existing posting. It then inserts a product entry and a
' service entry, keeps their identities, and uses those identities for the retention UPDATEs and
' the final Gera_Desdobramento_Automatico calls. Form fields such as lbl_Cod, txt_Cliente and
' txt_FrPagto supply every key, and the shared CnBanco connection runs every statement.
Imports nMivorio.Empresarial.Comum
Imports nMivorio.Empresarial.DocumentosEFiscal.NFe.Componentes
Imports nMivorio.Empresarial.Faturamento.Nota
Imports nMivorio.Empresarial.Faturamento.TEF
Imports nMivorio.Empresarial.Servicos.Configuracoes

Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when the note already has cash entries or when posting finishes, and False when
    ''' branch configuration is missing or any exception occurs. The note code in lbl_Cod.Text is
    ''' inlined into every query, so it must hold a numeric note key before this runs. The two
    ''' identity variables start at 0 and stay 0 for any entry that is not created, which is how
    ''' later steps tell whether a product or service entry exists.
    ''' </summary>
    Private Function Gera_Caixa() As Boolean
        Dim Rst_Gera_Caixa As ADODB.Recordset
        Dim Comando As String
        Dim Cd_Lancamento_Forma_Pagamento, Cd_Lancamento_Servico_Avista As Long
        Dim Cd_Conta_Corrente_PDV As String
        Try
            ' Each status update is followed by DoEvents so the main form can repaint its status
            ' bar during these synchronous database calls.
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Lançamento no Caixa."
            Application.DoEvents()

            Rst_Gera_Caixa = New ADODB.Recordset
            Comando = ""
            Cd_Lancamento_Forma_Pagamento = 0
            Cd_Lancamento_Servico_Avista = 0
            ' Cd_Conta_Corrente_PDV starts as "0" and is handed to ObterContaCorrentePDV with
            ' Cd_Impressora. Whatever text it holds afterward is placed verbatim as the
            ' CD_CONTA_CORRENTE value of both INSERTs.
            Cd_Conta_Corrente_PDV = "0"

            Call ObterContaCorrentePDV(Cd_Conta_Corrente_PDV, Cd_Impressora)

            With Rst_Gera_Caixa
                .ActiveConnection = CnBanco
                ' A client-side cursor is used so RecordCount gives a real row count, which every
                ' branch below tests.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClientBatch

                Comando = "SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS " & _
                          "WHERE CD_NOTA_FATURAMENTO  = " & lbl_Cod.Text
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Gera_Caixa, Comando)
                Comando = String.Empty

                ' Any existing entry linked to this note means it was already posted, so the
                ' method reports success without inserting again. Repeated calls therefore never
                ' duplicate the cash posting.
                If .RecordCount > 0 Then
                    .Close()
                    Rst_Gera_Caixa = Nothing
                    Return True
                End If

                ' Reached only when no entry exists, since the previous block returns otherwise.
                If .RecordCount = 0 Then
                    ' Client and payment codes are converted before any insert, so a non-numeric
                    ' value stops the posting while nothing has been written yet.
                    Dim Cd_Cliente_Valido As Long = CLng(txt_Cliente.Text)
                    Dim Cd_FrPagto_Valido As Long = CLng(txt_FrPagto.Text)
                    frm_Principal.st_Status.Text = "Aguarde... Gerando Lançamento no Caixa."
                    Application.DoEvents()

                    ' The same recordset object is reused for the next query, so it is closed
                    ' first. State 1 is the ADO open state.
                    If .State = 1 Then .Close()

                    Comando = "SELECT * FROM DBO.SEL_GERA_CAIXA_NOTAS_FATURAMENTO " & _
                              "WHERE CD_LANCAMENTO = " & lbl_Cod.Text
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Gera_Caixa, Comando)
                    Comando = String.Empty

                    ' An empty product view skips the product posting, so
                    ' Cd_Lancamento_Forma_Pagamento stays 0 and the PIS/COFINS deduction block
                    ' further down is skipped.
                    If .RecordCount > 0 Then
                        If IsDBNull(.Fields("CD_HISTORICO").Value) Then
                            MsgBox("Código do Histórico Contábil de Recebimentos não Configurado." & vbCrLf & _
                                   "Verifique o Cadastro da Filial.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                            .Close()
                            Rst_Gera_Caixa = Nothing
                            Return False
                        End If

                        ' The view's CD_CONTA_CORRENTE is only checked for null here. The INSERT
                        ' writes the PDV account from Cd_Conta_Corrente_PDV into that column
                        ' instead.
                        If IsDBNull(.Fields("CD_CONTA_CORRENTE").Value) Then
                            MsgBox("Código da Conta Caixa de Recebimentos não Configurado." & vbCrLf & _
                                   "Verifique o Cadastro da Filial.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                            .Close()
                            Rst_Gera_Caixa = Nothing
                            Return False
                        End If

                        ' Picks the entry account. A numeric item credit account is used when
                        ' present, otherwise the view's CD_CONTA_ENTRADA. Both branches build an
                        ' INSERT ... SELECT from the same view row. String.Format fills {0} with
                        ' the PDV account, so an account of "7" yields "CD_FILIAL, 7, CD_USUARIO".
                        ' The note code is appended after the format call.
                        If IsNumeric(.Fields("CD_CONTA_CTB_CREDITO_ITEN").Value) Then
                            CnBanco.Execute("INSERT INTO DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS(CD_ENTIDADE, CD_CONTA_ENTRADA, " & _
                                            "CD_ORIGEM_DADOS, CD_EMPRESA, CD_FILIAL, CD_CONTA_CORRENTE, " & _
                                            "CD_USUARIO, CD_USUARIOAT, CD_HISTORICO, DT_LANCAMENTO, DT_CONTABIL, DT_CADASTRO, " & _
                                            "DT_ATUALIZACAO, DS_REFERENTE, DS_OBS, NR_DOCUMENTO, VL_ENTRADA, CD_NOTA_FATURAMENTO) " & _
                                            String.Format("SELECT 	    CD_CLIENTE,  CD_CONTA_CTB_CREDITO_ITEN, 14, " & _
                                                          "CD_EMPRESA, CD_FILIAL, {0}, CD_USUARIO, CD_USUARIOAT, " & _
                                                          "CD_HISTORICO, DT_EMISSAO,    DT_EMISSAO,  DT_CADASTRO, DT_ATUALIZACAO, " & _
                                                          "'Lancamento Automático Nota de Venda a Vista', DS_OBS, NR_DOCUMENTO, VL_TOTAL,  CD_LANCAMENTO " & _
                                                          "FROM DBO.SEL_GERA_CAIXA_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = ", Cd_Conta_Corrente_PDV) & lbl_Cod.Text)
                        Else
                            CnBanco.Execute("INSERT INTO DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS(CD_ENTIDADE, CD_CONTA_ENTRADA, " & _
                                            "CD_ORIGEM_DADOS, CD_EMPRESA, CD_FILIAL, CD_CONTA_CORRENTE, " & _
                                            "CD_USUARIO, CD_USUARIOAT, CD_HISTORICO, DT_LANCAMENTO, DT_CONTABIL, DT_CADASTRO, " & _
                                            "DT_ATUALIZACAO, DS_REFERENTE, DS_OBS, NR_DOCUMENTO, VL_ENTRADA, CD_NOTA_FATURAMENTO) " & _
                                            String.Format("SELECT 	    CD_CLIENTE,  CD_CONTA_ENTRADA, 14, " & _
                                                          "CD_EMPRESA, CD_FILIAL, {0}, CD_USUARIO, CD_USUARIOAT, " & _
                                                          "CD_HISTORICO, DT_EMISSAO,    DT_EMISSAO,  DT_CADASTRO, DT_ATUALIZACAO, " & _
                                                          "'Lancamento Automático Nota de Venda a Vista', DS_OBS, NR_DOCUMENTO, VL_TOTAL,  CD_LANCAMENTO " & _
                                                          "FROM DBO.SEL_GERA_CAIXA_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = ", Cd_Conta_Corrente_PDV) & lbl_Cod.Text)
                        End If

                        ' Kept as the key of the product entry. The PIS/COFINS UPDATE and the
                        ' first Gera_Desdobramento_Automatico call target this value.
                        Cd_Lancamento_Forma_Pagamento = Busca_Identity("TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS")

                    End If

                    Dim Vl_Retencoes As String
                    Vl_Retencoes = ""

                    ' All three retention flags default to False. They stay False when the entity
                    ' lookup or the payment-form row gives nothing, and then no retention UPDATE
                    ' below can run.
                    Dim X_Desconta_Retencao_Total_NF, X_Desconta_Retencao_Parcelas, X_Desconta_Retencao_Parcelas_PIS_COFINS As Boolean
                    X_Desconta_Retencao_Total_NF = False
                    X_Desconta_Retencao_Parcelas = False
                    X_Desconta_Retencao_Parcelas_PIS_COFINS = False

                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configurações da Entidade."
                    Application.DoEvents()

                    ' The entity-level flag comes from the client's TBL_ENTIDADES row.
                    ' CStr(CLng(...)) forces the client code into a plain integer before it goes
                    ' into the filter.
                    X_Desconta_Retencao_Total_NF = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_DESCONTA_RETENCAO_TOTAL_NF", "TBL_ENTIDADES", "CD_ENTIDADE = " & CStr(CLng(txt_Cliente.Text)))

                    Dim Rst_Config_Pagto_Retencao As New ADODB.Recordset
                    With Rst_Config_Pagto_Retencao
                        .ActiveConnection = CnBanco
                        .CursorLocation = ADODB.CursorLocationEnum.adUseClientBatch

                        Comando = "SELECT X_DESCONTA_RETENCAO_PIS_COFINS_PARCELAS, X_DESCONTA_RETENCAO_PARCELAS " & _
                                  "FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO " & _
                                  "WHERE (CD_FORMA_PAGAMENTO = " & CStr(CLng(txt_FrPagto.Text)) & ")"
                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Config_Pagto_Retencao, Comando)
                        Comando = String.Empty

                        ' With no matching payment form, both payment-level retention flags keep
                        ' their False defaults.
                        If .RecordCount > 0 Then
                            X_Desconta_Retencao_Parcelas = Rst_Config_Pagto_Retencao.Fields("X_DESCONTA_RETENCAO_PARCELAS").Value
                            X_Desconta_Retencao_Parcelas_PIS_COFINS = Rst_Config_Pagto_Retencao.Fields("X_DESCONTA_RETENCAO_PIS_COFINS_PARCELAS").Value
                        End If

                        .Close()
                    End With

                    Rst_Config_Pagto_Retencao = Nothing

                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Serviços."
                    Application.DoEvents()

                    ' The product query is still open on Rst_Gera_Caixa at this point. It is
                    ' closed here so the same object can run the service query.
                    If .State = 1 Then .Close()

                    Comando = "SELECT * FROM DBO.SEL_GERA_CAIXA_NOTAS_FATURAMENTO_SERVICO_AVISTA " & _
                              "WHERE CD_LANCAMENTO = " & lbl_Cod.Text
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Gera_Caixa, Comando)
                    Comando = String.Empty

                    ' Service posting mirrors the product posting, with the same null checks and
                    ' early False return. An empty service view leaves
                    ' Cd_Lancamento_Servico_Avista at 0.
                    If .RecordCount > 0 Then
                        If IsDBNull(.Fields("CD_HISTORICO").Value) Then
                            MsgBox("Código do Histórico Contábil de Recebimentos não Configurado." & vbCrLf & _
                                   "Verifique o Cadastro da Filial.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                            .Close()
                            Rst_Gera_Caixa = Nothing
                            Return False
                        End If

                        If IsDBNull(.Fields("CD_CONTA_CORRENTE").Value) Then
                            MsgBox("Código da Conta Caixa de Recebimentos não Configurado." & vbCrLf & _
                                   "Verifique o Cadastro da Filial.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                            .Close()
                            Rst_Gera_Caixa = Nothing
                            Return False
                        End If

                        frm_Principal.st_Status.Text = "Aguarde... Gerando Caixa Serviços a Vista."
                        Application.DoEvents()

                        ' When CD_CONTA_ENTRADA_FILIAL is not numeric, the INSERT copies the view
                        ' rows as they are, using CD_CONTA_ENTRADA and each VL_TOTAL. User columns
                        ' come from Codigo_Usuario rather than from the view. Only the first
                        ' fetched row's value decides the branch.
                        If IsNumeric(.Fields("CD_CONTA_ENTRADA_FILIAL").Value) = False Then
                            CnBanco.Execute("INSERT INTO DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS(CD_ENTIDADE, CD_CONTA_ENTRADA, " & _
                                            "CD_ORIGEM_DADOS, CD_EMPRESA, CD_FILIAL, CD_CONTA_CORRENTE, " & _
                                            "    CD_USUARIO,             CD_USUARIOAT, " & _
                                            "CD_HISTORICO, DT_LANCAMENTO, DT_CONTABIL, DT_CADASTRO, " & _
                                            "DT_ATUALIZACAO, DS_REFERENTE, DS_OBS, NR_DOCUMENTO, VL_ENTRADA, CD_NOTA_FATURAMENTO) " & _
                                            String.Format("SELECT 	    CD_CLIENTE,  CD_CONTA_ENTRADA, 14, " & _
                                                          "CD_EMPRESA, CD_FILIAL, {0}, ", Cd_Conta_Corrente_PDV) & Codigo_Usuario & ", " & Codigo_Usuario & ", " & _
                                                          "CD_HISTORICO, DT_EMISSAO,    DT_EMISSAO,  DT_CADASTRO, DT_ATUALIZACAO, " & _
                                                          "'Lanc Automático NF Venda a Vista Servicos.', DS_OBS, NR_DOCUMENTO, VL_TOTAL,  CD_LANCAMENTO " & _
                                                          "FROM DBO.SEL_GERA_CAIXA_NOTAS_FATURAMENTO_SERVICO_AVISTA WHERE CD_LANCAMENTO = " & lbl_Cod.Text)
                        Else
                            ' With a numeric branch account, the rows are grouped and VL_TOTAL is
                            ' summed. Two service rows of 100 and 50 that share the grouping
                            ' columns become a single entry of 150.
                            CnBanco.Execute("INSERT INTO DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS(CD_ENTIDADE, CD_CONTA_ENTRADA, " & _
                                            "       CD_ORIGEM_DADOS, CD_EMPRESA, CD_FILIAL, CD_CONTA_CORRENTE, " & _
                                            "    CD_USUARIO,             CD_USUARIOAT, " & _
                                            "CD_HISTORICO, DT_LANCAMENTO, DT_CONTABIL, DT_CADASTRO, " & _
                                            "DT_ATUALIZACAO, DS_REFERENTE, DS_OBS, NR_DOCUMENTO, VL_ENTRADA,    CD_NOTA_FATURAMENTO) " & _
                                            String.Format("SELECT 	    CD_CLIENTE,  CD_CONTA_ENTRADA_FILIAL, 14, " & _
                                                          "CD_EMPRESA, CD_FILIAL, {0}, ", Cd_Conta_Corrente_PDV) & Codigo_Usuario & ", " & Codigo_Usuario & ", " & _
                                                          "CD_HISTORICO, DT_EMISSAO,    DT_EMISSAO,  DT_CADASTRO, DT_ATUALIZACAO, " & _
                                                          "'Lanc Automático NF Venda a Vista Servicos.', DS_OBS, NR_DOCUMENTO, SUM(VL_TOTAL), CD_LANCAMENTO " & _
                                                          "FROM DBO.SEL_GERA_CAIXA_NOTAS_FATURAMENTO_SERVICO_AVISTA WHERE CD_LANCAMENTO = " & lbl_Cod.Text & _
                                                          " GROUP BY CD_CLIENTE, CD_CONTA_ENTRADA_FILIAL, CD_EMPRESA, CD_FILIAL, " & _
                                                                    "CD_CONTA_CORRENTE, CD_HISTORICO, DT_EMISSAO, DT_EMISSAO, " & _
                                                                    "DT_CADASTRO, DT_ATUALIZACAO, DS_OBS, NR_DOCUMENTO, CD_LANCAMENTO")
                        End If

                        ' Kept as the key of the service entry. The retention UPDATE below and the
                        ' second desdobramento call target it.
                        Cd_Lancamento_Servico_Avista = Busca_Identity("TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS")

                        ' And binds tighter than Or, so this reads (Total_NF = False And Parcelas
                        ' = True) Or Total_NF = True, which is true whenever either flag is set.
                        ' The full ed_VlRetencoes amount is then subtracted from the service entry
                        ' only.
                        If X_Desconta_Retencao_Total_NF = False And X_Desconta_Retencao_Parcelas = True Or X_Desconta_Retencao_Total_NF = True Then
                            Vl_Retencoes = ed_VlRetencoes.Text

                            frm_Principal.st_Status.Text = "Aguarde... Calculando Desconto Retenção Imposto."
                            Application.DoEvents()

                            ' CDbl parses the text in the current culture, and Replace turns a
                            ' decimal comma into a point for SQL. A value of "4,50" becomes 4.5,
                            ' so an entry of 150 ends at 145.5.
                            CnBanco.Execute("UPDATE DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS SET " & _
                                            "VL_ENTRADA = VL_ENTRADA - " & Replace(CDbl(Vl_Retencoes), ",", ".") & _
                                            " WHERE CD_LANCAMENTO = " & Cd_Lancamento_Servico_Avista)
                        End If
                    End If

                    ' Product entries get a PIS/COFINS deduction only when they exist, when
                    ' neither service-level retention flag is set, and when the payment form
                    ' enables PIS/COFINS retention on installments. The two paths are therefore
                    ' never both applied through these flags.
                    If Cd_Lancamento_Forma_Pagamento > 0 Then
                        If X_Desconta_Retencao_Total_NF = False And X_Desconta_Retencao_Parcelas = False Then
                            If X_Desconta_Retencao_Parcelas_PIS_COFINS = True Then

                                ' A positive typed product retention is subtracted directly.
                                ' Otherwise the note's own PIS and COFINS totals are summed and
                                ' subtracted.
                                If ed_VlRetencoes_Produtos.Text > 0 Then
                                    frm_Principal.st_Status.Text = "Aguarde... Calculando Desconto Retenção Imposto - PIS/COFINS."
                                    Application.DoEvents()

                                    CnBanco.Execute("UPDATE DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS SET " & _
                                                    "VL_ENTRADA = VL_ENTRADA - " & Replace(CDbl(ed_VlRetencoes_Produtos.Text), ",", ".") & _
                                                    " WHERE CD_LANCAMENTO = " & Cd_Lancamento_Forma_Pagamento)
                                Else
                                    Dim Vl_Pis, Vl_Cofins As String

                                    Vl_Pis = ""
                                    Vl_Cofins = ""

                                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Valor Pis Retido."
                                    Application.DoEvents()

                                    ' Sum_Campo_Tabela result is treated as text. Anything
                                    ' non-numeric, such as an empty sum, is taken as 0 so the
                                    ' subtraction below still parses.
                                    Vl_Pis = Sum_Campo_Tabela("VL_PIS", "TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & lbl_Cod.Text)
                                    If IsNumeric(Vl_Pis) = False Then
                                        Vl_Pis = "0"
                                    End If

                                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Valor Cofins Retido."
                                    Application.DoEvents()

                                    Vl_Cofins = Sum_Campo_Tabela("VL_COFINS", "TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & lbl_Cod.Text)
                                    If IsNumeric(Vl_Cofins) = False Then
                                        Vl_Cofins = "0"
                                    End If

                                    frm_Principal.st_Status.Text = "Aguarde... Calculando Desconto Retenção Imposto - PIS/COFINS."
                                    Application.DoEvents()

                                    ' The two values are added as doubles before formatting. PIS
                                    ' 6.5 plus COFINS 30 subtracts 36.5 from the product entry.
                                    CnBanco.Execute("UPDATE DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS SET " & _
                                                    "VL_ENTRADA = VL_ENTRADA - " & Replace(CDbl(Vl_Pis) + CDbl(Vl_Cofins), ",", ".") & _
                                                    " WHERE CD_LANCAMENTO = " & Cd_Lancamento_Forma_Pagamento)
                                End If
                            End If
                        End If
                    End If

                    ' Accounting runs only when the global X_Contabilizar is set. The note's
                    ' entries are re-read from the table, so this pass picks up every entry linked
                    ' to the note, including the ones inserted above.
                    If Variaveis.X_Contabilizar Then
                        Dim Rst_Pesquisa_CCorrente As New ADODB.Recordset
                        With Rst_Pesquisa_CCorrente
                            .ActiveConnection = CnBanco
                            .CursorLocation = ADODB.CursorLocationEnum.adUseClientBatch

                            Comando = "SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS " & _
                                      "WHERE CD_NOTA_FATURAMENTO = " & lbl_Cod.Text
                            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Pesquisa_CCorrente, Comando)
                            Comando = String.Empty

                            If .RecordCount > 0 Then
                                Dim Cd_Lancamento_Lote As Long
                                Cd_Lancamento_Lote = 0
                                ' The stored procedure is called once per entry, with the entry
                                ' code and the numeric filial code from ed_Filial among its
                                ' arguments.
                                Do Until .EOF
                                    Cd_Lancamento_Lote = Rst_Pesquisa_CCorrente.Fields("CD_LANCAMENTO").Value
                                    frm_Principal.st_Status.Text = "Aguarde... Gerando Contabilizacao."
                                    Application.DoEvents()

                                    CnBanco.Execute("SP_CONTABIL_CONTABILIZAR " & CStr(Cd_Lancamento_Lote) & ", 3, " & CStr(CLng(ed_Filial.Text)) & ", 1, 1")
                                    Cd_Lancamento_Lote = 0
                                    .MoveNext()
                                Loop
                            End If

                            .Close()
                        End With

                        Rst_Pesquisa_CCorrente = Nothing
                    End If
                End If
                ' Reached after a full posting. It closes whichever query the shared recordset
                ' last held.
                .Close()
            End With

            Rst_Gera_Caixa = Nothing

            ' Both identities are passed even when one of them is 0 because that entry was not
            ' created.
            Gera_Desdobramento_Automatico(Me, Cd_Lancamento_Forma_Pagamento)
            Gera_Desdobramento_Automatico(Me, Cd_Lancamento_Servico_Avista)

            frm_Principal.st_Status.Text = "Pronto."

            Return True
        Catch ex As Exception
            ' Errors are reported through Trata_Erros with the method name and return False.
            ' Statements that have already run are not undone by this method.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the payment form selected in txt_FrPagto has CD_TIPO_PAGAMENTO equal to 0,
    ''' and False otherwise. The lookup uses the form field rather than the Cd_Forma_Pagamento
    ''' argument.
    ''' </summary>
    Function Verifica_Forma_Pagamento(Cd_Forma_Pagamento As Long) As Boolean
        Dim Achei As Boolean
        Achei = False
        Dim Rst_Pesquisa As New ADODB.Recordset
        Try
            frm_Principal.st_Status.Text = "Aguarde... Verificando Parcelas."
            Application.DoEvents()

            With Rst_Pesquisa
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClientBatch

                Dim Comando As String
                Comando = "SELECT CD_TIPO_PAGAMENTO FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO " & _
                          "WHERE CD_FORMA_PAGAMENTO = " & CStr(CLng(txt_FrPagto.Text))
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Pesquisa, Comando)
                Comando = String.Empty

                ' Reads the first returned row directly, and compares the field value to 0 to set
                ' the result.
                If Rst_Pesquisa.Fields("CD_TIPO_PAGAMENTO").Value = 0 Then
                    Achei = True
                Else
                    Achei = False
                End If

                .Close()
            End With
            Rst_Pesquisa = Nothing
            frm_Principal.st_Status.Text = "Pronto."

            Return Achei
        Catch ex As Exception
            ' On error the recordset is closed if still open. The error is reported and the
            ' current Achei is returned, which is False unless it had already been set to True
            ' before the failure.
            If Rst_Pesquisa IsNot Nothing AndAlso Rst_Pesquisa.State = 1 Then Rst_Pesquisa.Close()
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
            Return Achei
        End Try
    End Function

    ''' <summary>
    ''' Prints the duplicate only for invoiced notes. That means ed_Documento must be numeric and
    ''' ed_Status must equal 2, and any other state shows a warning and stops.
    ''' </summary>
    Private Sub btn_Duplicata_Click(sender As Object, e As EventArgs) Handles btn_Duplicata.Click
        Try
            If Not IsNumeric(ed_Documento.Text) _
            Or ed_Status.Text <> 2 Then
                MsgBox("Lançamento Atual ainda não foi Faturado. Processo não pode ser Realizado.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Exit Sub
            End If

            Call Relatorio_Duplicata()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Re-queries the SEFAZ protocol for the note's NF-e access key and then reloads the note. The
    ''' method exits early when there is no numeric note code or when
    ''' Exibe_Lancamentos_Chave_Duplicada reports True for the key.
    ''' </summary>
    Private Sub btn_Consulta_ReciboNFE_Click(sender As Object, e As EventArgs) Handles btn_Consulta_ReciboNFE.Click
        Try
            If Not IsNumeric(lbl_Cod.Text) Then
                Exit Sub
            End If

            If Exibe_Lancamentos_Chave_Duplicada(ed_NFE.Text, CInt(lbl_Cod.Text)) = True Then
                Exit Sub
            End If

            ' These checks run only when the stored NF-e status mentions DUPLICIDADE. The first
            ' count allows one match because the current note itself carries the key. The second
            ' blocks any match among issued notes. Single quotes in the key are doubled before the
            ' key goes into the filter.
            If ed_Status_NFE.Text.ToUpper.Contains("DUPLICIDADE") Then
                If Busca_Count("TBL_NOTAS_FATURAMENTO", _
                               "NR_CHAVE_NFE = " & Chr(39) & Replace(ed_NFE.Text, "'", "''") & Chr(39)) > 1 Then
                    MsgBox("ATENÇÃO... NF-e com Status de DUPLICIDADE!" & vbNewLine & _
                           "Existem mais de uma Nota Fiscal Lançada com o Número Informado!" & vbNewLine & _
                           "Consulta não é Permitida.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    Exit Sub
                End If

                If Busca_Count("TBL_NOTAS_EMITIDAS", _
                               "NR_CHAVE_NFE = " & Chr(39) & Replace(ed_NFE.Text, "'", "''") & Chr(39)) > 0 Then
                    MsgBox("ATENÇÃO... NF-e com Status de DUPLICIDADE!" & vbNewLine & _
                           "Nota Fiscal já Lançada em Outras Notas Fiscais!" & vbNewLine & _
                           "Consulta não é Permitida.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    Exit Sub
                End If
            End If

            Dim objNFe As nfe = New nfe

            ' A certificate name is requested only when the central certificate service is off and
            ' no name is stored. An empty reply aborts the query. The name is kept in
            ' Ds_Nome_Certificado for later calls.
            If (Not Variaveis.CentralCertificadosServico.ObterUsoCentralCertificados() AndAlso Trim(Ds_Nome_Certificado) = "") Then
                Ds_Nome_Certificado = objNFe.Busca_Nome_X509()
                If Trim(Ds_Nome_Certificado) = "" Then Exit Sub
            End If

            ' frm_Chamou records this form as the caller before the web-service call.
            Variaveis.frm_Chamou = Me.Name

            ' NF-e types "1" and "5" use the normal consultation endpoint, and every other type
            ' asks WS_Endereco_SCAN for a type-specific address.
            If txt_Tipo_NFe.Text = "1" _
            Or txt_Tipo_NFe.Text = "5" Then
                objNFe.WsConsultaRetornoEnvioNfe(Ds_Nome_Certificado, objNFe.WS_Endereco("NfeConsultaProtocolo"), ed_NFE.Text, 1, Variaveis.X_Recepcao_NFE_Eventos)
            Else
                objNFe.WsConsultaRetornoEnvioNfe(Ds_Nome_Certificado, objNFe.WS_Endereco_SCAN(txt_Tipo_NFe.Text, "NfeConsultaProtocolo"), ed_NFE.Text, 1, Variaveis.X_Recepcao_NFE_Eventos)
            End If

            ' Setting Codigo_Pesquisado before Localizar reloads the same note, so the screen
            ' shows the status returned by the query.
            Codigo_Pesquisado = CLng(lbl_Cod.Text)
            Call Localizar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Integracao_Contabil_Click(sender As Object, e As EventArgs) Handles btn_Integracao_Contabil.Click

    End Sub

End Class

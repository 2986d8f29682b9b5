' Saves one baixa (a payment against a receivable title) from this form and then runs the steps
' that follow it. Gravar first checks the required fields, the receipt date, the open balance and
' the user's limits for payments and discounts, then writes the row through the form-level
' recordset TbFinanceiroBaixaTitulos. After the row is written it runs the accounting procedure,
' records a client advance when the current account asks for one, and, for card (TEF) payment
' methods, creates a receivable for the card entity with its installments and a bank entry for the
' card fee. Nearly every step is limited to titles whose lab_Origem starts with "CR". Each stage
' sets a status text and calls DoEvents so the message is painted before the database work runs.
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Dominio.Entidades
Imports Mivorio.Empresarial.Servico

Partial Public Class frm_Financeiro_Baixa_Titulos_Baixa
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Comando is only checked after the row is written: 0 moves the form's buttons to the edit
    ''' state, and any other value leaves them as they are.
    ''' </summary>
    Private Sub Gravar(ByVal Comando As Byte)
        Try

            ' Gravar does nothing when the save button is disabled, whoever calls it, so the
            ' button's state also guards every other way into saving.
            If btn_Salvar.Enabled = False Then
                Exit Sub
            End If

            ' Formata_Campos runs here, before the checks read the text boxes, and runs again just
            ' before the fields are written.
            Formata_Campos()

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()

            ' None of these checks exits on its own; a failed check only marks the control in the
            ' shared ErrorProvider, and the later Verifica_ErrorProvider call decides whether to
            ' stop.
            If Not IsNumeric(txt_Conta_Corrente.Text) Then
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Conta_Corrente, "Código da Conta Corrente é Obrigatório.")
            End If
            If Not IsNumeric(txt_Conta_CTB.Text) Then
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Conta_CTB, "Código da Conta Contábil é Obrigatório.")
            End If
            If Not IsDate(txt_DtRecebimento.Text) Then
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_DtRecebimento, "A Data de Recebimento é Obrigatório.")
            End If
            ' The received value must be above zero; for example, 0 or -5 marks txt_VlRecebido.
            If CDbl(txt_VlRecebido.Text) <= 0 Then
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_VlRecebido, "O Valor do Recebimento deve ser Maior que Zero.")
            End If
            If Not IsNumeric(txt_Historico.Text) Then
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Historico, "Código do Histórico é Obrigatório.")
            End If
            If Not IsNumeric(txt_Moeda.Text) Then
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Moeda, "Código da Moeda é Obrigatório.")
            End If
            ' A receipt date earlier than the issue date asks the user first. Answering No marks
            ' the date field, but only for "CR" titles. Answering Yes clears that field's error,
            ' so the save goes on.
            If CDate(txt_DtRecebimento.Text) < CDate(ed_DtEmissao.Text) Then
                If MsgBox("A Data de Recebimento/Pagamento Informada é Anterior a Data de Emissão!" & Chr(13) & Chr(10) & "Continuar Baixa do Título?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.Critical, My.Application.Info.Title) = vbNo Then
                    Select Case Mid(lab_Origem.Text, 1, 2)
                        Case "CR"
                            Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_DtRecebimento, "A Data de Recebimento não pode ser Anterior a Data de Emissão.")
                    End Select
                Else
                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_DtRecebimento, "")
                End If
            End If
            ' A non-numeric lbl_ID means a new baixa, so the amount cannot exceed the open
            ' balance. For example, a balance of 150 and a payment of 200 marks the field. Edits
            ' of an existing baixa skip this check.
            If Not IsNumeric(lbl_ID.Text) Then
                If CDbl(txt_VlRecebido.Text) > CDbl(ed_VlSaldo.Text) Then
                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_VlRecebido, "O Valor do Pagamento ou Recebimento não pode ser maior que o Valor do Saldo em Aberto.")
                End If
            End If
            ' When Get_Situacao_Periodo_Contabil_Fiscal returns True for the company, branch and
            ' receipt date, the save stops here, and this method shows no message of its own.
            If Get_Situacao_Periodo_Contabil_Fiscal(Codigo_Empresa, ed_Filial.Text, txt_DtRecebimento.Text) Then
                Exit Sub
            End If
            ' All marks set above are checked together here. The first marked control gets focus,
            ' so the user lands on a field to fix.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Critical, My.Application.Info.Title)
                Procedures.Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            ' VL_MAXIMO_BAIXA_TITULOS_CR is read from the logged-in user's row. A value of 0 or
            ' less places no limit; for example, a limit of 500 blocks a payment of 600.
            Dim X_Limite_Baixa_CR As String = ""
            Select Case Mid(lab_Origem.Text, 1, 2)
                Case "CR"
                    frm_Principal.st_Status.Text = "Aguarde... Buscando Limite Baixa Contas a Receber."
                    Application.DoEvents()
                    X_Limite_Baixa_CR = Busca_Campo_Tabela((System.Reflection.MethodInfo.GetCurrentMethod.Name), Me.Name, "VL_MAXIMO_BAIXA_TITULOS_CR", "TBL_USUARIOS", "CD_CODUSUARIO = " & Codigo_Usuario, "", "", False) 'False = Não Abortar Instrução
                    If CDbl(X_Limite_Baixa_CR) > 0 Then
                        If CDbl(X_Limite_Baixa_CR) < CDbl(txt_VlRecebido.Text) Then
                            MsgBox("Valor do Recebimento Superior ao Limite Configurado para o Usuário!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Exit Sub
                        End If
                    End If
            End Select

            Select Case Mid(lab_Origem.Text, 1, 2)
                Case "CR"
                    ' The discount check only runs when there is a discount. It turns the discount
                    ' into a percentage of the received value and compares that with the user's
                    ' PR_MAXIMO_DESCONTO_FINANCEIRO.
                    If CDbl(txt_VlDesconto.Text) > 0 Then
                        Dim X_Limite_Desc_Fin As String = ""
                        Dim X_Perc_Desc As String = ""
                        ' Example: a discount of 10 on a received 200 gives 5, so a user limit of
                        ' 3 blocks the save while a limit of 5 lets it pass.
                        X_Perc_Desc = 100 * CDbl(txt_VlDesconto.Text) / CDbl(txt_VlRecebido.Text)
                        frm_Principal.st_Status.Text = "Aguarde... Buscando Limite Desconto Financeiro."
                        Application.DoEvents()
                        X_Limite_Desc_Fin = Busca_Campo_Tabela((System.Reflection.MethodInfo.GetCurrentMethod.Name), Me.Name, "PR_MAXIMO_DESCONTO_FINANCEIRO", "TBL_USUARIOS", "CD_CODUSUARIO = " & Codigo_Usuario, "", "", False) 'False = Não Abortar Instrução
                        ' A missing or non-numeric discount limit is treated as 0, which means no
                        ' limit.
                        If Not IsNumeric(X_Limite_Desc_Fin) Then
                            X_Limite_Desc_Fin = 0
                        End If
                        If CDbl(X_Limite_Desc_Fin) > 0 Then
                            If CDbl(X_Limite_Desc_Fin) < CDbl(X_Perc_Desc) Then
                                MsgBox("Valor do Desconto Superior ao Limite Configurado para o Usuário!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Exit Sub
                            End If
                        End If
                    End If
            End Select

            Dim X_Cheque As String
            frm_Principal.st_Status.Text = "Aguarde... Verificando Tipo de Moeda."
            Application.DoEvents()
            ' X_CHEQUE on the chosen currency decides whether this baixa must be tied to a
            ' received cheque. The same value is used again after saving to decide whether
            ' Gera_Limite_Credito runs.
            X_Cheque = Busca_Campo_Tabela((System.Reflection.MethodInfo.GetCurrentMethod.Name), Me.Name, "X_CHEQUE", "TBL_FINANCEIRO_MOEDAS", "CD_MOEDA = " & txt_Moeda.Text, "", "", False) 'False = Não Abortar Instrução
            Select Case Mid(lab_Origem.Text, 1, 2)
                Case "CR"
                    If CBool(X_Cheque) Then
                        ' With a cheque currency and no cheque number, the received-cheques form
                        ' opens so the user can register one. If the number is still empty when
                        ' that form returns, the currency is cleared and marked, and the save
                        ' stops.
                        If Trim(txt_NrCheque.Text) = "" Then
                            MsgBox("Para o Tipo de Moeda Deve Ser Cadastrado o Cheque Referente a Baixa Atual!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            frm_Nome = Me.Name
                            Centra_Detalhamento(frm_Financeiro_Cheques_Recebidos, 0)
                            If Trim(txt_NrCheque.Text) = "" Then
                                txt_Moeda.Text = ""
                                lbl_Moeda.Text = ""
                                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Moeda, "Deve se Cadastrado o Cheque Referente a Baixa Atual.")
                                Exit Sub
                            End If
                        End If
                        If Trim(txt_NrCheque.Text) <> "" Then
                            ' A typed cheque number must match at least one row in
                            ' TBL_FINANCEIRO_CHEQUES_RECEBIDOS. Single quotes are doubled so the
                            ' number stays inside its SQL string literal.
                            If Busca_Count("TBL_FINANCEIRO_CHEQUES_RECEBIDOS", "NR_DOCUMENTO = '" & Replace(Trim(txt_NrCheque.Text), "'", "''") & "'") <= 0 Then
                                MsgBox("Não Existe Nenhum Cheque Cadastrado Com o Número Informado!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Exit Sub
                            End If
                        End If
                    End If
            End Select

            Formata_Campos()

            Dim Comando_SQL As String 'Jogar Select dentro da String SQL
            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            Application.DoEvents()

            With TbFinanceiroBaixaTitulos
                ' The recordset is opened only while it is closed. The query selects CD_LANCAMENTO
                ' = 0 and the recordset then serves for AddNew, so it gives the column layout for
                ' the new row. A recordset left open by an earlier save is reused as it is.
                If .State = 0 Then 'adStateClosed
                    Select Case Mid(lab_Origem.Text, 1, 2)
                        Case "CR"
                            Comando_SQL = "SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS WHERE (CD_LANCAMENTO = 0)"
                            .Open(Comando_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                            Comando_SQL = ""
                    End Select
                End If
                ' For a new baixa a row is added and stamped with the creating user. Otherwise the
                ' fields below overwrite the recordset's current row.
                If Not IsNumeric(lbl_ID.Text) Then
                    .AddNew()
                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                    Select Case Mid(lab_Origem.Text, 1, 2)
                        Case "CR"
                            ' The item number comes from Busca_MaxItem over the launch and
                            ' installment of the row selected in the parent form's receivables
                            ' grid. So that grid must still have a current row.
                            ed_Item.Text = Busca_MaxItem("CD_ITEM", "TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS", "CD_LANCAMENTO = " & frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells("CD_LANCAMENTO").Value & " AND NR_PARCELA = " & frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells("NR_PARCELA").Value)
                    End Select
                End If
                .Fields("CD_LANCAMENTO").Value = ed_Lancamento.Text
                .Fields("CD_EMPRESA").Value = Codigo_Empresa
                .Fields("CD_MOEDA").Value = txt_Moeda.Text
                .Fields("DT_PAGAMENTO").Value = txt_DtRecebimento.Text
                .Fields("CD_ITEM").Value = ed_Item.Text
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Fields("CD_CONTA_CORRENTE").Value = txt_Conta_Corrente.Text
                .Fields("CD_HISTORICO").Value = txt_Historico.Text
                ' Optional codes are written as database NULL when their text is not numeric, so
                ' an empty accounting account, cheque number or payment method does not fail the
                ' conversion.
                If IsNumeric(txt_Conta_CTB.Text) Then
                    .Fields("CD_CONTA_CONTABIL").Value = txt_Conta_CTB.Text
                Else
                    .Fields("CD_CONTA_CONTABIL").Value = System.DBNull.Value
                End If
                If IsNumeric(txt_NrCheque.Text) Then
                    .Fields("NR_CHEQUE").Value = txt_NrCheque.Text
                Else
                    .Fields("NR_CHEQUE").Value = System.DBNull.Value
                End If
                .Fields("NR_PARCELA").Value = ed_NrParcela.Text
                ' Interest, payment, variation and discount are converted with CDbl before being
                ' stored; each box must hold a number at this point.
                .Fields("VL_JURO").Value = CDbl(txt_VlJuros.Text)
                .Fields("VL_PAGAMENTO").Value = CDbl(txt_VlRecebido.Text)
                .Fields("VL_VARIACAO").Value = CDbl(txt_VlVariacao.Text)
                .Fields("VL_DESCONTO").Value = CDbl(txt_VlDesconto.Text)
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)

                If IsNumeric(txt_FrPagto.Text) Then
                    .Fields("CD_FORMA_PAGAMENTO").Value = txt_FrPagto.Text
                Else
                    .Fields("CD_FORMA_PAGAMENTO").Value = System.DBNull.Value
                End If


                ' X_Gravou is set before Update runs.
                X_Gravou = True

                .Update()

                ' AtualizarCodigoHistoricoCaixa runs only after Update has returned inside the
                ' same With block.
                AtualizarCodigoHistoricoCaixa()
            End With

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."
            If Comando = 0 Then
                Controla_Botoes(4) 'Editar
            End If
            Select Case Mid(lab_Origem.Text, 1, 2)
                Case "CR"
                    If Not IsNumeric(lbl_ID.Text) Then
                        ' After the first save of a new baixa, the generated CD_ID is copied into
                        ' lbl_ID. Later saves of this form then take the edit path and skip the
                        ' balance check. Gera_Limite_Credito runs only for currencies that are not
                        ' cheques.
                        lbl_ID.Text = TbFinanceiroBaixaTitulos.Fields("CD_ID").Value
                        If Not CBool(X_Cheque) Then
                            Gera_Limite_Credito()
                        End If
                    End If
            End Select
            ' The saved item number is stored as the searched code before Localizar is called.
            Variaveis.Codigo_Pesquisado = ed_Item.Text
            Localizar()

            frm_Principal.st_Status.Text = "Gerando Lançamentos Contabeis."
            Application.DoEvents()

            Select Case Mid(lab_Origem.Text, 1, 2)
                Case "CR"
                    ' The accounting procedure gets different arguments depending on the title.
                    ' Without a billing note (CD_NOTA_FATURAMENTO is NULL), it receives the launch
                    ' code with 6. With a billing note, it receives the note code with 9. Branch,
                    ' installment and item are passed in both cases.
                    If IsDBNull(frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells("CD_NOTA_FATURAMENTO").Value) Then
                        ConexaoBd.CnBanco.Execute("SP_CONTABIL_CONTABILIZAR " & ed_Lancamento.Text & ", 6, " & ed_Filial.Text & ", " & ed_NrParcela.Text & ", " & ed_Item.Text)
                    Else
                        ConexaoBd.CnBanco.Execute("SP_CONTABIL_CONTABILIZAR " & frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells("CD_NOTA_FATURAMENTO").Value & ", 9, " & ed_Filial.Text & ", " & ed_NrParcela.Text & ", " & ed_Item.Text)
                    End If
            End Select

            Select Case Mid(lab_Origem.Text, 1, 2)
                Case "CR"
                    ' Client-advance rows for this launch, installment and item are deleted first,
                    ' so re-saving a baixa replaces its advance instead of adding a second one.
                    Deleta_Dados("DBO.TBL_ENTIDADES_ADIANTAMENTOS", "(CD_LCTO_CR = " & ed_Lancamento.Text & ") AND (NR_PARCELA = " & ed_NrParcela.Text & ") AND (CD_ITEM = " & ed_Item.Text & ") AND (X_ADTO_CLIENTE = 1)")
                    frm_Principal.st_Status.Text = "Aguarde... Verificando se a Conta Corrente informada gera movimento de adiantamento."
                    Application.DoEvents()
                    ' A new advance is only created when the chosen current account has
                    ' X_CONTA_ADIANTAMENTO_CLIENTE set.
                    If CBool(Busca_Campo_Tabela((System.Reflection.MethodInfo.GetCurrentMethod.Name), Me.Name, "X_CONTA_ADIANTAMENTO_CLIENTE", "TBL_FINANCEIRO_CONTA_CORRENTE", "CD_CONTA_CORRENTE = " & txt_Conta_Corrente.Text, "", "", False)) Then
                        frm_Principal.st_Status.Text = "Aguarde ... Gerando Adiantamento ao Cliente informado."
                        Application.DoEvents()
                        ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TBL_ENTIDADES_ADIANTAMENTOS WHERE (CD_LCTO_CR = " & ed_Lancamento.Text & ") AND (NR_PARCELA = " & ed_NrParcela.Text & ") AND (CD_ITEM = " & ed_Item.Text & ") AND (X_ADTO_CLIENTE = 1)")

                        ' VL_SAIDA is received plus interest minus discount; for example 100 + 5 -
                        ' 10 gives 95. Replace turns a decimal comma into a point, so 95,5 becomes
                        ' 95.5 in the SQL. The date is sent as yyyy/MM/dd and converted with style
                        ' 102. The same current account is used for both entry and exit.
                        ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_ENTIDADES_ADIANTAMENTOS(" & _
                                                  "    CD_ENTIDADE, " & _
                                                  "                CD_ITEM, " & _
                                                  "               NR_PARCELA, " & _
                                                  "                 CD_CONTA_CORRENTE_ENTRADA, " & _
                                                  "         CD_CONTA_CORRENTE_SAIDA, " & _
                                                  "           CD_EMPRESA, " & _
                                                  "            CD_FILIAL, " & _
                                                  "            VL_SAIDA, " & _
                                                  "                                                                                                  DT_LANCAMENTO, " & _
                                                  "                                                                              CD_LCTO_CR, " & _
                                                  "                DS_REFERENTE, " & _
                                                  "                                                 X_ADTO_CLIENTE)" & _
                                                  "VALUES " & _
                                                  "                                    (" & ed_Entidade.Text & ", " & ed_Item.Text & "," & ed_NrParcela.Text & "," & txt_Conta_Corrente.Text & ", " & txt_Conta_Corrente.Text & ", " & Codigo_Empresa & ", " & Codigo_Filial & ", " & Replace(CDbl(txt_VlRecebido.Text) + CDbl(txt_VlJuros.Text) - CDbl(txt_VlDesconto.Text), ",", ".") & ", CONVERT(DATETIME, '" & Format(CDate(txt_DtRecebimento.Text), "yyyy/MM/dd") & "',102), " & ed_Lancamento.Text & ", 'BAIXA DO ADTO NA NF NR.:" & Replace(ed_Documento.Text, "'", "''") & "', 1)")
                    End If
            End Select

            If Mid(lab_Origem.Text, 1, 2) = "CR" Then
                ' Se houver forma de pagamento informada ...
                If IsNumeric(txt_FrPagto.Text) Then
                    ' The repository is disposed in the Finally block whether the card steps
                    ' succeed or throw.
                    Dim repositorio As New RepositorioBase()
                    Try
                    ' Busca as informações que precisarei do título
                    Dim tituloAReceberConsulta = repositorio.BuscarPorQuery($"SELECT CD_CLIENTE, CD_FORMA_PAGAMENTO, NR_DOCUMENTO FROM TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_LANCAMENTO = {ed_Lancamento.Text}")

                    ' Inside this block txt_FrPagto is already numeric, so the payment method
                    ' always comes from the text box.
                    Dim codigoFormaPagamento As Integer = IIf(IsNumeric(txt_FrPagto.Text), txt_FrPagto.Text, tituloAReceberConsulta.CD_FORMA_PAGAMENTO)

                    ' The card steps only run when the payment method used in the baixa differs
                    ' from the one stored on the title.
                    If tituloAReceberConsulta.CD_FORMA_PAGAMENTO <> codigoFormaPagamento Then
                        ' Verificamos os dados da forma de pagamento do título, caso seja "E", 
                        ' será feito o lançamento de saída no empresarial e depois uma entrada 
                        ' na carteira do caixa, descontando a porcentagem da administradora
                        ' ver ID: 5729               
                        Dim formaPagamentoTitulo = repositorio.BuscarPorQuery($"SELECT X_GERAR_CR_ENTIDADE_TEF_NOTA_VENDA, PR_ADMINISTRADORA_TEF, CD_CARTEIRA_PDV, CD_ENTIDADE_TEF, CD_TIPO_PAGAMENTO, VL_ADICIONAL_PARCELAS, PR_ADICIONAL_PARCELAS, PR_ADICIONAL_PARCELAS FROM TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = {codigoFormaPagamento}")

                        ' Both conditions must hold: the payment method must have
                        ' X_GERAR_CR_ENTIDADE_TEF_NOTA_VENDA set and a numeric PDV wallet.
                        If formaPagamentoTitulo.X_GERAR_CR_ENTIDADE_TEF_NOTA_VENDA AndAlso IsNumeric(formaPagamentoTitulo.CD_CARTEIRA_PDV) Then

                            Dim valorLancamento As Double = txt_VlRecebido.Text
                            ' Example: a payment of 200 with PR_ADMINISTRADORA_TEF of 3 gives a
                            ' fee of 6 and a new title of 194.
                            Dim valorDescontoAdministradora As Double = (valorLancamento * CDbl(formaPagamentoTitulo.PR_ADMINISTRADORA_TEF)) / 100
                            Dim valorTituloEntrada As Double = valorLancamento - valorDescontoAdministradora

                            Dim dataServidor As Date = Busca_DataHora_Servidor(1)

                            ' The new receivable belongs to the card entity (CD_ENTIDADE_TEF) in
                            ' the PDV wallet. It keeps the original title's document number and is
                            ' worth the payment minus the fee.
                            Dim tbAreceber = New ADODB.RecordsetClass
                            tbAreceber.ActiveConnection = ConexaoBd.CnBanco
                            tbAreceber.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                            tbAreceber.Open("SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE (CD_LANCAMENTO = 0)", , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                            Try
                            With tbAreceber
                                .AddNew()
                                .Fields("CD_USUARIO").Value = Codigo_Usuario
                                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                .Fields("DT_ATUALIZACAO").Value = dataServidor
                                .Fields("CD_EMPRESA").Value = Codigo_Empresa
                                .Fields("CD_FILIAL").Value = Codigo_Filial
                                .Fields("CD_CLIENTE").Value = formaPagamentoTitulo.CD_ENTIDADE_TEF
                                .Fields("CD_FORMA_PAGAMENTO").Value = codigoFormaPagamento
                                .Fields("CD_CARTEIRA").Value = formaPagamentoTitulo.CD_CARTEIRA_PDV
                                .Fields("DT_EMISSAO").Value = dataServidor
                                .Fields("DT_LANCAMENTO").Value = dataServidor
                                .Fields("NR_DOCUMENTO").Value = tituloAReceberConsulta.NR_DOCUMENTO
                                .Fields("VL_TITULO").Value = valorTituloEntrada
                                .Fields("DS_ESPECIE").Value = "TEF"
                                .Update()
                            End With
                            Catch
                                ' If writing the title fails, the recordset is closed before the
                                ' error is rethrown to the outer handler.
                                tbAreceber.Close()
                                Throw
                            End Try

                            ' The new title's CD_LANCAMENTO is read from the row just updated, and
                            ' the installments below are linked to it.
                            Dim codigoLancamentoTituloCaixa As Integer = tbAreceber.Fields("CD_LANCAMENTO").Value

                            tbAreceber.Close()

                            ' Installments are only created when the payment method has a non-zero
                            ' CD_TIPO_PAGAMENTO.
                            If formaPagamentoTitulo.CD_TIPO_PAGAMENTO <> 0 Then
                                If CDbl(formaPagamentoTitulo.PR_ADICIONAL_PARCELAS) > 0 Then
                                    ' A positive PR_ADICIONAL_PARCELAS raises the total before it
                                    ' is split. For example, 194 with 2 becomes 197.88.
                                    valorTituloEntrada = valorTituloEntrada + (valorTituloEntrada * CDbl(formaPagamentoTitulo.PR_ADICIONAL_PARCELAS)) / 100
                                End If

                                Dim trsFormasPagamentoDias As ADODB.Recordset = New ADODB.RecordsetClass
                                trsFormasPagamentoDias.ActiveConnection = ConexaoBd.CnBanco
                                trsFormasPagamentoDias.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                                Abrir_RecordSet("Gravar", Me.Name, trsFormasPagamentoDias, $"SELECT CD_ITEM, NR_DIAS FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO_DIAS WHERE (CD_FORMA_PAGAMENTO = {codigoFormaPagamento})")

                                ' One installment is created for each row in
                                ' TBL_FINANCEIRO_FORMAS_PAGAMENTO_DIAS for this payment method.
                                ' With no rows, no installments are written.
                                If trsFormasPagamentoDias.RecordCount > 0 Then

                                    Dim valorArredondado As Double
                                    Dim diferenca As Double
                                    Dim vl_ajuste As Double

                                    Dim gerarDiferencaPrimeiraParcela = retornarValorConsulta(Of Boolean)($"SELECT X_GERAR_DIFERENCA_PRIMEIRA_PARCELA FROM TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = {codigoFormaPagamento}", False, False)

                                    If valorTituloEntrada > 0 Then
                                        ' The total is divided by the number of rows and cut to
                                        ' two decimals. For example, 100 over 3 rows gives 33.33,
                                        ' and the remainder 100 - 99.99 = 0.01 goes into
                                        ' diferenca.
                                        valorArredondado = Truncate(valorTituloEntrada / trsFormasPagamentoDias.RecordCount, 2)
                                        ' The value's text is cut two characters past the comma
                                        ' that its Standard format shows.
                                        valorArredondado = CDbl(Microsoft.VisualBasic.Left(valorArredondado, InStr(1, Format(valorArredondado, "Standard"), ",", CompareMethod.Binary) + 2))
                                        diferenca = CDbl(Format(valorTituloEntrada - (valorArredondado * trsFormasPagamentoDias.RecordCount), "0.00"))
                                    End If

                                    ' When the total is 0 or less, valorArredondado stays 0 and no
                                    ' installments are inserted.
                                    If valorArredondado > 0 Then

                                        ' Due dates start from the server date. They are worked
                                        ' out for the card entity and this payment method, one
                                        ' call for each installment row.
                                        Dim calculoDataVencimentoOpcoes As New CalculoDataVencimentoOpcoes()
                                        calculoDataVencimentoOpcoes.CodigoCliente = formaPagamentoTitulo.CD_ENTIDADE_TEF
                                        calculoDataVencimentoOpcoes.CodigoFormaPagamento = codigoFormaPagamento
                                        calculoDataVencimentoOpcoes.DataBaseVencimento = dataServidor

                                        Dim opcoes As CalculoDataVencimentoOpcoes = calculoDataVencimentoOpcoes
                                        Dim servicoCalculoDataVencimento As New CalculoDataVencimento(opcoes)

                                        While Not trsFormasPagamentoDias.EOF

                                            Dim dataVencimento = servicoCalculoDataVencimento.ObterProximaDataVencimento(trsFormasPagamentoDias.Fields("Nr_Dias").Value)

                                            ' The adjustment depends on the rounding difference,
                                            ' the row's AbsolutePosition (1 for the first row) and
                                            ' the X_GERAR_DIFERENCA_PRIMEIRA_PARCELA flag read
                                            ' above.
                                            vl_ajuste = CalcularValorAjusteParcela(diferenca, trsFormasPagamentoDias.AbsolutePosition, gerarDiferencaPrimeiraParcela)

                                            ' Each installment is the rounded share plus its
                                            ' adjustment plus the fixed VL_ADICIONAL_PARCELAS; for
                                            ' example 33.33 + 0.01 + 0 gives 33.34. NR_PARCELA
                                            ' comes from the row's CD_ITEM, the date is sent as
                                            ' yyyyMMdd, and a decimal comma becomes a point.
                                            ConexaoBd.CnBanco.Execute("INSERT INTO TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS " &
                                                                 "(CD_LANCAMENTO, " &
                                                                   "CD_CARTEIRA, " &
                                                                   "CD_USUARIO, " &
                                                                   "CD_USUARIOAT, " &
                                                                   "NR_PARCELA, " &
                                                                   "DT_VENCIMENTO, " &
                                                                   "VL_PARCELA) " &
                                                                 $"VALUES " &
                                                                 $"                                              ({codigoLancamentoTituloCaixa}, " &
                                                                                                                $"{formaPagamentoTitulo.CD_CARTEIRA_PDV}, " &
                                                                                                                $"{Codigo_Usuario}, " &
                                                                                                                $"{Codigo_Usuario}, " &
                                                                                                                $"{trsFormasPagamentoDias.Fields("Cd_Item").Value}, " &
                                                                                                                $"'{Format(CDate(dataVencimento), "yyyyMMdd")}', " &
                                                                                                                $"{Replace(valorArredondado + vl_ajuste + CDbl(formaPagamentoTitulo.VL_ADICIONAL_PARCELAS), ",", ".")})")

                                            trsFormasPagamentoDias.MoveNext()
                                        End While
                                    End If

                                    valorArredondado = 0
                                    diferenca = 0
                                    vl_ajuste = 0
                                End If

                                trsFormasPagamentoDias.Close()
                                trsFormasPagamentoDias = Nothing
                            End If

                            ' The card fee is posted as an outgoing daily entry on the company's
                            ' TEF tariff account and history. With the example above, an exit of
                            ' 6.
                            Dim dadosContaCorrenteGerarTarifa = repositorio.BuscarPorQuery($"SELECT CD_CONTA_CORRENTE_TARIFA_TEF, CD_HISTORICO_TARIFA_TEF FROM TBL_EMPRESAS WHERE CD_EMPRESA = {Codigo_Empresa}")

                            Dim trsContaCorrenteLancamentosDiarios = New ADODB.RecordsetClass
                            trsContaCorrenteLancamentosDiarios.ActiveConnection = ConexaoBd.CnBanco
                            trsContaCorrenteLancamentosDiarios.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                            trsContaCorrenteLancamentosDiarios.Open("SELECT * FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE (CD_LANCAMENTO = 0)", , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                            With trsContaCorrenteLancamentosDiarios
                                .AddNew()
                                .Fields("CD_USUARIO").Value = Codigo_Usuario
                                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                .Fields("DT_ATUALIZACAO").Value = dataServidor
                                .Fields("CD_EMPRESA").Value = Codigo_Empresa
                                .Fields("CD_FILIAL").Value = Codigo_Filial
                                .Fields("CD_ENTIDADE").Value = formaPagamentoTitulo.CD_ENTIDADE_TEF
                                .Fields("CD_CONTA_CORRENTE").Value = dadosContaCorrenteGerarTarifa.CD_CONTA_CORRENTE_TARIFA_TEF
                                .Fields("CD_HISTORICO").Value = dadosContaCorrenteGerarTarifa.CD_HISTORICO_TARIFA_TEF
                                .Fields("DT_LANCAMENTO").Value = dataServidor
                                .Fields("DT_CONTABIL").Value = dataServidor
                                .Fields("NR_DOCUMENTO").Value = tituloAReceberConsulta.NR_DOCUMENTO
                                .Fields("VL_SAIDA").Value = valorDescontoAdministradora
                                .Update()
                            End With

                            trsContaCorrenteLancamentosDiarios.Close()

                        End If
                    End If
                    Finally
                    repositorio.Dispose()
                    End Try
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Se Empresa Usa Desdobramento De Custos."
            Application.DoEvents()
            ' When the company splits management costs on baixas, the cost-split form opens with
            ' this form recorded as its caller.
            If CBool(Busca_Campo_Tabela((System.Reflection.MethodInfo.GetCurrentMethod.Name), Me.Name, "X_DESDOBRA_PLANO_GERENCIAL_BAIXAS", "TBL_EMPRESAS", "CD_EMPRESA = " & Codigo_Empresa, "", "", False)) Then
                frm_Chamou = Me.Name
                Centra_Detalhamento(frm_Custos_Desdobramentos, 0)
            End If

            ' Se forma de pagamento Gerar NFCe
            If _repositorioFinanceiro.ObterFormaPagamento(txt_FrPagto.Text).GerarNFCe Then
                ' A payment method that generates NFCe opens the NFCe transmission form, prefilled
                ' with the client, the received value and the payment method. Otherwise the
                ' non-fiscal document form opens.
                Dim formTransmissaoNFCe As New TransmissaoNFCe()
                formTransmissaoNFCe.lblCliente.Text = lbl_Entidade.Text
                formTransmissaoNFCe.txtValorNFCe.Text = txt_VlRecebido.Text
                formTransmissaoNFCe.CodigoFormaPagamento = txt_FrPagto.Text
                formTransmissaoNFCe.CodigoCliente = ed_Entidade.Text
                Centra_Detalhamento_Sem_Maximizar(formTransmissaoNFCe, 2)
            Else
                Centra_Detalhamento_Sem_Maximizar(frm_Financeiro_Baixa_Titulos_Baixa_Documento_Nao_Fiscal, 2)
            End If


            st_Status.Text = "Pronto."

        Catch ex As Exception
            ' On any error, pending changes in the baixa recordset are cancelled when it is open.
            ' Rows already written by Update or by CnBanco.Execute stay as written, and the error
            ' is reported rather than rethrown.
            If TbFinanceiroBaixaTitulos.State <> 0 Then
                TbFinanceiroBaixaTitulos.CancelUpdate()
            End If
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

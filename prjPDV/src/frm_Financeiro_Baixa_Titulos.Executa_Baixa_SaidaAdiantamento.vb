' Settles selected accounts-receivable titles from the point-of-sale screen. Checking or
' unchecking a grid row adds or removes that title through adicionarLancamento and
' removerLancamento, which feed listaTitulos and the selected-total label. The settle button
' validates the form, confirms the total and checks the user's limit. It then writes one
' settlement row per title to TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS, links each row to the
' current cash register and can spend the client's advance balance held in Me.saldoAdiantamento.
' SaidaAdiantamento spends that same shared balance parcel by parcel for a single receivable
' entry.
Imports System.Data.SqlClient
Imports ADODB
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Entities

Partial Public Class frm_Financeiro_Baixa_Titulos
    Inherits Form

    Private Sub dgv_Contas_AReceber_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_Contas_AReceber.CellValueChanged

        ' Only checkbox cells react; a checked box passes the whole row, while an unchecked box
        ' passes just the CD_LANCAMENTO and NR_PARCELA keys.
        If Me.dgv_Contas_AReceber.Rows.Count > 0 Then

            If Me.dgv_Contas_AReceber.Item(e.ColumnIndex, e.RowIndex).GetType Is GetType(DataGridViewCheckBoxCell) Then

                If CBool(Me.dgv_Contas_AReceber.Item(e.ColumnIndex, e.RowIndex).FormattedValue) = True Then
                    adicionarLancamento(Me.dgv_Contas_AReceber.Rows(e.RowIndex))
                Else
                    removerLancamento(Me.dgv_Contas_AReceber.Rows(e.RowIndex).Cells("CD_LANCAMENTO").Value, Me.dgv_Contas_AReceber.Rows(e.RowIndex).Cells("NR_PARCELA").Value)
                End If

            End If

        End If

    End Sub
    Private Sub btn_Executa_Baixa_Click(sender As Object, e As EventArgs) Handles btn_Executa_Baixa.Click

        Dim rsTitulos As Recordset = Nothing
        Try
            'Valida se Alguma Tela da Baixa foi Chamada!
            Dim Tab_Ativa = Me.tab_Titulos.SelectedTab.Text
            ' The early exit applies only to the receivables tab with an empty grid; any other tab
            ' carries on into validation.
            If Tab_Ativa = "Contas a Receber" AndAlso Me.dgv_Contas_AReceber.RowCount <= 0 Then
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()

            ' Each failed check registers its own message on the shared ErrorProvider, so every
            ' invalid field is flagged at once before the single verification below.
            If Not IsNumeric(Me.txt_Moeda.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Moeda, "Código da Moeda é Obrigatório.")
            End If

            If Not IsNumeric(Me.txt_Historico.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Historico, "Código da Histórico Contábil é Obrigatório.")
            End If

            If Not IsNumeric(Me.txt_Conta_Corrente_Baixa.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Conta_Corrente_Baixa, "Código da Conta Corrente é Obrigatório.")
            End If

            If Not IsDate(Me.txt_DtRecebimento.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_DtRecebimento, "A Data de Recebimento é Obrigatório.")
            End If

            ' When Verifica_ErrorProvider reports errors on this form, the user is warned, focus
            ' moves to an errored control and nothing is written.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", vbCritical, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            ' This is a String, so the comparison below converts it to a number; label text that
            ' cannot be converted raises an exception, which ends in Trata_Erros.
            Dim vlDescontoJuro As String = 0
            Dim bl_Menor_DtEmissao As Boolean = False

            If Tab_Ativa = "Contas a Receber" Then
                ' EndEdit commits a checkbox still in edit mode so its CellValueChanged runs
                ' before the selected total is read from the label.
                Me.dgv_Contas_AReceber.EndEdit()
                Me.Ds_Contas_AReceber.Tables(0).GetChanges()
                vlDescontoJuro = Me.lbl_VlSaldo_Total_Selecionado.Text
            End If

            If vlDescontoJuro <= 0 Then
                MsgBox("Nenhum Título a Baixar.", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If

            If bl_Menor_DtEmissao Then

                If Me.tab_Titulos.SelectedTab.Text = "Contas a Receber" AndAlso MsgBox("Existem Títulos com Data de Recebimento Anterior a Data de Emissão!" & vbNewLine &
                 "Confirma Baixa dos Títulos?" & vbNewLine &
                 vbNewLine &
                 "Total Selecionado: " & Format(CDbl(vlDescontoJuro), "Standard"), vbCritical + vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then

                    Exit Sub

                End If

            Else
                ' vbDefaultButton2 makes No the default answer, so pressing Enter cancels the
                ' settlement.
                If MsgBox("Confirma Baixa do Valor Total Selecionado de : " & Format(CDbl(vlDescontoJuro), "Standard") & "?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then

                    Exit Sub

                End If

            End If

            Dim Vl_Maximo_Baixa_Titulos_CR As String = ""

            If Me.tab_Titulos.SelectedTab.Text = "Contas a Receber" Then

                frm_Principal.st_Status.Text = "Aguarde... Buscando Limite Baixa Contas a Receber."
                Application.DoEvents()

                Vl_Maximo_Baixa_Titulos_CR = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_MAXIMO_BAIXA_TITULOS_CR", "TBL_USUARIOS", "CD_CODUSUARIO = " & Variaveis.Codigo_Usuario, "", "", False)

                ' A limit of zero or less means no limit. For example, with a limit of 500 and a
                ' selected total of 620 the settlement is refused, while a limit of 0 accepts any
                ' total.
                If CDbl(Vl_Maximo_Baixa_Titulos_CR) > 0 Then
                    If CDbl(Vl_Maximo_Baixa_Titulos_CR) < CDbl(vlDescontoJuro) Then
                        MsgBox("Valor do Recebimento Superior ao Limite Configurado para o Usuário!", vbExclamation, My.Application.Info.Title)
                        Exit Sub
                    End If
                End If

            End If

            Dim Sql As String = ""

            Dim NFCe As New TransmissaoNFCe
            If Me.tab_Titulos.SelectedTab.Text = "Contas a Receber" Then

                ' An empty title list ends the procedure silently, even though the user has
                ' already confirmed.
                If Me.listaTitulos.Count <= 0 Then Exit Sub

                rsTitulos = New Recordset
                rsTitulos.ActiveConnection = ConexaoBd.CnBanco
                rsTitulos.CursorLocation = CursorLocationEnum.adUseClient

                Dim cdClienteRegistro As Long = 0
                Dim adiantamento As Double = 0

                ' Sorting by client keeps each client's titles together, so the advance-balance
                ' question is asked once per client. Because cdClienteRegistro starts at 0, the
                ' first title always triggers that lookup.
                For Each itemLista As Dominio.ObjetosDeValor.BaixaTitulosPDV In listaTitulos.OrderBy(Function(x) x.cdCliente)

                    frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
                    Application.DoEvents()

                    If cdClienteRegistro <> itemLista.cdCliente Then
                        ' The spendable advance is reset for every new client and stays 0 unless
                        ' the user answers Yes.
                        adiantamento = 0
                        Me.saldoAdiantamento = Funcoes.ObterValorAdiantamentoDisponivel(itemLista.cdCliente)
                        If Me.saldoAdiantamento > 0 Then
                            Dim retorno = MsgBox(String.Format("Atenção!{0}{1}O Cliente Atual Possui Adiantamento em Aberto.{2}Saldo de Adiantamentos em Aberto R$ {3}{4}Deseja usar o saldo de adiantamento?", vbNewLine, vbNewLine, vbNewLine, Format(Me.saldoAdiantamento, "Standard"), vbNewLine), MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question, My.Application.Info.Title)

                            If retorno = MsgBoxResult.Yes Then
                                adiantamento = Me.saldoAdiantamento
                            End If
                        End If
                    End If

                    With rsTitulos
                        ' Titles with a received value of zero or less write nothing, but they
                        ' still update cdClienteRegistro below.
                        If CDbl(itemLista.vlRecebido) > 0 Then

                            ' State 1 is adStateOpen; the recordset is reopened for each title, so
                            ' the previous one must be closed first.
                            If rsTitulos.State = 1 Then
                                rsTitulos.Close()
                            End If
                            ' The CD_LANCAMENTO = 0 filter is used only to obtain the table's
                            ' column layout for AddNew; the new row is what gets written.
                            Sql = "SELECT CD_LANCAMENTO, NR_PARCELA, CD_MOEDA, CD_ITEM, CD_ID, CD_EMPRESA, CD_HISTORICO, CD_CONTA_CORRENTE, CD_USUARIO, " &
                                  "CD_USUARIOAT, CD_USUARIO_CONCILIACAO, DT_PAGAMENTO, DT_CONCILIACAO, DT_CONCILIACAO_SERVER, DT_CADASTRO, " &
                                  "DT_ATUALIZACAO, NR_CHEQUE, VL_PAGAMENTO, VL_JURO, VL_DESCONTO, VL_VARIACAO, CD_CONTA_CONTABIL, " &
                                  "CD_FORMA_PAGAMENTO " &
                                  "FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS " &
                                  "WHERE (CD_LANCAMENTO = 0)"
                            rsTitulos.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                            Sql = String.Empty
                            .AddNew()

                            .Fields("CD_USUARIO").Value = Variaveis.Codigo_Usuario

                            .Fields("CD_LANCAMENTO").Value = itemLista.cdLancamento

                            .Fields("CD_EMPRESA").Value = Variaveis.Codigo_Empresa

                            .Fields("CD_MOEDA").Value = Me.txt_Moeda.Text

                            .Fields("DT_PAGAMENTO").Value = Me.txt_DtRecebimento.Text

                            ' CD_ITEM comes from Busca_MaxItem, evaluated over the settlements of
                            ' the same entry and parcel.
                            .Fields("CD_ITEM").Value = Busca_MaxItem("CD_ITEM",
                                                                         "TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS",
                                                                         "CD_LANCAMENTO = " & itemLista.cdLancamento & " AND " &
                                                                         "NR_PARCELA = " & itemLista.nrParcela)
                            .Fields("CD_USUARIOAT").Value = Variaveis.Codigo_Usuario

                            .Fields("CD_CONTA_CORRENTE").Value = Me.txt_Conta_Corrente_Baixa.Text

                            .Fields("CD_HISTORICO").Value = Me.txt_Historico.Text

                            .Fields("CD_CONTA_CONTABIL").Value = Busca_Conta_Contabil(itemLista.cdCliente)

                            .Fields("NR_PARCELA").Value = itemLista.nrParcela

                            .Fields("VL_PAGAMENTO").Value = itemLista.vlRecebido

                            If IsNumeric(Me.txt_NrCheque.Text) Then
                                rsTitulos.Fields("NR_CHEQUE").Value = Me.txt_NrCheque.Text
                            Else
                                rsTitulos.Fields("NR_CHEQUE").Value = DBNull.Value
                            End If
                            ' Interest and fine are stored together. For example, a monthly
                            ' interest of 2.50 plus a fine of 10.00 gives VL_JURO = 12.50.
                            .Fields("VL_JURO").Value = CDbl(itemLista.vlJuroMensal) + CDbl(itemLista.vlMultaMensal)

                            .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)

                            If IsNumeric(Me.txtFormaPagamento.Text) Then
                                rsTitulos.Fields("CD_FORMA_PAGAMENTO").Value = Me.txtFormaPagamento.Text
                            Else
                                rsTitulos.Fields("CD_FORMA_PAGAMENTO").Value = DBNull.Value
                            End If

                            .Update()

                            ' The CD_ID of the row just written is used to attach the current cash
                            ' register to the settlement.
                            AtualizarCodigoHistoricoCaixa(.Fields("CD_ID").Value)

                            If adiantamento > 0 Then
                                Dim Sql_Insert_Adiantamento As String
                                ' Each title consumes the smaller of its received value and the
                                ' advance still left. For example, with an advance of 300 and
                                ' titles of 200 and 150, the first title uses 200 and the second
                                ' uses 100, leaving 0.
                                Dim adiantamentoGasto As Double = IIf(CDbl(itemLista.vlRecebido) > adiantamento, adiantamento, itemLista.vlRecebido)
                                ' The deposit account of the form is used for both the entry and
                                ' exit accounts. Single quotes in the PDV number are doubled so
                                ' the string literal stays valid.
                                Sql_Insert_Adiantamento = String.Format("INSERT INTO DBO.TBL_ENTIDADES_ADIANTAMENTOS(CD_ENTIDADE,     CD_ITEM, NR_PARCELA,       CD_CONTA_CORRENTE_ENTRADA,           CD_CONTA_CORRENTE_SAIDA,             CD_EMPRESA,       CD_FILIAL,       VL_SAIDA,                                        DT_LANCAMENTO,  CD_LCTO_CR,          DS_REFERENTE,                                            X_ADTO_CLIENTE){0} " & vbCrLf & "                                                                        VALUES                           ({1},   1,      {2},    {3},  {4},  {5}, {6}, {7},  GETDATE(),      {8},    'BAIXA DO ADTO NO PDV NR.: {9}', 1)",
                                                                        vbNewLine,
                                                                        itemLista.cdCliente,
                                                                        itemLista.nrParcela,
                                                                        Me.txt_Conta_Corrente_Baixa.Text,
                                                                        Me.txt_Conta_Corrente_Baixa.Text,
                                                                        Variaveis.Codigo_Empresa,
                                                                        Variaveis.Codigo_Filial,
                                                                        FormatDecimalValue(adiantamentoGasto),
                                                                        itemLista.cdLancamento,
                                                                        frm_Principal.st_PDV.Text.Replace("'", "''"))
                                ConexaoBd.CnBanco.Execute(Sql_Insert_Adiantamento)

                                adiantamento -= adiantamentoGasto
                            End If

                            ' Received values add up across all titles. The client label and code
                            ' are overwritten on each pass, so the NFCe form keeps the client of
                            ' the last title processed.
                            NFCe.txtValorNFCe.Text += CDbl(itemLista.vlRecebido)
                            NFCe.lblCliente.Text = itemLista.nomeCliente
                            NFCe.CodigoCliente = itemLista.cdCliente

                        End If
                    End With
                    cdClienteRegistro = itemLista.cdCliente
                Next
                ' The list is cleared only after every title has been written; an exception skips
                ' this and leaves the list intact.
                Me.listaTitulos.Clear()
            End If

            MsgBox("Titulos Selecionados Baixados com Sucesso.", MsgBoxStyle.Information, My.Application.Info.Title)


            If Me.tab_Titulos.SelectedTab.Text = "Contas a Receber" Then
                ' The NFCe form opens only for a numeric payment form whose GerarNFCe flag is set.
                ' AndAlso prevents looking up a non-numeric code, and every other case opens the
                ' non-fiscal document form.
                If IsNumeric(Me.txtFormaPagamento.Text) AndAlso Me._repositorioFinanceiro.ObterFormaPagamento(txtFormaPagamento.Text).GerarNFCe Then
                    NFCe.CodigoFormaPagamento = txtFormaPagamento.Text
                    Centra_Detalhamento_Sem_Maximizar(NFCe, 2)
                Else
                    Centra_Detalhamento_Sem_Maximizar(frm_Financeiro_Baixa_Titulos_Baixa_Documento_Nao_Fiscal, 2)
                End If
            End If

            ' Clears the settlement fields, hides the collective-settlement box and reloads the
            ' receivables grid for the next operation.
            Me.txt_Moeda.Text = ""
            Me.lbl_Moeda.Text = ""
            Me.txt_Conta_Corrente_Baixa.Text = ""
            Me.lbl_Conta_Corrente_Baixa.Text = ""
            Me.txt_Historico.Text = ""
            Me.lbl_Historico.Text = ""
            Me.txtFormaPagamento.Text = ""
            Me.lblFormaPagamento.Text = ""
            Me.txt_DtRecebimento.Text = ""
            Me.gb_BaixaColetiva.Visible = False
            Me.btn_Baixa_Coletiva.Checked = False
            Contas_AReceber()

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Any failure is reported with the name of this method. The Finally block then closes
            ' the recordset if it is still open.
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        Finally
            If rsTitulos IsNot Nothing AndAlso rsTitulos.State = 1 Then
                rsTitulos.Close()
            End If
        End Try

    End Sub

    Public Sub AtualizarCodigoHistoricoCaixa(codigoIdentificador As Integer)

        ' Looks up the cash register history for the logged user, passing 0 as the second
        ' argument.
        Dim caixaAtual = _repositorioFinanceiro.ObterHistoricoCaixa(_repositorioUsuario.ObterUsuario(Variaveis.Codigo_Usuario), 0)

        Dim tituloBaixaAReceber = _repositorioFinanceiro.ObterTituloAReceberBaixa(codigoIdentificador)

        If tituloBaixaAReceber IsNot Nothing Then

            ' The null-conditional leaves CodigoCaixa as Nothing when no cash register is found,
            ' and the settlement is still saved. When the settlement id does not exist, nothing is
            ' updated.
            tituloBaixaAReceber.CodigoCaixa = caixaAtual?.Codigo
            _repositorioFinanceiro.AtualizarEntidade(tituloBaixaAReceber)

        End If

    End Sub

    ''' <summary>
    ''' Spends Me.saldoAdiantamento across every parcel of one receivable entry. For each parcel it
    ''' runs the accounting procedure and inserts an advance-exit row on the client's advance
    ''' account. The balance carries over between calls, so a later call sees what earlier ones
    ''' consumed.
    ''' </summary>
    Private Sub SaidaAdiantamento(CodigoLancamentoContasReceber As Long, CodigoCliente As Long)

        Dim rsAdiantamentoSaida As Recordset = Nothing
        Try
            Dim Sql_Adiantamento As String
            Dim vlParcela As Double = 0D
            Dim nrParcela As Double = 0D
            Dim cdContaCorrenteAdiantamento As Long = 0
            Dim Ds_Filiais As New DataSet

            rsAdiantamentoSaida = New Recordset
            rsAdiantamentoSaida.ActiveConnection = ConexaoBd.CnBanco
            rsAdiantamentoSaida.CursorLocation = CursorLocationEnum.adUseClient

            Sql_Adiantamento = $"SELECT NR_PARCELA, VL_PARCELA, CD_CONTA_CORRENTE " &
                               $"FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS " &
                               $"WHERE CD_LANCAMENTO = {CodigoLancamentoContasReceber}"

            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rsAdiantamentoSaida, Sql_Adiantamento)
            Sql_Adiantamento = String.Empty

            ' An entry with no parcels writes nothing.
            If rsAdiantamentoSaida.RecordCount > 0 Then

                Dim cntbl = BuscaContaContabil(CodigoCliente)
                ' The account lookups run only when the client's ledger account is positive;
                ' otherwise cdContaCorrenteAdiantamento stays 0 in the inserts.
                If CDbl(CStr(cntbl)) > 0 Then
                    Ds_Filiais = Get_Configuracoes_Filial()

                    cdContaCorrenteAdiantamento = ObterContaCorrenteAdiantamentoCliente(CodigoCliente)

                    ' Reads the first row of the branch configuration; an empty configuration
                    ' table raises an exception, which is caught below.
                    Dim cdHstContabil = ToLong(Ds_Filiais.Tables(0).Rows(0).Item("CD_HISTORICO_ADIANTAMENTO_CLIENTE").ToString(), 0)

                    ' A missing advance history only shows a warning; processing of the parcels
                    ' still continues.
                    If cdHstContabil <= 0 Then
                        MsgBox($"Histórico de Adiantamentos não Configurado!{vbNewLine}Verifique o Cadastro de Filiais. {vbNewLine}[Menu / Gerenciador Empresa / Cadastro de Filiais].", vbExclamation, My.Application.Info.Title)
                        Dim cdPrimeiroHistorico As Long = retornarValorConsulta(Of Long)("SELECT CD_HISTORICO FROM TBL_CONTABIL_HISTORICO WHERE CD_HISTORICO > 0", 0, False)

                    Else
                        Dim historicoLcto = ToLong(Ds_Filiais.Tables(0).Rows(0).Item("CD_HISTORICO_ADIANTAMENTO_CLIENTE").ToString(), 0)

                    End If
                End If


                Dim Contator As Integer = 1
                Do While Not rsAdiantamentoSaida.EOF
                    vlParcela = rsAdiantamentoSaida.Fields("VL_PARCELA").Value
                    nrParcela = rsAdiantamentoSaida.Fields("NR_PARCELA").Value
                    Dim vlAdiantamentoUsadoNoTitulo As Double = 0
                    ' Each parcel takes the smaller of its value and the remaining balance. For
                    ' example, a balance of 100 over parcels of 60 and 60 uses 60, then 40, and
                    ' leaves 0; any further parcel records 0.
                    If Me.saldoAdiantamento > 0 Then
                        If Me.saldoAdiantamento > vlParcela Then
                            vlAdiantamentoUsadoNoTitulo = vlParcela
                        Else
                            vlAdiantamentoUsadoNoTitulo = Me.saldoAdiantamento
                        End If
                        Me.saldoAdiantamento -= vlAdiantamentoUsadoNoTitulo
                    End If

                    ' The accounting procedure runs for every parcel, whether or not any advance
                    ' was spent on it.
                    ConexaoBd.CnBanco.Execute($"SP_CONTABIL_CONTABILIZAR {CodigoLancamentoContasReceber}, 6, {Variaveis.Codigo_Filial}, {nrParcela}, 1")

                    ' The current client's advance account is used for both the entry and exit
                    ' accounts, and VL_SAIDA is the amount spent on this parcel.
                    Dim Sql_Insert_Adiantamento As String = $"INSERT INTO DBO.TBL_ENTIDADES_ADIANTAMENTOS(CD_ENTIDADE,             CD_ITEM, NR_PARCELA,       CD_CONTA_CORRENTE_ENTRADA,  CD_CONTA_CORRENTE_SAIDA,    CD_EMPRESA,       CD_FILIAL,       VL_SAIDA,     DT_LANCAMENTO,  CD_LCTO_CR,                      DS_REFERENTE,                                 X_ADTO_CLIENTE){vbNewLine} {vbCrLf}                                                                        VALUES           ( {CodigoCliente},  1,       {nrParcela},          {cdContaCorrenteAdiantamento},            {cdContaCorrenteAdiantamento},            {Variaveis.Codigo_Empresa}, {Variaveis.Codigo_Filial}, {FormatDecimalValue(vlAdiantamentoUsadoNoTitulo)}, GETDATE(),      {CodigoLancamentoContasReceber}, 'BAIXA DO ADTO NO PDV NR.: {frm_Principal.st_PDV.Text.Replace("'", "''")}', 1)"

                    ConexaoBd.CnBanco.Execute(Sql_Insert_Adiantamento)

                    Contator += 1

                    rsAdiantamentoSaida.MoveNext()
                Loop

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        Finally
            If rsAdiantamentoSaida IsNot Nothing AndAlso rsAdiantamentoSaida.State = 1 Then
                rsAdiantamentoSaida.Close()
            End If
        End Try

    End Sub

End Class

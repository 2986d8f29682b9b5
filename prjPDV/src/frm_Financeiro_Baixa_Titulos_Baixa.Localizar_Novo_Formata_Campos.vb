' Loads, prepares and saves the form for a payment ("baixa") of a receivable title. Localizar
' queries one payment by the launch and installment of the row selected in the parent form's
' receivables grid, plus the item code in Codigo_Pesquisado. It copies the payment into the edit
' controls, then Carrega_Dados_Cabecalho fills the header from that same grid row and
' Carrega_Recebimentos loads the receipts. Novo resets the form for a new entry. Formata_Campos
' normalises the money boxes and is called from most other routines. Only the "CR" prefix of
' lab_Origem is handled anywhere, and the shared recordset TbFinanceiroBaixaTitulos is closed
' before each reopen.
Imports ADODB
Imports MRG.Controls.UI
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Entities.Financeiro
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Entities

Partial Public Class frm_Financeiro_Baixa_Titulos_Baixa
    Inherits Form

    ''' <summary>
    ''' Stores the logged-in user's cash history code on the payment named by the launch,
    ''' installment and item boxes. There is no Try here, so a non-numeric Codigo_Usuario or a
    ''' repository failure reaches the caller.
    ''' </summary>
    Public Sub AtualizarCodigoHistoricoCaixa()
        Dim historicoCaixa = _repositorioFinanceiro.ObterHistoricoCaixa(_repositorioUsuario.ObterUsuario(Integer.Parse(Codigo_Usuario)))
        Dim tituloAReceberBaixa As TituloReceberBaixa = _repositorioFinanceiro.ObterTituloAReceberBaixa(ed_Lancamento.Text, ed_NrParcela.Text, ed_Item.Text)

        If Not tituloAReceberBaixa Is Nothing Then
            ' With no cash history the null-conditional sets CodigoCaixa to Nothing rather than
            ' keeping the old value.
            tituloAReceberBaixa.CodigoCaixa = historicoCaixa?.Codigo
            _repositorioFinanceiro.AtualizarEntidade(tituloAReceberBaixa)
        End If
    End Sub

    ''' <summary>
    ''' Reads the payment chosen in Codigo_Pesquisado into the form, then refreshes the header, the
    ''' receipts and the button state; any error is reported through Trata_Erros.
    ''' </summary>
    Private Sub Localizar()
        Try

            ' Zero means no item was chosen, so the method returns before touching the status bar
            ' or the recordset.
            If Codigo_Pesquisado = 0 Then Exit Sub

            Type_Cast(Me)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."

            ' Lets the status text repaint before the blocking query.
            Application.DoEvents()
            Dim Sql As String
            'Se existir dataview pendente, fecha-o ltimo aberto
            With TbFinanceiroBaixaTitulos


                ' State 1 is adStateOpen; ADO refuses to open a recordset that is already open.
                If .State = 1 Then .Close()
                ' Only the first two characters of lab_Origem are compared, and only "CR" builds a
                ' query.
                Select Case Mid(lab_Origem.Text, 1, 2)
                    Case "CR"
                        ' The filter pins the result to one installment of one launch and one
                        ' item, taking launch and installment from the parent grid's current row.
                        Sql = "SELECT * FROM DBO.SEL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS" +
                              " WHERE (CD_LANCAMENTO = " & frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells.Item("CD_LANCAMENTO").Value & ")" +
                              " AND (NR_PARCELA = " & frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells.Item("NR_PARCELA").Value & ")" +
                              " AND (CD_ITEM = " & Codigo_Pesquisado & ")"
                        ' No connection argument is passed, so the open relies on the recordset's
                        ' existing ActiveConnection.
                        .Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                        ' Clearing the code makes a later call without a new selection stop at the
                        ' guard above.
                        Codigo_Pesquisado = 0
                        Sql = String.Empty
                End Select

                ' Zero and the -1 that ADO reports when a count is unavailable both count as "not
                ' found"; that path leaves before the header and receipts are loaded.
                If .RecordCount <= 0 Then
                    Controla_Botoes(4)
                    Exit Sub
                Else
                    ' A field is copied only when it is numeric, or a date below, so nulls leave
                    ' the control's current text unchanged.
                    If IsNumeric(.Fields("CD_ID").Value) = True Then lbl_ID.Text = .Fields("CD_ID").Value
                    If IsNumeric(.Fields("CD_ITEM").Value) = True Then ed_Item.Text = .Fields("CD_ITEM").Value
                    If IsNumeric(.Fields("CD_MOEDA").Value) = True Then txt_Moeda.Text = .Fields("CD_MOEDA").Value
                    If IsNumeric(.Fields("CD_CONTA_CORRENTE").Value) = True Then txt_Conta_Corrente.Text = .Fields("CD_CONTA_CORRENTE").Value
                    If IsNumeric(.Fields("CD_HISTORICO").Value) = True Then txt_Historico.Text = .Fields("CD_HISTORICO").Value
                    If IsNumeric(.Fields("CD_CONTA_CONTABIL").Value) = True Then txt_Conta_CTB.Text = .Fields("CD_CONTA_CONTABIL").Value
                    If IsNumeric(.Fields("NR_CHEQUE").Value) = True Then txt_NrCheque.Text = .Fields("NR_CHEQUE").Value
                    If IsNumeric(.Fields("VL_JURO").Value) = True Then txt_VlJuros.Text = .Fields("VL_JURO").Value
                    If IsNumeric(.Fields("VL_PAGAMENTO").Value) = True Then txt_VlRecebido.Text = .Fields("VL_PAGAMENTO").Value
                    If IsNumeric(.Fields("VL_VARIACAO").Value) = True Then txt_VlVariacao.Text = .Fields("VL_VARIACAO").Value
                    If IsNumeric(.Fields("VL_DESCONTO").Value) = True Then txt_VlDesconto.Text = .Fields("VL_DESCONTO").Value
                    ' Payment date is forced to day/month/year, while the two audit dates below
                    ' use the default date-to-text conversion.
                    If IsDate(.Fields("DT_PAGAMENTO").Value) = True Then txt_DtRecebimento.Text = Format(.Fields("DT_PAGAMENTO").Value, "dd/MM/yyyy")

                    If IsDate(.Fields("DT_CADASTRO").Value) = True Then lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value
                    If IsDate(.Fields("DT_ATUALIZACAO").Value) = True Then lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value

                    st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                    Application.DoEvents()

                    ' Description fields are only tested for DBNull, not for type.
                    If Not IsDBNull(.Fields("DS_LOGIN").Value) Then lbl_Usuario.Text = .Fields("DS_LOGIN").Value
                    If Not IsDBNull(.Fields("DS_LOGINAT").Value) Then lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value
                    If Not IsDBNull(.Fields("DS_CONTA_CORRENTE").Value) Then lbl_Conta_Corrente.Text = .Fields("DS_CONTA_CORRENTE").Value
                    If Not IsDBNull(.Fields("DS_HISTORICO").Value) Then lbl_Historico.Text = .Fields("DS_HISTORICO").Value
                    If Not IsDBNull(.Fields("DS_MOEDA").Value) Then lbl_Moeda.Text = .Fields("DS_MOEDA").Value
                    If Not IsDBNull(.Fields("DS_CONTA_CONTABIL").Value) Then lbl_Conta_CTB.Text = .Fields("DS_CONTA_CONTABIL").Value


                    ' Only the code is tested; the description is assigned without a null check.
                    If IsNumeric(.Fields("CD_FORMA_PAGAMENTO").Value) = True Then
                        txt_FrPagto.Text = .Fields("CD_FORMA_PAGAMENTO").Value
                        lbl_FrPagto.Text = .Fields("DS_FORMA_PAGAMENTO").Value
                    End If

                    Select Case Mid(lab_Origem.Text, 1, 2)
                        Case "CR"
                            ' A set credit-limit flag on the grid row hides the warning label;
                            ' otherwise the label shows that the launch does not affect the credit
                            ' limit.
                            If frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells.Item("X_MOVIMENTA_LIMITE_CREDITO").Value = True Then
                                lbl_Movimenta_Limite_Credito.Visible = False
                            Else
                                lbl_Movimenta_Limite_Credito.Text = "LANÇAMENTO NÃO MOVIMENTA LIMITE DE CRÉDITO"
                                lbl_Movimenta_Limite_Credito.Visible = True
                            End If
                    End Select

                End If
            End With

            Carrega_Dados_Cabecalho()

            Select Case Mid(lab_Origem.Text, 1, 2)
                Case "CR"
                    Carrega_Recebimentos()
            End Select

            Controla_Botoes(4)

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Comando 0 creates a new record and may save the current one first, while 2 also closes the
    ''' search recordset; every value then clears and reformats the fields and sets button state 1.
    ''' </summary>
    Private Sub Novo(Comando As Byte)
        Try

            st_Status.Text = "Aguarde... Adicionando Novo Registro."
            Application.DoEvents()

            'Se estiver em Modo de Ediκo grava antes de Criar novo Registro
            If Comando = 0 Then 'CRIAR NOVO
                ' A disabled New button means creating is not allowed in the current state.
                If Not btn_Novo.Enabled Then Exit Sub
                'Se n∩┐╜o estiver Editando pergunta se grava o atual
                If Not btn_Editar.Enabled Then
                    ' Yes saves the current record with Gravar(0) before the fields are cleared.
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo,
                              My.Application.Info.Title) = MsgBoxResult.Yes Then Gravar(0)
                End If
            End If

            If Comando = 2 Then 'SE ZERAR BUSCA
                With TbFinanceiroBaixaTitulos
                    If .State = 1 Then .Close()
                End With
            End If

            Type_Cast(Me)

            Formata_Campos()
            Controla_Botoes(1)
            ' Defaults the checking account to the user's own. If the user is not found or has no
            ' account, the two-argument If gives 1.
            txt_Conta_Corrente.Text = If(_repositorioUsuario.ObterUsuario(Integer.Parse(Codigo_Usuario))?.CodigoContaCorrente, 1)

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the header from the parent grid's current row, recomputes the open balance and
    ''' preloads interest for new records.
    ''' </summary>
    Private Sub Carrega_Dados_Cabecalho()
        Try
            st_Status.Text = "Aguarde... Carregando dados Padrão."
            Application.DoEvents()

            ' Formatting first guarantees numeric text in txt_VlJuros before the <= 0 comparison
            ' below.
            Formata_Campos()
            Select Case Mid(lab_Origem.Text, 1, 2)
                Case "CR"
                    ed_Lancamento.Text = frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells.Item("CD_LANCAMENTO").Value
                    ed_Entidade.Text = frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells.Item("CD_CLIENTE").Value
                    lbl_Entidade.Text = frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells.Item("DS_CLIENTE").Value
                    ed_Documento.Text = frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells.Item("NR_DOCUMENTO").Value
                    ed_Especie.Text = IIf(Not IsDBNull(frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells.Item("DS_ESPECIE").Value), frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells.Item("DS_ESPECIE").Value, "")
                    ed_DtEmissao.Text = frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells.Item("DT_EMISSAO").Value
                    ed_DtVencimento.Text = frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells.Item("DT_VENCIMENTO").Value
                    ed_VlParcela.Text = frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells.Item("VL_PARCELA").Value
                    ed_NrParcela.Text = frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells.Item("NR_PARCELA").Value
                    ed_VlSaldo.Text = frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells.Item("VL_SALDO").Value
                    ed_Filial.Text = frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells.Item("CD_FILIAL").Value
                    ' The balance is the installment minus the sum of VL_PAGAMENTO in the payments
                    ' table. For example, 100.00 with payments of 30.00 and 20.00 gives 50.00. The
                    ' detail grid's row count decides whether that table has rows.
                    If dgv_Detalhamento.RowCount > 0 Then
                        ed_VlSaldo.Text = ed_VlParcela.Text - CDbl(Ds_Pesquisa.Tables("SEL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS").Compute("Sum(VL_PAGAMENTO)", ""))
                    Else
                        ed_VlSaldo.Text = CDbl(ed_VlParcela.Text)
                    End If
                    ' Only for an unsaved record (no numeric ID) with no interest typed yet.
                    ' Monthly interest and fine are added only when their columns are visible in
                    ' the parent grid; for example, 2.50 and 1.00 give 3.50.
                    If Not IsNumeric(lbl_ID.Text) AndAlso txt_VlJuros.Text <= 0 Then
                        If frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Columns("VL_JUROS_MENSAL").Visible = True Then txt_VlJuros.Text = txt_VlJuros.Text + CDbl(frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells.Item("VL_JUROS_MENSAL").Value)
                        If frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Columns("VL_MULTA_MENSAL").Visible = True Then txt_VlJuros.Text = txt_VlJuros.Text + CDbl(frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells.Item("VL_MULTA_MENSAL").Value)
                    End If
            End Select

            ' The CPF/CNPJ lookup runs only when the entity code is numeric.
            If IsNumeric(ed_Entidade.Text) Then ed_CNPJCPF.Text = Get_CPFCNPJ(ed_Entidade.Text)
            ' Runs again so the recomputed balance and interest get the Standard format.
            Formata_Campos()

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the totals query only while the recordset has no Source; later calls just requery
    ''' that same SQL, so a changed launch number does not change the filter.
    ''' </summary>
    Private Sub Carrega_Totais_Itens()
        Try
            st_Status.Text = "Aguarde... Atualizando Totais dos Itens."
            Application.DoEvents()


            If TbFinanceiroBaixaTitulos_Total.Source = "" Then
                Dim Sql As String

                With TbFinanceiroBaixaTitulos_Total
                    If .State = 1 Then .Close()

                    ' Val turns a non-numeric launch into 0. ISNULL makes every total 0 when no
                    ' rows match. The count is returned under the NR_CHEQUE alias and the payment
                    ' sum under VL_PRODUTOS.
                    Sql = "SELECT ISNULL(COUNT(*),0) AS NR_CHEQUE, ISNULL(SUM(VL_PAGAMENTO),0) AS VL_PRODUTOS, ISNULL(SUM(VL_BASE_ICMS),0) AS VL_BASE_ICMS, ISNULL(SUM(VL_BASE_ICMS_SUBST),0) AS VL_BASE_ICMS_SUBST, ISNULL(SUM(VL_ICMS),0) AS VL_ICMS, ISNULL(SUM(VL_IPI),0) AS VL_IPI, ISNULL(SUM(VL_ICMS_SUBST),0)  AS VL_ICMS_SUBST, ISNULL(SUM(VL_DESCONTO_ITEM),0) AS VL_DESCONTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS WHERE (CD_LANCAMENTO = " & Val(ed_Lancamento.Text) & ")"
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbFinanceiroBaixaTitulos_Total, Sql)

                    Sql = String.Empty
                End With
            End If

            ' Re-runs the stored query so the totals reflect the latest saved payments.
            TbFinanceiroBaixaTitulos_Total.Requery()

            Formata_Campos()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the money boxes into a uniform display form that the arithmetic elsewhere on the form
    ''' depends on.
    ''' </summary>
    Private Sub Formata_Campos()
        Try
            st_Status.Text = "Aguarde... Formatando Campos."
            Application.DoEvents()

            ' Non-numeric or empty boxes become 0 so later arithmetic and comparisons on them do
            ' not fail.
            If Not IsNumeric(txt_VlJuros.Text) Then txt_VlJuros.Text = 0
            If Not IsNumeric(txt_VlRecebido.Text) Then txt_VlRecebido.Text = 0
            If Not IsNumeric(txt_VlVariacao.Text) Then txt_VlVariacao.Text = 0
            If Not IsNumeric(txt_VlDesconto.Text) Then txt_VlDesconto.Text = 0
            ' "Standard" is the named numeric format with thousands separators and two decimals.
            ' Parcela and Saldo are formatted without the zero fill applied to the other four.
            txt_VlJuros.Text = Format(txt_VlJuros.Text, "Standard")
            txt_VlVariacao.Text = Format(txt_VlVariacao.Text, "Standard")
            txt_VlDesconto.Text = Format(txt_VlDesconto.Text, "Standard")
            txt_VlRecebido.Text = Format(txt_VlRecebido.Text, "Standard")
            ed_VlParcela.Text = Format(ed_VlParcela.Text, "Standard")
            ed_VlSaldo.Text = Format(ed_VlSaldo.Text, "Standard")

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Centres the headers of the code, date and cheque columns and right-aligns the money columns.
    ''' Columns are found by name, so a missing one throws and skips the remaining lines.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            dgv_Detalhamento.Columns("CD_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("DT_PAGAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("NR_CHEQUE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("VL_JURO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.Columns("VL_DESCONTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.Columns("VL_PAGAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            ' With auto-generation off, rebinding the grid does not add columns of its own.
            dgv_Detalhamento.AutoGenerateColumns = False
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub


End Class

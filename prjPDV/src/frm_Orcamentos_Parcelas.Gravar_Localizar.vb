' Adds and edits the installment rows of a quote in TBL_ORCAMENTOS_PARCELAS through an ADO
' recordset. The form can be opened from frm_Orcamentos or from frm_Orcamentos_Balcao (also for
' the PDV variant), and the shared frm_Chamou_Parcelas string picks which caller's controls are
' read. Carrega_Dados_Cabecalho copies the caller's header into this form. Gravar validates and
' writes one installment, then sets Codigo_Pesquisado and calls Localizar, which reloads that row
' from the SEL_ORCAMENTOS_PARCELAS view. Both paths end in Carrega_Totais_Parcelas, which
' refreshes the sum and the grid. TbOrcamentoParcelas is shared: Localizar leaves it on the found
' row, so a later Gravar writes into that row.
Imports ADODB

Partial Public Class frm_Orcamentos_Parcelas
    Inherits Form

    ''' <summary>
    ''' Saves one installment, and only while btn_Salvar is enabled. Some checks stop with Exit Sub
    ''' as soon as they fail. The value and due-date checks only pass messages to Provider_Erro, and
    ''' Verifica_ErrorProvider acts on those before anything is written.
    ''' </summary>
    Private Sub Gravar(Comando As Byte)
        Try
            If btn_Salvar.Enabled = False Then Exit Sub

            ' Sending TAB moves focus off the field being typed in, so its entry is settled before
            ' the fields are read below.
            SendKeys.Send("{TAB}")

            ' Formata_Campos runs first because it replaces a non-numeric value with 0, so the
            ' CDbl on the value below cannot fail on empty text.
            Formata_Campos()

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()

            If CDbl(txt_VlParcela.Text) <= 0 Then Provider_Erro(frm_Principal.ErrorProvider, txt_VlParcela, "Valor da Parcela deve ser Maior que Zero.")
            If IsDate(txt_DtVencimento.Text) = False Then Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "Data de Vencimento Inválida.")
            ' The day-limit check runs only when the header emission date parses as a date, and a
            ' False result ends the save silently.
            If IsDate(ed_DtEmissao.Text) = True Then
                If Verifica_Dias_Alterar_Dados(Me, ed_DtEmissao.Text) = False Then Exit Sub
            End If

            ' The expiry check uses the calling form's due date, not this form's. A due date one
            ' day before the caller's emission date is rejected.
            If frm_Chamou_Parcelas = "frm_Orcamentos" Then
                If Get_Lancamento_Vencido(frm_Orcamentos.txt_DtVencimento.Text, Me, True, False) = True Then Exit Sub
                If IsDate(txt_DtVencimento.Text) = True Then
                    If CDate(txt_DtVencimento.Text) < CDate(frm_Orcamentos.txt_DtEmissao.Text) Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "A Data de Vencimento não pode ser anterior a Data de Emissão.")
                        Exit Sub
                    End If
                End If
            End If

            If frm_Chamou_Parcelas = "frm_Orcamentos_Balcao" Or frm_Chamou_Parcelas = "frm_Orcamentos_Balcao_PDV" Then
                If Get_Lancamento_Vencido(frm_Orcamentos_Balcao.txt_DtVencimento.Text, Me, True, False) = True Then Exit Sub
                If IsDate(txt_DtVencimento.Text) = True Then
                    If CDate(txt_DtVencimento.Text) < CDate(frm_Orcamentos_Balcao.txt_DtEmissao.Text) Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "A Data de Vencimento não pode ser anterior a Data de Emissão.")
                        Exit Sub
                    End If
                End If
            End If

            ' Vl_Minimo_Parcela is text; anything non-numeric becomes "0", which disables the
            ' minimum. With a minimum of "50", an installment of 49.99 shows the message with
            ' 50.00 and stops the save.
            If IsNumeric(Vl_Minimo_Parcela) = False Then Vl_Minimo_Parcela = "0"

            frm_Principal.st_Status.Text = "Aguarde... Verificando Valor Mínimo Fr. Pagto."
            Application.DoEvents()

            If CDbl(txt_VlParcela.Text) < CDbl(Vl_Minimo_Parcela) Then
                MsgBox("VALOR DA PARCELA ABAIXO DO MÍNIMO PERMITIDO!" & vbCrLf & "Mínimo Permitido: " & Format(CDbl(Vl_Minimo_Parcela), "Standard"), vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If

            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            Else

                frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
                Application.DoEvents()

                Loading_Inicia()

                Dim strSQL As String

                With TbOrcamentoParcelas

                    ' A closed recordset means no installment was located since the last Novo(2).
                    ' It is opened as a dynamic, pessimistically locked cursor filtered on
                    ' CD_ORCAMENTO = 0, only as the target for AddNew.
                    If .State = ObjectStateEnum.adStateClosed Then

                        strSQL = "SELECT CD_ORCAMENTO, CD_USUARIO, CD_USUARIOAT, DT_CADASTRO, DT_ATUALIZACAO, DT_VENCIMENTO, NR_PARCELA, VL_PARCELA" &
                                 " FROM DBO.TBL_ORCAMENTOS_PARCELAS" &
                                 " WHERE (CD_ORCAMENTO = 0)"
                        .Open(strSQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic) : strSQL = String.Empty

                    End If

                    ' A non-numeric installment number marks a new row. The number comes from
                    ' Busca_MaxItem, scoped to the caller's quote code. CD_USUARIO is set only on
                    ' insert, while CD_USUARIOAT below is set on every save.
                    If IsNumeric(ed_NrParcela.Text) = False Then
                        .AddNew()
                        If frm_Chamou_Parcelas = "frm_Orcamentos" Then ed_NrParcela.Text = Busca_MaxItem("NR_PARCELA", "TBL_ORCAMENTOS_PARCELAS", "CD_ORCAMENTO = " & CLng(frm_Orcamentos.lbl_Cod.Text))
                        If frm_Chamou_Parcelas = "frm_Orcamentos_Balcao" Or frm_Chamou_Parcelas = "frm_Orcamentos_Balcao_PDV" Then ed_NrParcela.Text = Busca_MaxItem("NR_PARCELA", "TBL_ORCAMENTOS_PARCELAS", "CD_ORCAMENTO = " & CLng(frm_Orcamentos_Balcao.lbl_Cod.Text))
                        .Fields("NR_PARCELA").Value = ed_NrParcela.Text
                        .Fields("CD_USUARIO").Value = Codigo_Usuario
                    End If

                    ' These assignments apply to both a new row and the row Localizar left
                    ' current.
                    .Fields("CD_ORCAMENTO").Value = ed_Orcamento.Text
                    .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                    .Fields("DT_VENCIMENTO").Value = txt_DtVencimento.Text
                    .Fields("NR_PARCELA").Value = ed_NrParcela.Text
                    .Fields("VL_PARCELA").Value = CDbl(txt_VlParcela.Text)
                    ' The update timestamp comes from the server through Busca_DataHora_Servidor.
                    ' DT_CADASTRO is never set here.
                    .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(Mivorio.Empresarial.Negocios.ValidationManager.TpBusca.DataHora)
                    .Update()

                End With

                ' lbl_ID is filled only by Localizar, so the other installments are recomputed
                ' only when an existing row was edited. Atualiza_Valor_Parcelas gets its value at
                ' load time (Vl_Parcela_Localizada) and the caller's total and payment form.
                Select Case frm_Chamou_Parcelas
                    Case "frm_Orcamentos" : If IsNumeric(lbl_ID.Text) = True Then Atualiza_Valor_Parcelas(Me, ed_Orcamento.Text, ed_NrParcela.Text, frm_Orcamentos.ed_VlTotal.Text, Vl_Parcela_Localizada, dgv_Detalhamento, st_Status, False, frm_Orcamentos.txt_FrPagto.Text)
                    Case "frm_Orcamentos_Balcao", "frm_Orcamentos_Balcao_PDV" : If IsNumeric(lbl_ID.Text) = True Then Atualiza_Valor_Parcelas(Me, ed_Orcamento.Text, ed_NrParcela.Text, frm_Orcamentos_Balcao.ed_VlTotalNF.Text, Vl_Parcela_Localizada, dgv_Detalhamento, st_Status, False, frm_Orcamentos_Balcao.txt_FrPagto.Text)
                End Select

            End If

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            ' Localizar looks up Codigo_Pesquisado, so this makes it reload the row just saved,
            ' with its CD_ID, logins and dates.
            Codigo_Pesquisado = CLng(ed_NrParcela.Text)

            Call Localizar()

            Carrega_Totais_Parcelas()

            ' When X_Novo_Registro_Item is set, the key mapped to Cd_Novo is sent so that entry of
            ' the next installment starts right away.
            If X_Novo_Registro_Item = True Then SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")

            st_Status.Text = "Pronto."

        Catch ex As Exception

            ' A failed Update would leave the recordset in add or edit mode; cancelling it lets
            ' the next save start cleanly.
            If TbOrcamentoParcelas.State = ObjectStateEnum.adStateOpen AndAlso TbOrcamentoParcelas.EditMode <> EditModeEnum.adEditNone Then TbOrcamentoParcelas.CancelUpdate()
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Does nothing while Codigo_Pesquisado is 0. Otherwise it reopens TbOrcamentoParcelas on the
    ''' view, filtered by installment number and the quote in ed_Orcamento, so the recordset ends up
    ''' on that single row.
    ''' </summary>
    Private Sub Localizar()
        Try
            If Codigo_Pesquisado = 0 Then Exit Sub

            Type_Cast(Me)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()

            Loading_Inicia()

            Dim strSQL As String

            With TbOrcamentoParcelas

                If .State = ObjectStateEnum.adStateOpen Then .Close()

                strSQL = "SELECT CD_ORCAMENTO, CD_ID, CD_USUARIO, DS_LOGIN, CD_USUARIOAT, DS_LOGINAT, DT_CADASTRO, DT_ATUALIZACAO, DT_VENCIMENTO, NR_PARCELA, VL_PARCELA" &
                         " FROM DBO.SEL_ORCAMENTOS_PARCELAS" &
                         " WHERE (NR_PARCELA= " & Codigo_Pesquisado & ") AND(CD_ORCAMENTO = " & CLng(ed_Orcamento.Text) & ")"
                .Open(strSQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                ' The key is cleared at once, so a second call without a new key exits at the
                ' first check.
                Codigo_Pesquisado = 0
                strSQL = String.Empty

                ' With no match the buttons are reset and the loading indicator is closed here.
                ' The normal path reaches Loading_Fim through Carrega_Totais_Parcelas and
                ' Carrega_Dat_Parcelas.
                If .RecordCount <= 0 Then
                    Controla_Botoes(4)
                    Loading_Fim()
                    Exit Sub
                Else
                    ' Each field is copied only when it is numeric or a date, so a NULL column
                    ' keeps the control's previous text.
                    If IsNumeric(.Fields("CD_ID").Value) = True Then lbl_ID.Text = CStr(.Fields("CD_ID").Value)
                    If IsNumeric(.Fields("NR_PARCELA").Value) = True Then ed_NrParcela.Text = CStr(.Fields("NR_PARCELA").Value)
                    If IsNumeric(.Fields("VL_PARCELA").Value) = True Then txt_VlParcela.Text = CStr(.Fields("VL_PARCELA").Value)
                    If IsDate(.Fields("DT_VENCIMENTO").Value) = True Then txt_DtVencimento.Text = CStr(.Fields("DT_VENCIMENTO").Value)
                    If IsDate(.Fields("DT_CADASTRO").Value) = True Then lbl_DtCadastro.Text = CStr(.Fields("DT_CADASTRO").Value)
                    If IsDate(.Fields("DT_ATUALIZACAO").Value) = True Then lbl_DtAtualizacao.Text = CStr(.Fields("DT_ATUALIZACAO").Value)
                    ' Keeps the value as loaded, so Gravar can pass the old amount to
                    ' Atualiza_Valor_Parcelas after the user changes it.
                    Vl_Parcela_Localizada = txt_VlParcela.Text

                    st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                    Application.DoEvents()

                    If IsDBNull(.Fields("DS_LOGIN").Value) = False Then lbl_Usuario.Text = CStr(.Fields("DS_LOGIN").Value)
                    If IsDBNull(.Fields("DS_LOGINAT").Value) = False Then lbl_UsuarioAt.Text = CStr(.Fields("DS_LOGINAT").Value)

                End If

            End With

            Carrega_Totais_Parcelas()

            Controla_Botoes(4)

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception

            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Starts a new installment, but not when the caller's status equals 2. Comando 0 applies the
    ''' button checks and offers to save a row still being edited. Comando 2 closes the recordset,
    ''' so the next Gravar takes its closed-state branch.
    ''' </summary>
    Private Sub Novo(Comando As Byte)
        Try
            If frm_Chamou_Parcelas = "frm_Orcamentos" Then If CDbl(frm_Orcamentos.ed_Status.Text) = 2 Then Exit Sub
            If frm_Chamou_Parcelas = "frm_Orcamentos_Balcao" Or frm_Chamou_Parcelas = "frm_Orcamentos_Balcao_PDV" Then If CDbl(frm_Orcamentos_Balcao.ed_Status.Text) = 2 Then Exit Sub

            st_Status.Text = "Aguarde... Adicionando Novo Registro."
            Application.DoEvents()

            If Comando = 0 Then

                If btn_Novo.Enabled = False Then Exit Sub

                If btn_Editar.Enabled = False Then

                    If MsgBox("Salvar Registro?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then Gravar(0)

                End If

            End If

            If Comando = 2 Then If TbOrcamentoParcelas.State = ObjectStateEnum.adStateOpen Then TbOrcamentoParcelas.Close()

            Type_Cast(Me)

            Formata_Campos()

            Controla_Botoes(1)

            st_Status.Text = "Pronto."

        Catch ex As Exception

            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Must run before the other methods, which parse ed_Orcamento with CLng. The Balcao branch
    ''' takes the client name from lbl_Cliente and the total from ed_VlTotalNF; the other branch
    ''' uses txt_Cliente_Digitado and ed_VlTotal.
    ''' </summary>
    Private Sub Carrega_Dados_Cabecalho()
        Try
            st_Status.Text = "Aguarde... Carregando dados Padrão."
            Application.DoEvents()

            If frm_Chamou_Parcelas = "frm_Orcamentos" Then
                ed_Orcamento.Text = frm_Orcamentos.lbl_Cod.Text
                ed_Cliente.Text = frm_Orcamentos.txt_Cliente.Text
                lab_Cliente.Text = frm_Orcamentos.txt_Cliente_Digitado.Text
                ed_DtEmissao.Text = frm_Orcamentos.txt_DtEmissao.Text
                ed_Usuario.Text = frm_Orcamentos.lbl_Usuario.Text
                ed_Carteira.Text = frm_Orcamentos.txt_Carteira.Text
                lab_Carteira.Text = frm_Orcamentos.lbl_Carteira.Text
                ed_FrPagto.Text = frm_Orcamentos.txt_FrPagto.Text
                lab_FrPagto.Text = frm_Orcamentos.lbl_FrPagto.Text
                ed_VlLancamento.Text = frm_Orcamentos.ed_VlTotal.Text
            End If

            If frm_Chamou_Parcelas = "frm_Orcamentos_Balcao" Or frm_Chamou_Parcelas = "frm_Orcamentos_Balcao_PDV" Then
                ed_Orcamento.Text = frm_Orcamentos_Balcao.lbl_Cod.Text
                ed_Cliente.Text = frm_Orcamentos_Balcao.txt_Cliente.Text
                lab_Cliente.Text = frm_Orcamentos_Balcao.lbl_Cliente.Text
                ed_DtEmissao.Text = frm_Orcamentos_Balcao.txt_DtEmissao.Text
                ed_Usuario.Text = frm_Orcamentos_Balcao.lbl_Usuario.Text
                ed_Carteira.Text = frm_Orcamentos_Balcao.txt_Carteira.Text
                lab_Carteira.Text = frm_Orcamentos_Balcao.lbl_Carteira.Text
                ed_FrPagto.Text = frm_Orcamentos_Balcao.txt_FrPagto.Text
                lab_FrPagto.Text = frm_Orcamentos_Balcao.lbl_FrPagto.Text
                ed_VlLancamento.Text = frm_Orcamentos_Balcao.ed_VlTotalNF.Text
            End If

            st_Status.Text = "Pronto."

        Catch ex As Exception

            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' TbOrcamento_Total is opened only while its Source is empty. Later calls reuse that query and
    ''' only Requery to pick up new sums. ISNULL makes a quote with no installments give 0 rather
    ''' than NULL.
    ''' </summary>
    Private Sub Carrega_Totais_Parcelas()
        Try
            Dim strSQLa As String = ""

            st_Status.Text = "Aguarde... Atualizando Totais da Nota Fiscal."
            Application.DoEvents()

            If TbOrcamento_Total.Source = "" Then

                With TbOrcamento_Total

                    If .State = ObjectStateEnum.adStateOpen Then .Close()

                    strSQLa = "SELECT ISNULL(SUM(VL_PARCELA),0) AS VL_TOTAL" &
                               " FROM DBO.TBL_ORCAMENTOS_PARCELAS" &
                               " WHERE (CD_ORCAMENTO = " & CLng(ed_Orcamento.Text) & ")"
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, TbOrcamento_Total, strSQLa) : strSQLa = String.Empty

                End With

            End If

            With TbOrcamento_Total
                .Requery()
                ' With installments of 100 and 50.5, VL_TOTAL is 150.5; Formata_Campos then shows
                ' it as 150.50.
                ed_VlTotal.Text = .Fields("VL_TOTAL").Value
            End With

            Carrega_Dat_Parcelas()

            Formata_Campos()

        Catch ex As Exception

            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Fills a new DataSet on each call through OleDb, using CnBanco's connection string rather
    ''' than an ADO recordset. The navigator and the grid share one BindingSource, so they move
    ''' together.
    ''' </summary>
    Private Sub Carrega_Dat_Parcelas()
        Try

            Dim strSQL As String
            Dim ds As New DataSet
            Dim bs As New BindingSource

            strSQL = "SELECT CD_ORCAMENTO, NR_PARCELA, DT_VENCIMENTO, VL_PARCELA, DT_CADASTRO, DT_ATUALIZACAO, DS_LOGIN, DS_LOGINAT" &
                     " FROM DBO.SEL_ORCAMENTOS_PARCELAS" &
                     " WHERE (CD_ORCAMENTO = " & CLng(ed_Orcamento.Text) & ")" &
                     " ORDER BY NR_PARCELA"

            st_Status.Text = "Aguarde... Pesquisando Parcelas."
            Application.DoEvents()

            Loading_Inicia()

            Dim da As New OleDb.OleDbDataAdapter(strSQL, CnBanco.ConnectionString)
            da.Fill(ds, "SEL_ORCAMENTOS_PARCELAS")

            bs.DataSource = ds
            bs.DataMember = ds.Tables("SEL_ORCAMENTOS_PARCELAS").TableName

            Nav_Bar.BindingSource = bs
            dgv_Detalhamento.DataSource = bs

            ' After rebinding, the previous selection (Linha_Atual) and scroll position (iTopRow)
            ' are restored, so the user stays on the row they were working with.
            If dgv_Detalhamento.RowCount = 0 Then
                st_Status.Text = "Nenhum Registro Localizado."
            Else
                If dgv_Detalhamento.RowCount > 0 Then
                    dgv_Detalhamento.ClearSelection()
                    ' A negative Linha_Atual, or one past the reloaded rows, leaves the grid unselected.
                    If Linha_Atual >= 0 And Linha_Atual < dgv_Detalhamento.RowCount Then
                        dgv_Detalhamento.Rows(0).Selected = False
                        dgv_Detalhamento.Rows(Linha_Atual).Selected = True
                        dgv_Detalhamento.Rows(Linha_Atual).Cells(0).Selected = True
                        dgv_Detalhamento.FirstDisplayedScrollingRowIndex = iTopRow
                    End If
                End If
                dgv_Detalhamento.Focus()
            End If

            Loading_Fim()

            strSQL = String.Empty
            st_Status.Text = "Pronto."

        Catch ex As Exception

            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Non-numeric value and total become 0, then "Standard" formatting applies two decimals and
    ''' group separators in the current culture, e.g. 1234.5 becomes 1,234.50 under en-US.
    ''' </summary>
    Private Sub Formata_Campos()
        Try
            st_Status.Text = "Aguarde... Formatando Campos."
            Application.DoEvents()

            If IsNumeric(ed_VlTotal.Text) = False Then ed_VlTotal.Text = 0
            If IsNumeric(txt_VlParcela.Text) = False Then txt_VlParcela.Text = 0
            txt_VlParcela.Text = Format(txt_VlParcela.Text, "Standard")
            ed_VlTotal.Text = Format(ed_VlTotal.Text, "Standard")

            st_Status.Text = "Pronto."

        Catch ex As Exception

            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Aligns the first three column headers by index, so an exception goes to Trata_Erros if fewer
    ''' columns exist. With AutoGenerateColumns off, later bindings in Carrega_Dat_Parcelas do not
    ''' add columns by themselves.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            dgv_Detalhamento.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns(2).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.AutoGenerateColumns = False

        Catch ex As Exception

            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

End Class

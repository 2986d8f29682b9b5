' Maintains the installments of one invoice entry: it saves, deletes, locates and lists the rows
' keyed by the launch code in ed_Lancamento, and totals their values. Header data comes from the
' parent invoice form through Dados_Cabecalho. Gravar writes through the shared ADO recordset
' TbNotaFaturamentoParcelas, then sets Codigo_Pesquisado so that Localizar reopens that same
' recordset on the saved row. Localizar resets Codigo_Pesquisado to zero afterwards.
' Carrega_Totais_Parcelas recomputes the sum and rebinds the grid through Carrega_Dat_Parcelas,
' and Novo(2) closes the shared recordset so the next save starts from a fresh one.
Imports System.Data.SqlClient
Imports System.Math

Partial Public Class frm_Notas_Faturamento_Parcelas
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Deletes the installment identified by launch code and number, renumbers the rest, reloads
    ''' the grid and totals, then resets the editor through Novo(2).
    ''' </summary>
    Private Sub Excluir()
        Try

            'Prepara Status
            If Not btn_Excluir.Enabled Then Exit Sub

            ' A number is present only after a row has been loaded into the editor; a blank means
            ' nothing is selected, so the delete stops here.
            If Not IsNumeric(ed_NrParcela.Text) Then
                MsgBox("Nenhuma Parcela Selecionada. Selecione uma Parcela com 2 cliques na Tabela!", MsgBoxStyle.Critical, My.Application.Info.Title)
                Exit Sub
            End If

            st_Status.Text = "Aguarde... Excluíndo Dados."
            Application.DoEvents()

            If IsNumeric(ed_NrParcela.Text) = True Then

                If MsgBox("Confirma Exclusão Parcela Nr. : " & ed_NrParcela.Text & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

                Loading_Inicia()

                'Deleta Registro
                Deleta_Dados("TBL_NOTAS_FATURAMENTO_PARCELAS", "(CD_LANCAMENTO = " & ed_Lancamento.Text & ") AND (NR_PARCELA = " & ed_NrParcela.Text & ")")

                ' Linha_Atual is the grid row that Carrega_Dat_Parcelas reselects, so stepping
                ' back one keeps the selection next to the removed row. If it falls to -1,
                ' Carrega_Dat_Parcelas reselects nothing.
                Linha_Atual -= 1

                'Atualiza números de linha
                Atualiza_Numero_Parcelas()
            Else
                If MsgBox("Cancelar Cadastro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub
            End If

            ' The grid is reloaded before the totals update because Atualiza_Valor_Parcelas
            ' receives dgv_Detalhamento and works on the rows left after the delete.
            Carrega_Dat_Parcelas()

            'Atualiza Totais
            Atualiza_Valor_Parcelas(Me, ed_Lancamento.Text, "0", Dados_Cabecalho.Vl_Total.Text, "0", dgv_Detalhamento, st_Status, True, Dados_Cabecalho.Cod_Forma_Pagamento.Text)

            'Carrega Totais da Parcela
            Carrega_Totais_Parcelas()

            ' Novo(2) closes the shared recordset so a later save opens an empty one instead of
            ' updating the deleted row; Novo exits early when the header status is 2 or 99.
            Novo(2)

            'Reposiciona Foco
            If txt_VlParcela.Enabled Then
                txt_VlParcela.Focus()
            End If

            st_Status.Text = "Pronto."

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the editor fields, then inserts or updates one installment through
    ''' TbNotaFaturamentoParcelas, updates the totals and reloads the saved row.
    ''' </summary>
    Private Sub Gravar(Comando As Byte)
        Dim Parcela_Nova As Boolean = False
        Try
            'Prepara Status
            If Not btn_Salvar.Enabled Then Exit Sub
            ' Moving focus forward fires the pending validation of the field being edited before
            ' its value is read below.
            SendKeys.Send("{TAB}")   'Gera Evento de Validação do Próximo Campo
            Formata_Campos()
            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()

            ' A non-numeric value makes CDbl throw, which is handled by the Catch. Problems are
            ' only flagged here; the save stops at the Verifica_ErrorProvider check below, so
            ' several fields can be marked in one pass.
            If CDbl(txt_VlParcela.Text) <= 0 Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_VlParcela, "Valor da Parcela deve ser Maior que Zero.")
            End If

            If Not IsDate(txt_DtVencimento.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "A Data de Vencimento é Obrigatório.")
            End If

            If IsDate(Dados_Cabecalho.Dt_Emissao.Text) Then
                ' A False result aborts the save without marking any field.
                If Not Verifica_Dias_Alterar_Dados(Me, Dados_Cabecalho.Dt_Emissao.Text) Then
                    Exit Sub
                End If
            End If


            If IsDate(txt_DtVencimento.Text) AndAlso IsDate(Dados_Cabecalho.Dt_Emissao.Text) Then
                ' For example, a due date of 01/05 against an issue date of 10/05 is flagged, and
                ' the save stops at once.
                If CDate(txt_DtVencimento.Text) < CDate(Dados_Cabecalho.Dt_Emissao.Text) Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "A Data de Vencimento não pode ser anterior a Data de Emissão.")
                    Exit Sub
                End If
            End If


            'Bora Verificar se Existe Erro de Validação
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            Application.DoEvents()

            Loading_Inicia()

            Dim iSQL As String
            With TbNotaFaturamentoParcelas

                ' The recordset stays open between saves. When it is closed, it is opened with the
                ' filter CD_LANCAMENTO = 0 to get an updatable field layout for AddNew. After
                ' Localizar, it is instead positioned on the located row, so an edit updates that
                ' row.
                If .State = ADODB.ObjectStateEnum.adStateClosed Then

                    iSQL = "SELECT CD_LANCAMENTO, CD_USUARIO, CD_USUARIOAT, CD_CARTEIRA, DT_CADASTRO, " & _
                           "DT_ATUALIZACAO, DT_VENCIMENTO, NR_PARCELA, VL_PARCELA " & _
                           "FROM DBO.TBL_NOTAS_FATURAMENTO_PARCELAS WHERE (CD_LANCAMENTO = 0)"

                    .Open(iSQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                    iSQL = String.Empty
                End If

                ' A blank number means a new installment; an existing one keeps its number and
                ' only its editable fields are overwritten.
                If Not IsNumeric(ed_NrParcela.Text) Then

                    .AddNew()
                    Parcela_Nova = True
                    ' Busca_MaxItem supplies the number for this launch code. It is written into
                    ' the field so that the record, Localizar and the Catch all use the same
                    ' value.
                    ed_NrParcela.Text = Busca_MaxItem("NR_PARCELA", "TBL_NOTAS_FATURAMENTO_PARCELAS", "CD_LANCAMENTO = " & Dados_Cabecalho.Cod_Lancamento.Text)

                    .Fields("NR_PARCELA").Value = ed_NrParcela.Text
                    .Fields("CD_USUARIO").Value = Codigo_Usuario

                End If

                .Fields("CD_LANCAMENTO").Value = ed_Lancamento.Text
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Fields("DT_VENCIMENTO").Value = txt_DtVencimento.Text
                .Fields("NR_PARCELA").Value = ed_NrParcela.Text
                .Fields("VL_PARCELA").Value = CDbl(txt_VlParcela.Text)

                If IsNumeric(txt_Carteira.Text) Then
                    .Fields("CD_CARTEIRA").Value = txt_Carteira.Text
                Else
                    .Fields("CD_CARTEIRA").Value = System.DBNull.Value
                End If

                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)

                .Update()
                ' The flag is cleared only after Update succeeds, so the Catch blanks the number
                ' only for an insert that failed.
                Parcela_Nova = False

            End With

            ' lbl_ID is filled only when Localizar has loaded a row, so this runs for edits. The
            ' value loaded before the edit is passed together with the installment number.
            If IsNumeric(lbl_ID.Text) Then

                'Atualiza Totais
                Atualiza_Valor_Parcelas(Me, ed_Lancamento.Text, ed_NrParcela.Text, Dados_Cabecalho.Vl_Total.Text, Vl_Parcela_Localizada, dgv_Detalhamento, st_Status, False, Dados_Cabecalho.Cod_Forma_Pagamento.Text)

            End If

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."
            ' Localizar reads this value to reload the saved row and then resets it to zero.
            Codigo_Pesquisado = CLng(ed_NrParcela.Text)

            'Busca Dados do Registro
            Localizar()

            'Carrega Totais da Parcela
            Carrega_Totais_Parcelas()

            st_Status.Text = "Pronto."

        Catch Ex As Exception
            ' Pending changes are discarded. For a failed insert, the number is cleared so a retry
            ' takes a new one from Busca_MaxItem.
            If TbNotaFaturamentoParcelas.State = ADODB.ObjectStateEnum.adStateOpen Then
                If Parcela_Nova Then ed_NrParcela.Text = ""
                TbNotaFaturamentoParcelas.CancelUpdate()
            End If
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Reopens the shared recordset on the view for the installment in Codigo_Pesquisado and the
    ''' current launch code, and fills the editor and labels. This leaves the recordset positioned
    ''' for an edit by Gravar.
    ''' </summary>
    Private Sub Localizar()
        'Busca, Carrega e Apresenta os Registro
        Try

            ' Zero means no installment was requested, so the editor is left unchanged.
            If Codigo_Pesquisado = 0 Then Exit Sub
            Type_Cast(Me)
            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()

            Loading_Inicia()

            Dim RS As ADODB.Recordset
            Dim SQL As String = ""

            ' RS points to the shared form-level recordset, so closing and reopening it here also
            ' changes what Gravar updates next.
            RS = TbNotaFaturamentoParcelas
            If RS.State = ADODB.ObjectStateEnum.adStateOpen Then RS.Close()

            SQL = "SELECT CD_LANCAMENTO, CD_ID, CD_USUARIO, DS_LOGIN, CD_USUARIOAT, DS_LOGINAT, CD_CARTEIRA, DS_CARTEIRA, " & _
                  "DT_CADASTRO, DT_ATUALIZACAO, DT_VENCIMENTO, NR_PARCELA, VL_PARCELA " & _
                  "FROM DBO.SEL_NOTAS_FATURAMENTO_PARCELAS " & _
                  "WHERE (NR_PARCELA= " & Codigo_Pesquisado & ") " & _
                  "AND(CD_LANCAMENTO = " & ed_Lancamento.Text & ")"


            RS.Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

            ' Cleared right after the query so that a repeated call without a new request does
            ' nothing.
            Codigo_Pesquisado = 0
            SQL = String.Empty

            ' ADO can report -1 as RecordCount for some cursors, and that is treated here like no
            ' rows: only the buttons are reset.
            If RS.RecordCount <= 0 Then
                Controla_Botoes(4)
                Loading_Fim()
                Exit Sub
            End If

            ' Each field is copied only when it has a usable value, so a null column leaves the
            ' control's previous text.
            If IsNumeric(RS.Fields("CD_ID").Value) Then lbl_ID.Text = RS.Fields("CD_ID").Value
            If IsNumeric(RS("CD_CARTEIRA").Value) Then txt_Carteira.Text = RS("CD_CARTEIRA").Value
            If IsNumeric(RS("NR_PARCELA").Value) Then ed_NrParcela.Text = RS("NR_PARCELA").Value
            If IsNumeric(RS("VL_PARCELA").Value) Then txt_VlParcela.Text = RS("VL_PARCELA").Value
            If IsDate(RS("DT_VENCIMENTO").Value) Then txt_DtVencimento.Text = RS("DT_VENCIMENTO").Value
            If IsDate(RS("DT_CADASTRO").Value) Then lbl_DtCadastro.Text = RS("DT_CADASTRO").Value
            If IsDate(RS("DT_ATUALIZACAO").Value) Then lbl_DtAtualizacao.Text = RS("DT_ATUALIZACAO").Value

            ' Kept as the value before the edit, which Gravar passes to Atualiza_Valor_Parcelas.
            Vl_Parcela_Localizada = txt_VlParcela.Text

            ' CDate throws if the due date text is not a date, and the Catch reports it.
            dtp_Vencimento.Value = CDate(txt_DtVencimento.Text)

            st_Status.Text = "Aguarde... Atualizando Relacionamentos."
            Application.DoEvents()

            If Not IsDBNull(RS("DS_LOGIN").Value) Then lbl_Usuario.Text = RS("DS_LOGIN").Value
            If Not IsDBNull(RS("DS_LOGINAT").Value) Then lbl_UsuarioAt.Text = RS("DS_LOGINAT").Value
            If Not IsDBNull(RS("DS_CARTEIRA").Value) Then lbl_Carteira.Text = RS("DS_CARTEIRA").Value

            ' Only the local reference is dropped; the shared field still holds the open
            ' recordset.
            RS = Nothing

            'Carrega Totais da Parcela
            Carrega_Totais_Parcelas()

            Controla_Botoes(4)
            frm_Principal.st_Status.Text = "Pronto."

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Resets the editor for a new installment. Comando 0 is the user action and may offer to save
    ''' first. Comando 2 also closes the shared recordset.
    ''' </summary>
    Private Sub Novo(Comando As Byte)
        Try
            ' Header status 2 or 99 blocks new installments.
            If Dados_Cabecalho.Cod_Status.Text = "2" Or Dados_Cabecalho.Cod_Status.Text = "99" Then
                Exit Sub
            End If

            st_Status.Text = "Aguarde... Adicionando Novo Registro."
            Application.DoEvents()

            If Comando = 0 Then
                If Not btn_Novo.Enabled Then Exit Sub
                ' A disabled Edit button is taken to mean the editor holds unsaved input, so the
                ' user is asked to save it first.
                If Not btn_Editar.Enabled Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Gravar(0)
                    End If
                End If
            End If

            If Comando = 2 Then
                ' Closing here makes Gravar reopen the recordset with its empty filter, so the
                ' next save inserts instead of updating the last located row.
                If TbNotaFaturamentoParcelas.State = ADODB.ObjectStateEnum.adStateOpen Then TbNotaFaturamentoParcelas.Close()
            End If

            Type_Cast(Me)
            Formata_Campos()
            Controla_Botoes(1)


            st_Status.Text = "Pronto."

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Links the header references to the parent invoice form's controls and copies their text into
    ''' this form's read-only fields.
    ''' </summary>
    Private Sub Carrega_Dados_Cabecalho()
        Try
            st_Status.Text = "Aguarde... Carregando dados Padrão."
            Application.DoEvents()

            ' For the NFSe caller, Dados_Cabecalho is left as already set. For any other caller,
            ' it is pointed at the controls of frm_Notas_Faturamento.
            Select Case frm_Detalhamento
                Case "frm_Notas_Faturamento_NFSe"
                    'Faz Nada
                Case Else
                    ' These assign control references rather than text, so later reads of
                    ' Dados_Cabecalho see the parent form's current values.
                    Dados_Cabecalho.Cod_Lancamento = frm_Notas_Faturamento.lbl_Cod
                    Dados_Cabecalho.Cod_Entidade = frm_Notas_Faturamento.txt_Cliente
                    Dados_Cabecalho.Ds_Entidade = frm_Notas_Faturamento.lbl_Cliente
                    Dados_Cabecalho.Cod_Status = frm_Notas_Faturamento.ed_Status
                    Dados_Cabecalho.Cod_Status_NFE = frm_Notas_Faturamento.ed_Status_NFE
                    Dados_Cabecalho.Nr_Documento = frm_Notas_Faturamento.ed_Documento
                    Dados_Cabecalho.Ds_Especie = frm_Notas_Faturamento.txt_Especie
                    Dados_Cabecalho.Dt_Emissao = frm_Notas_Faturamento.txt_DtEmissao
                    Dados_Cabecalho.Ds_Usuario = frm_Notas_Faturamento.lbl_Usuario
                    Dados_Cabecalho.Cod_Carteira = frm_Notas_Faturamento.txt_Carteira
                    Dados_Cabecalho.Ds_Carteira = frm_Notas_Faturamento.lbl_Carteira
                    Dados_Cabecalho.Cod_Forma_Pagamento = frm_Notas_Faturamento.txt_FrPagto
                    Dados_Cabecalho.Ds_Forma_Pagamento = frm_Notas_Faturamento.lbl_FrPagto
                    Dados_Cabecalho.Vl_Total = frm_Notas_Faturamento.ed_VlTotalNF
                    Dados_Cabecalho.Cod_Moeda = frm_Notas_Faturamento.txt_Moeda
                    Dados_Cabecalho.Vl_Cotacao = frm_Notas_Faturamento.txt_VlCotacao
                    Dados_Cabecalho.Vl_ICMS = frm_Notas_Faturamento.ed_VlICMS
                    Dados_Cabecalho.Vl_ICMS_ST = frm_Notas_Faturamento.ed_VlICMS_Subst
                    Dados_Cabecalho.Vl_IPI = frm_Notas_Faturamento.ed_VlIPI
                    Dados_Cabecalho.Vl_Frete = frm_Notas_Faturamento.txt_VlFrete_NF
                    Dados_Cabecalho.Vl_Retencoes = frm_Notas_Faturamento.ed_VlRetencoes
                    Dados_Cabecalho.Vl_Retencoes_Produtos = frm_Notas_Faturamento.ed_VlRetencoes_Produtos
                    Dados_Cabecalho.Vl_Total_Materiais_Contrato = frm_Notas_Faturamento.ed_VlTotal_Materiais_Contrato
                    Dados_Cabecalho.Cd_Convenio = frm_Notas_Faturamento.lbl_Convenio
                    Dados_Cabecalho.Pr_Desconto_Financeiro = frm_Notas_Faturamento.txt_PrDesconto_Financeiro
            End Select

            ed_Lancamento.Text = Dados_Cabecalho.Cod_Lancamento.Text
            ed_Cliente.Text = Dados_Cabecalho.Cod_Entidade.Text
            lab_Cliente.Text = Dados_Cabecalho.Ds_Entidade.Text
            ed_Documento.Text = Dados_Cabecalho.Nr_Documento.Text
            ed_Especie.Text = Dados_Cabecalho.Ds_Especie.Text
            ed_DtEmissao.Text = Dados_Cabecalho.Dt_Emissao.Text
            ed_Usuario.Text = Dados_Cabecalho.Ds_Usuario.Text
            ed_Carteira.Text = Dados_Cabecalho.Cod_Carteira.Text
            lab_Carteira.Text = Dados_Cabecalho.Ds_Carteira.Text
            ed_FrPagto.Text = Dados_Cabecalho.Cod_Forma_Pagamento.Text
            lab_FrPagto.Text = Dados_Cabecalho.Ds_Forma_Pagamento.Text
            ' The entry value is the invoice total plus contract materials; for example, 1000 +
            ' 250 gives 1250. Non-numeric text makes CDbl throw.
            ed_VlLancamento.Text = CDbl(Dados_Cabecalho.Vl_Total.Text) + CDbl(Dados_Cabecalho.Vl_Total_Materiais_Contrato.Text)

            txt_Carteira.Text = Dados_Cabecalho.Cod_Carteira.Text
            lbl_Carteira.Text = Dados_Cabecalho.Ds_Carteira.Text

            ' Reads the service order linked to this launch code from the invoice table.
            Cod_OS_Vinculado = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_ORDEM_SERVICO", "TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & Dados_Cabecalho.Cod_Lancamento.Text, "", "", False)

            Formata_Campos()

            st_Status.Text = "Pronto."

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the sum of all installments of the launch code, then rebinds the grid and reformats
    ''' the fields.
    ''' </summary>
    Private Sub Carrega_Totais_Parcelas()
        Try
            Dim Sql As String

            st_Status.Text = "Aguarde... Atualizando Totais da Nota Fiscal."
            Application.DoEvents()


            ' An empty Source means the totals recordset has not been opened yet. It is opened
            ' once, and later calls only requery it.
            If TbNotaFaturamento_Total.Source = "" Then

                With TbNotaFaturamento_Total

                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                    ' ISNULL turns the sum into 0 when the entry has no installments, so the field
                    ' never receives a null.
                    Sql = "SELECT ISNULL(SUM(VL_PARCELA),0) AS VL_TOTAL FROM DBO.TBL_NOTAS_FATURAMENTO_PARCELAS WHERE (CD_LANCAMENTO = " & ed_Lancamento.Text & ")"

                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaFaturamento_Total, Sql)

                    Sql = String.Empty
                End With

            End If


            With TbNotaFaturamento_Total

                ' Requery runs the stored sum again, so inserts and deletes since the last call
                ' are included.
                .Requery()

                ed_VlTotal.Text = .Fields("VL_TOTAL").Value

            End With

            Carrega_Dat_Parcelas()


            Formata_Campos()

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try


    End Sub

    ''' <summary>
    ''' Loads all installments of the launch code, ordered by number, into a new DataSet and binds
    ''' it to both the grid and the navigator.
    ''' </summary>
    Private Sub Carrega_Dat_Parcelas()
        'Carrega Grid de Detalhamento
        Try
            Dim RS As New DataSet
            Dim BS As New BindingSource
            Dim SQL As String

            ' The ? placeholder is filled positionally by OleDb, so the parameter name added below
            ' only labels it.
            SQL = "SELECT CD_LANCAMENTO, NR_PARCELA, DT_VENCIMENTO, VL_PARCELA, DT_CADASTRO, DT_ATUALIZACAO, " & _
                  "DS_LOGIN, DS_LOGINAT " & _
                  "FROM DBO.SEL_NOTAS_FATURAMENTO_PARCELAS " & _
                  "WHERE (CD_LANCAMENTO = ?) ORDER BY NR_PARCELA"

            st_Status.Text = "Aguarde... Pesquisando Parcelas."
            Application.DoEvents()

            Loading_Inicia()

            Dim DBCommand As New OleDb.OleDbDataAdapter(SQL, CnBanco.ConnectionString)
            DBCommand.SelectCommand.Parameters.AddWithValue("@CD_LANCAMENTO", ed_Lancamento.Text)

            DBCommand.Fill(RS, "SEL_NOTAS_FATURAMENTO_PARCELAS")

            BS.DataSource = RS
            BS.DataMember = RS.Tables("SEL_NOTAS_FATURAMENTO_PARCELAS").TableName

            Nav_Bar.BindingSource() = BS
            dgv_Detalhamento.DataSource = BS


            If dgv_Detalhamento.RowCount = 0 Then
                st_Status.Text = "Nenhum Registro Localizado."
            Else

                If dgv_Detalhamento.RowCount > 0 Then

                    dgv_Detalhamento.ClearSelection()

                    ' Linha_Atual must be below the new row count, or the indexer throws and the
                    ' Catch reports it. iTopRow restores the earlier scroll position.
                    If Linha_Atual >= 0 Then

                        dgv_Detalhamento.Rows(0).Selected = False
                        dgv_Detalhamento.Rows(Linha_Atual).Selected = True
                        dgv_Detalhamento.Rows(Linha_Atual).Cells(0).Selected = True
                        dgv_Detalhamento.FirstDisplayedScrollingRowIndex = iTopRow

                    End If
                End If

                ' Focus moves to the grid only when it has rows.
                dgv_Detalhamento.Focus()
            End If


            Loading_Fim()

            SQL = String.Empty
            st_Status.Text = "Pronto."

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

' Manages a screen that lists receivable titles and lets the user pick some of them for receipts.
' It normalises the numeric filter boxes and selection-total labels, handles the company and
' branch code fields, and answers keyboard shortcuts. It also generates receipts for the checked
' rows. Relatorio_Recibos writes any missing receipt rows to TBL_FINANCEIRO_RECIBO and builds the
' shared Ds_Formula_Relatorio selection before it opens the print configuration and report. Load
' fills the company and branch from the session values, looks up their descriptions, and runs
' Formata_Campos last. The code relies on shared state such as CnBanco, frm_Nome and the Codigo_*
' values.
Imports ADODB

Partial Public Class frm_PesqFinanceiro_Baixa_Titulos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaces any non-numeric text in the filter boxes and selection labels with 0, then
    ''' re-renders them with the "Standard" format. Under an en-US culture, for example, "abc"
    ''' becomes "0.00" and 1234.5 becomes "1,234.50". txt_NrDias_Tolerancia is reset when
    ''' non-numeric but never reformatted, so it keeps its plain integer text.
    ''' </summary>
    Private Sub Formata_Campos()

        Try

            frm_Principal.st_Status.Text = "Aguarde... Formatando Campos."
            ' DoEvents lets the status bar repaint before the work below blocks the UI thread.
            Application.DoEvents()

            'Verifica se Valores Estão Corretos
            If Not IsNumeric(txt_VlInicial.Text) Then
                ' Assigning the integer 0 to Text relies on implicit conversion to the string "0".
                txt_VlInicial.Text = 0
            End If

            If Not IsNumeric(txt_VlFinal.Text) Then
                txt_VlFinal.Text = 0
            End If

            If Not IsNumeric(txt_PrJuros_Mensal.Text) Then
                txt_PrJuros_Mensal.Text = 0
            End If

            If Not IsNumeric(txt_PrMulta_Mensal.Text) Then
                txt_PrMulta_Mensal.Text = 0
            End If

            If Not IsNumeric(txt_NrDias_Tolerancia.Text) Then
                txt_NrDias_Tolerancia.Text = 0
            End If

            If Not IsNumeric(lbl_VlJuros_Selecionado.Text) Then
                lbl_VlJuros_Selecionado.Text = 0
            End If

            If Not IsNumeric(lbl_VlSaldo_Selecionado.Text) Then
                lbl_VlSaldo_Selecionado.Text = 0
            End If

            If Not IsNumeric(lbl_VlMulta_Selecionado.Text) Then
                lbl_VlMulta_Selecionado.Text = 0
            End If

            If Not IsNumeric(lbl_VlSaldo_Total_Selecionado.Text) Then
                lbl_VlSaldo_Total_Selecionado.Text = 0
            End If

            ' The checks above ensure every value is numeric before Format applies the Standard
            ' style, so Format never receives free text here.
            lbl_VlJuros_Selecionado.Text = Format(lbl_VlJuros_Selecionado.Text, "Standard")
            lbl_VlSaldo_Selecionado.Text = Format(lbl_VlSaldo_Selecionado.Text, "Standard")
            lbl_VlSaldo_Total_Selecionado.Text = Format(lbl_VlSaldo_Total_Selecionado.Text, "Standard")
            lbl_VlMulta_Selecionado.Text = Format(lbl_VlMulta_Selecionado.Text, "Standard")

            txt_VlInicial.Text = Format(txt_VlInicial.Text, "Standard")
            txt_VlFinal.Text = Format(txt_VlFinal.Text, "Standard")
            txt_PrJuros_Mensal.Text = Format(txt_PrJuros_Mensal.Text, "Standard")
            txt_PrMulta_Mensal.Text = Format(txt_PrMulta_Mensal.Text, "Standard")

            frm_Principal.st_Status.Text = "Pronto."

        Catch Ex As Exception
            ' Errors are reported through Trata_Erros with the current method's name appended, so
            ' nothing propagates to the caller.
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Makes two passes over the receivables grid. The first pass handles each checked row with a
    ''' positive received amount: it inserts a receipt unless one already exists for that launch and
    ''' installment, then ORs the pair into the report filter. The second pass only checks whether
    ''' any row is checked before it opens the print setup and report.
    ''' </summary>
    Private Sub Relatorio_Recibos()

        Try

            '----------Variaveis Locais----------
            Dim Linha_Maxima_Grade As Integer
            Dim Linha_Grade As Integer
            Dim Pedido_Imprimir As Boolean
            Dim cn_Banco As ADODB.Connection
            Dim cmd_Recibo As ADODB.Command
            Dim Linha_Recibo As System.Windows.Forms.DataGridViewRow
            Dim Ds_Extenso As String
            Dim Ds_Referente As String
            Dim Nr_Documento As String
            Dim Ds_Nominal As String
            '----------Variaveis Locais----------

            If ((tab_Titulos.SelectedTab.Text = "Contas a Receber") AndAlso (dgv_Contas_AReceber.RowCount <= 0)) Then
                Exit Sub
            End If

            Pedido_Imprimir = False
            Linha_Grade = 0
            ' The formula is form-level state, so it is cleared first; otherwise a previous run's
            ' conditions would be ORed into this one.
            Ds_Formula_Relatorio = ""

            'Monta Formula 
            Select Case tab_Titulos.SelectedTab.Text
                Case "Contas a Receber"

                    ' EndEdit commits a pending cell edit, so a checkbox the user just ticked is
                    ' read as checked.
                    dgv_Contas_AReceber.EndEdit()
                    Ds_Contas_AReceber.Tables(0).GetChanges()
                    ' Loop bounds are inclusive: a grid with 3 rows visits indexes 0, 1 and 2.
                    Linha_Maxima_Grade = dgv_Contas_AReceber.RowCount - 1
                    Linha_Grade = 0

                    Do While Linha_Grade <= Linha_Maxima_Grade

                        ' Rows whose X_BAIXAR is DBNull are skipped before the comparison with 1,
                        ' which would otherwise fail to convert.
                        If Not IsDBNull(dgv_Contas_AReceber.Rows(Linha_Grade).Cells("X_BAIXAR").Value) Then
                            ' Rows that are checked but have no positive received amount get
                            ' neither a receipt nor a filter entry.
                            If (dgv_Contas_AReceber.Rows(Linha_Grade).Cells("X_BAIXAR").Value = 1 AndAlso CDbl(dgv_Contas_AReceber.Rows(Linha_Grade).Cells("VL_RECEBIDO").Value) > 0) Then
                                ' When a receipt already exists for this launch and installment,
                                ' no duplicate is inserted, but the pair is still added to the
                                ' formula below, so existing receipts are reprinted.
                                If Busca_Count("TBL_FINANCEIRO_RECIBO", "CD_LANCAMENTO_CR = " & CLng(dgv_Contas_AReceber.Rows(Linha_Grade).Cells("CD_LANCAMENTO").Value) & " AND NR_PARCELA = " & CLng(dgv_Contas_AReceber.Rows(Linha_Grade).Cells("NR_PARCELA").Value)) <= 0 Then

                                    frm_Principal.st_Status.Text = "Aguarde... Gerando Recibo."
                                    Application.DoEvents()

                                    cn_Banco = CnBanco
                                    Linha_Recibo = dgv_Contas_AReceber.Rows(Linha_Grade)

                                    ' The received amount is converted to words, with a leading
                                    ' space before the text.
                                    Ds_Extenso = " " & NumeroToExtenso(CDec(Linha_Recibo.Cells("VL_RECEBIDO").Value))
                                    Nr_Documento = CStr(Linha_Recibo.Cells("NR_DOCUMENTO").Value)
                                    Ds_Referente = "RECEBIMENTO DOCUMENTO " & Nr_Documento
                                    Ds_Nominal = CStr(Linha_Recibo.Cells("DS_CLIENTE").Value)

                                    ' A new command is built for each row because appended
                                    ' parameters accumulate; reusing one command would send 36
                                    ' values on the second row. ADO "?" placeholders are
                                    ' positional, so the append order must match the 18
                                    ' placeholders in VALUES. CD_ITEM is fixed at 1 and both audit
                                    ' dates come from GETDATE().
                                    cmd_Recibo = New ADODB.Command
                                    With cmd_Recibo
                                        .ActiveConnection = cn_Banco
                                        .CommandType = CommandTypeEnum.adCmdText
                                        .CommandText = "INSERT INTO DBO.TBL_FINANCEIRO_RECIBO (CD_EMPRESA, CD_FILIAL, CD_USUARIO, CD_USUARIOAT, CD_LANCAMENTO_CR, CD_ENTIDADE, CD_ITEM, DS_EXTENSO, DS_REFERENTE, DT_CADASTRO, DT_ATUALIZACAO, VL_RECIBO, VL_JURO, VL_TOTAL, VL_DESCONTO, VL_SALDO, NR_DOCUMENTO, NR_PARCELA, DT_VENCIMENTO, DT_RECIBO, DS_NOMINAL) " & _
                                                       "VALUES (?, ?, ?, ?, ?, ?, 1, ?, ?, GETDATE(), GETDATE(), ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
                                        .Parameters.Append(.CreateParameter("CD_EMPRESA", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , Codigo_Empresa))
                                        .Parameters.Append(.CreateParameter("CD_FILIAL", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , Codigo_Filial))
                                        .Parameters.Append(.CreateParameter("CD_USUARIO", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , Codigo_Usuario))
                                        .Parameters.Append(.CreateParameter("CD_USUARIOAT", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , Codigo_Usuario))
                                        .Parameters.Append(.CreateParameter("CD_LANCAMENTO_CR", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , Linha_Recibo.Cells("CD_LANCAMENTO").Value))
                                        .Parameters.Append(.CreateParameter("CD_ENTIDADE", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , Linha_Recibo.Cells("CD_CLIENTE").Value))
                                        ' A varchar parameter needs a size above zero, so an empty
                                        ' description still gets size 1; an empty document number,
                                        ' for example, becomes a size-1 parameter.
                                        .Parameters.Append(.CreateParameter("DS_EXTENSO", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, Math.Max(1, Len(Ds_Extenso)), Ds_Extenso))
                                        .Parameters.Append(.CreateParameter("DS_REFERENTE", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, Math.Max(1, Len(Ds_Referente)), Ds_Referente))
                                        .Parameters.Append(.CreateParameter("VL_RECIBO", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, , CDbl(Linha_Recibo.Cells("VL_RECEBIDO").Value)))
                                        .Parameters.Append(.CreateParameter("VL_JURO", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, , CDbl(Linha_Recibo.Cells("VL_JURO").Value)))
                                        ' VL_TOTAL is filled from the installment value
                                        ' VL_PARCELA, not from the amount received.
                                        .Parameters.Append(.CreateParameter("VL_TOTAL", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, , CDbl(Linha_Recibo.Cells("VL_PARCELA").Value)))
                                        .Parameters.Append(.CreateParameter("VL_DESCONTO", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, , CDbl(Linha_Recibo.Cells("VL_DESCONTO").Value)))
                                        .Parameters.Append(.CreateParameter("VL_SALDO", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, , CDbl(Linha_Recibo.Cells("VL_SALDO").Value)))
                                        .Parameters.Append(.CreateParameter("NR_DOCUMENTO", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, Math.Max(1, Len(Nr_Documento)), Nr_Documento))
                                        .Parameters.Append(.CreateParameter("NR_PARCELA", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , Linha_Recibo.Cells("NR_PARCELA").Value))
                                        ' .Date drops the time part, so only the calendar day of
                                        ' due date and payment date is stored; the receipt date
                                        ' comes from DT_PAGAMENTO_CR.
                                        .Parameters.Append(.CreateParameter("DT_VENCIMENTO", DataTypeEnum.adDate, ParameterDirectionEnum.adParamInput, , CDate(Linha_Recibo.Cells("DT_VENCIMENTO").Value).Date))
                                        .Parameters.Append(.CreateParameter("DT_RECIBO", DataTypeEnum.adDate, ParameterDirectionEnum.adParamInput, , CDate(Linha_Recibo.Cells("DT_PAGAMENTO_CR").Value).Date))
                                        .Parameters.Append(.CreateParameter("DS_NOMINAL", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, Math.Max(1, Len(Ds_Nominal)), Ds_Nominal))
                                        .Execute()
                                    End With
                                    cmd_Recibo = Nothing

                                End If

                                frm_Principal.st_Status.Text = "Aguarde... Montando Filtros."
                                Application.DoEvents()

                                If Ds_Formula_Relatorio = "" Then
                                    ' Conditions use the report's {view.field} syntax and rely on
                                    ' AND binding tighter than OR. For example, rows (10, 1) and
                                    ' (12, 2) give "...CD_LANCAMENTO_CR} = 10 AND ...NR_PARCELA} =
                                    ' 1 OR ...CD_LANCAMENTO_CR} = 12 AND ...NR_PARCELA} = 2".
                                    Ds_Formula_Relatorio = "{SRE_FINANCEIRO_RECIBO.CD_LANCAMENTO_CR} = " & dgv_Contas_AReceber.Rows(Linha_Grade).Cells("CD_LANCAMENTO").Value & " AND {SRE_FINANCEIRO_RECIBO.NR_PARCELA} = " & dgv_Contas_AReceber.Rows(Linha_Grade).Cells("NR_PARCELA").Value
                                Else
                                    Ds_Formula_Relatorio = Ds_Formula_Relatorio & " OR {SRE_FINANCEIRO_RECIBO.CD_LANCAMENTO_CR} = " & dgv_Contas_AReceber.Rows(Linha_Grade).Cells("CD_LANCAMENTO").Value & " AND {SRE_FINANCEIRO_RECIBO.NR_PARCELA} = " & dgv_Contas_AReceber.Rows(Linha_Grade).Cells("NR_PARCELA").Value
                                End If

                            End If
                        End If

                        Linha_Grade += 1

                    Loop

            End Select

            ' An empty formula means no row qualified in the first pass, or a tab other than
            ' receivables is active.
            If Trim(Ds_Formula_Relatorio) = "" Then
                MsgBox("Nenhum Recibo A Imprimir.", MsgBoxStyle.Information, My.Application.Info.Title)
                Exit Sub
            End If

            'Filtra Registros Marcados Para Impressão De Pedidos
            Select Case tab_Titulos.SelectedTab.Text
                ' Unlike the first pass, this pass sets the flag for any checked row regardless of
                ' the amount received.
                Case "Contas a Receber"

                    dgv_Contas_AReceber.EndEdit()
                    Ds_Contas_AReceber.Tables(0).GetChanges()
                    Linha_Maxima_Grade = dgv_Contas_AReceber.RowCount - 1
                    Linha_Grade = 0

                    Do While Linha_Grade <= Linha_Maxima_Grade

                        If Not IsDBNull(dgv_Contas_AReceber.Rows(Linha_Grade).Cells("X_BAIXAR").Value) Then
                            If dgv_Contas_AReceber.Rows(Linha_Grade).Cells("X_BAIXAR").Value = 1 Then
                                Pedido_Imprimir = True
                            End If
                        End If

                        Linha_Grade += 1

                    Loop

            End Select

            If Pedido_Imprimir = True Then

                frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
                Application.DoEvents()

                ' The print configuration screen is shown before the receipt layout file is loaded
                ' with its titles.
                Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)
                Centra_Relatorio("rel_Financeiro_Recibo.lay", "RECIBOS COLETIVOS.", "Emissão de Recibos Coletivos", True, 0)

            Else
                MsgBox("Nenhum Pedido A Imprimir.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' The permissions recordset is closed only when open, because ADO raises an error when Close
    ''' is called on an already closed recordset. The form is then handed to Libera_Form.
    ''' </summary>
    Private Sub frm_PesqFinanceiro_Baixa_Titulos_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try

            If TbPermissoes.State = ADODB.ObjectStateEnum.adStateOpen Then
                TbPermissoes.Close()
            End If
            TbPermissoes = Nothing

            Libera_Form(Me)

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    Private Sub frm_PesqFinanceiro_Baixa_Titulos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Try

            ' Each shortcut acts only when Shift is not held. The search key clears the four
            ' selection totals before Contas_AReceber reloads the grid, so the totals restart from
            ' zero.
            If e.KeyCode = Cd_Pesquisar And e.Shift = 0 Then

                ' Handled stays False, so the key still reaches the focused control.
                e.Handled = False
                Select Case tab_Titulos.SelectedTab.Text
                    Case "Contas a Receber"
                        lbl_VlSaldo_Selecionado.Text = 0
                        lbl_VlJuros_Selecionado.Text = 0
                        lbl_VlMulta_Selecionado.Text = 0
                        lbl_VlSaldo_Total_Selecionado.Text = 0
                        Contas_AReceber()
                End Select

            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = 0 Then
                e.Handled = False
                Informacao_Tabelas(Me, "", "")
            ElseIf e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False
                Me.Close()

            End If

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    Private Sub frm_PesqFinanceiro_Baixa_Titulos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        Try

            ' Every keypress on the form goes through Enter_Tab, which receives both the form and
            ' the event arguments.
            Enter_Tab(Me, e)

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' The title gets the suffix only when the message is non-empty. The select-titles button is
    ''' visible only when frm_Nome equals "frm_Pagamento_Avuslo_TEF". Formata_Campos runs last, so
    ''' all numeric fields are normalised before the user interacts.
    ''' </summary>
    Private Sub frm_PesqFinanceiro_Baixa_Titulos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            If Not String.IsNullOrEmpty(frm_Principal.mensagemPadraoPafNFCe) Then
                Me.Text = String.Format("{0} ({1})", Me.Text, frm_Principal.mensagemPadraoPafNFCe)
            End If

            Get_Permissao_User()
            Dicas_BarraMenu(Me, nav_Bar)
            Alinha_Header()

            Select Case frm_Nome
                Case "frm_Pagamento_Avuslo_TEF"
                    btn_Selecionar_Titulos.Visible = True
                Case Else
                    btn_Selecionar_Titulos.Visible = False
            End Select

            Carrega_Imagens()
            Carrega_Configuracoes_Formulario(Me)

            ed_Empresa.Text = Codigo_Empresa
            ed_Filial.Text = Codigo_Filial

            ' The numeric check keeps non-numeric text out of the concatenated WHERE clause; the
            ' branch is looked up only inside it because its query also needs the company code.
            If IsNumeric(ed_Empresa.Text) Then

                lbl_Empresa.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_EMPRESA", "TBL_EMPRESAS", "CD_EMPRESA = " & ed_Empresa.Text, "", "", False)

                If IsNumeric(ed_Filial.Text) Then
                    lbl_Filial.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_FILIAL", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & ed_Filial.Text & " AND CD_EMPRESA = " & ed_Empresa.Text, "", "", False)
                End If

            End If

            Formata_Campos()

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    Private Sub txt_Empresa_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ed_Empresa.GotFocus
        ' The focus handlers pass the field, a hint text and the value 1 to the shared ComFocus
        ' and SemFocus helpers.
        ComFocus(ed_Empresa, "Código Da Empresa.", 1)
    End Sub
    Private Sub txt_Empresa_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ed_Empresa.LostFocus
        SemFocus(ed_Empresa, 1)
    End Sub
    Private Sub txt_Empresa_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ed_Empresa.KeyPress
        ' Each typed character code is passed through NumerosP, and the returned code replaces the
        ' keystroke.
        e.KeyChar = ChrW(NumerosP(AscW(e.KeyChar)))
    End Sub
    Private Sub txt_Empresa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ed_Empresa.KeyDown

        Try

            ' The search-field key opens the company search exactly as a click on the button
            ' would.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Empresa_Click(sender, e)
            End If

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    Private Sub txt_Empresa_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ed_Empresa.Validating

        Try

            ' When the text equals txt_DescCampo, validation stops without querying or changing
            ' the error state.
            If ed_Empresa.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(ed_Empresa.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Empresa."
                Application.DoEvents()

                Dim Tb_Empresa As New ADODB.Recordset
                Dim Ds_Sql As String

                With Tb_Empresa
                    .ActiveConnection = CnBanco
                    ' A client-side cursor makes RecordCount return the real row count, so the
                    ' zero test below is reliable.
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                Ds_Sql = "SELECT CD_EMPRESA, DS_EMPRESA FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = " & ed_Empresa.Text
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tb_Empresa, Ds_Sql)
                Ds_Sql = ""

                ' An unknown code shows an error beside the field and sets Cancel, which keeps
                ' focus in the field until it is corrected.
                If Tb_Empresa.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, ed_Empresa, "Nenhuma Empresa Com Este Código.")
                    e.Cancel = True
                Else

                    lbl_Empresa.Text = Tb_Empresa.Fields("DS_EMPRESA").Value
                    Provider_Erro(frm_Principal.ErrorProvider, ed_Empresa, "")

                End If

                ' The recordset is closed on both the found and not-found paths.
                Tb_Empresa.Close()
                Tb_Empresa = Nothing

            Else

                lbl_Empresa.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, Me.ed_Empresa, "")

            End If

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    Private Sub btn_Empresa_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Empresa.Click

        Try

            ' frm_Nome, the same shared value Load reads to choose button visibility, is set to
            ' this form's name before the company search is centred.
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqEmpresa, "frm_Empresa")

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    Private Sub txt_Filial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ed_Filial.GotFocus
        ' The branch field mirrors the company field: same focus hints, character filtering and
        ' search-key shortcut.
        ComFocus(ed_Filial, "Código Da Filial.", 1)
    End Sub
    Private Sub txt_Filial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ed_Filial.LostFocus
        SemFocus(ed_Filial, 1)
    End Sub
    Private Sub txt_Filial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ed_Filial.KeyPress
        e.KeyChar = ChrW(NumerosP(AscW(e.KeyChar)))
    End Sub
    Private Sub txt_Filial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ed_Filial.KeyDown

        Try

            ' The search-field key opens the branch search through its button handler.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Filial_Click(sender, e)
            End If

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

End Class

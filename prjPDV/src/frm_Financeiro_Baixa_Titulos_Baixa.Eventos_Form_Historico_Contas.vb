' Drives the settlement form's load, close and lookup-field events, with the remaining members of
' this partial form class defined alongside. Load reads branch and financial settings into local
' codes and form-level flags, then points two recordsets at the shared connection. When the
' receivables list opened the form, load fills the header and settlement data, then may offer to
' apply the customer's open advance balance by filling the current account, history and received
' amount. The history, ledger-account and current-account fields share one pattern: focus helpers
' on enter and leave, a search key that opens a lookup form, per-key filtering through Numeros,
' and a Validating handler that fetches the description and reports through the main form's
' ErrorProvider. Load calls two of these Validating handlers directly, so they run without any
' real focus change. Closing offers to save while editing and keeps the form open while error
' marks remain.
Imports System.ComponentModel

Partial Public Class frm_Financeiro_Baixa_Titulos_Baixa
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Permissions and user settings are loaded before anything else, then the grid, toolbar and
    ''' focus helpers are prepared. Settings are read before the caller-specific branch because that
    ''' branch uses the customer-advance history code and the form-level flags set here.
    ''' </summary>
    Private Sub frm_Financeiro_Baixa_Titulos_Baixa_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' These hold numeric text and start as "0" through implicit conversion, so if a query
            ' returns no rows the later CDbl subtraction still works and gives a balance of 0.
            Dim vSaldo_Inicial As String = 0
            Dim vValor_Adiantado As String = 0
            Dim vSaldoAtual As String = 0
            Dim Ds_Configuracoes_Filial As New DataSet
            ' Each code stays empty unless the branch settings hold a numeric value. Only the
            ' customer code is used below, where an empty value skips filling the history field.
            Dim _HistoricoBaixadaTitulo_Adiantamento As String = String.Empty
            Dim vHistorico_Dev_Fornecedor As String = String.Empty

            Get_Permissao_User()

            Call Dicas_BarraMenu(Me, nav_Bar)

            Call Alinha_Header()

            Call Carrega_Imagens()

            'Configuracoes do Grid do Formulario
            Carrega_Configuracoes_Formulario(Me)

            'Carrega Configuracoes Usuario
            Carrega_Configuracoes_Usuario()

            'Cria TxtFoco para os TextBox
            Call Cria_TxtFoco(Me)

            'BUSCAR AS CONTAS PADROES VINCULADAS AO HISTORICO
            Ds_Configuracoes_Filial = Get_Configuracoes_Filial()

            ' Both counts are checked before Rows(0) is read, so a missing table or an empty
            ' result leaves both history codes empty and raises no exception.
            If Ds_Configuracoes_Filial.Tables.Count > 0 Then
                If Ds_Configuracoes_Filial.Tables(0).Rows.Count > 0 Then

                    ' ToString turns a DBNull column into "", which IsNumeric rejects, so a
                    ' missing configuration value leaves the code empty instead of storing blank
                    ' text.
                    If IsNumeric(Ds_Configuracoes_Filial.Tables(0).Rows(0).Item("CD_HISTORICO_ADIANTAMENTO_CLIENTE").ToString()) Then
                        _HistoricoBaixadaTitulo_Adiantamento = Ds_Configuracoes_Filial.Tables(0).Rows(0).Item("CD_HISTORICO_ADIANTAMENTO_CLIENTE").ToString()
                    End If

                    If IsNumeric(Ds_Configuracoes_Filial.Tables(0).Rows(0).Item("CD_HISTORICO_ADIANTAMENTO_FORNECEDOR").ToString()) Then
                        vHistorico_Dev_Fornecedor = Ds_Configuracoes_Filial.Tables(0).Rows(0).Item("CD_HISTORICO_ADIANTAMENTO_FORNECEDOR").ToString()
                    End If

                End If
            End If

            '18/12/2014 - PEGAR USAR MAIOR DA CP DO CLIENTE
            Ds_Configuracao_Financeira = Get_Configuracoes_Financeiras()
            ' Ds_Configuracao_Financeira and the three X_ flags are form-level state assigned
            ' here, not local variables. CBool accepts "True"/"False" or numeric text such as "1";
            ' any other text raises an exception, and the outer Catch reports it, skipping the
            ' rest of the load.
            If Ds_Configuracao_Financeira.Tables.Count > 0 Then
                If Ds_Configuracao_Financeira.Tables(0).Rows.Count > 0 Then
                    X_Regra_Pagamento_Maior = CBool(Ds_Configuracao_Financeira.Tables(0).Rows(0).Item("X_REGRA_PAGAMENTO_RECEBIMENTO_MAIOR").ToString())
                    X_Alerta_CP_Pendente = CBool(Ds_Configuracao_Financeira.Tables(0).Rows(0).Item("X_ALERTA_CP_PENDENTE_BAIXAR_CR").ToString())
                    X_Alerta_CR_Pendente = CBool(Ds_Configuracao_Financeira.Tables(0).Rows(0).Item("X_ALERTA_CR_PENDENTE_BAIXAR_CP").ToString())
                End If
            End If


            ' Ajustar BD
            With TbFinanceiroBaixaTitulos
                ' Both recordsets get the shared connection and a client-side cursor here, before
                ' any other code opens them; the client cursor lets ADO report a real RecordCount.
                .ActiveConnection = cnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            With TbFinanceiroBaixaTitulos_Total
                .ActiveConnection = cnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            ' With no detail rows yet, the received amount defaults to the full open balance. The
            ' receivables branch below can overwrite it with a smaller advance balance.
            If dgv_Detalhamento.RowCount <= 0 Then
                'Recebimento pelo Valor do Título
                Me.txt_VlRecebido.Text = Me.ed_VlSaldo.Text
            Else
                'Não faz Nada
            End If

            ' frm_Chamou names the calling form, and only the receivables list is handled. For any
            ' other caller lab_Origem keeps its current text, so the payment-form lookup further
            ' down runs only if that text already starts with "CR".
            Select Case Variaveis.frm_Chamou
                Case "frm_Financeiro_Baixa_Titulos_Contas_AReceber"
                    Me.lab_Origem.Text = "CR - CONTAS A RECEBER"
                    Me.Label12.Text = "Valor Recebido"
                    Me.Label13.Text = "Data Recebimento"

                    ' The advance check below reads ed_Entidade and ed_VlSaldo after these three
                    ' calls, so it relies on them having filled those fields.
                    Call Carrega_Dados_Cabecalho()
                    Call Novo(0)
                    Call Carrega_Recebimentos()

                    'Seta Valor Maximo a rebeber
                    If frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells("VL_SALDO").Value > 0 Then
                        ' The advance check runs only when the selected receivable still has a
                        ' positive balance, the entity code is numeric (it is concatenated into
                        ' the SQL) and X_Permitir_Baixar_Adto is on.
                        If IsNumeric(Me.ed_Entidade.Text) Then
                            If Variaveis.X_Permitir_Baixar_Adto Then  '16/11/2016
                                'Verifica se o Cliente tem Adiantamento Em Aberto
                                frm_Principal.st_Status.Text = "Aguarde... Verificando se o Cliente atual tem Adiantamentos."
                                ' DoEvents lets the status bar repaint before the two queries
                                ' block the UI thread.
                                Application.DoEvents()

                                Dim Tabela_Entidade_Adiantamentos As New ADODB.Recordset
                                Dim vSQL As String = ""

                                With Tabela_Entidade_Adiantamentos
                                    .ActiveConnection = cnBanco
                                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                                    ' A True flag adds the CD_FILIAL filter, which limits the sums
                                    ' to the current branch; False sums the customer's advances
                                    ' across the whole company.
                                    If Variaveis.X_Exibir_Adiantamentos_Todas_Filiais = True Then
                                        ' Grouping by CD_CONTA_CORRENTE_SAIDA returns one row per
                                        ' account, ordered by balance in both queries so the same
                                        ' account comes first, and only the first row is read
                                        ' below. Each sum is therefore the total for that account.
                                        vSQL = "SELECT ISNULL(SUM(VL_SAIDA),0) AS VL_SAIDA, CD_CONTA_CORRENTE_SAIDA FROM dbo.TBL_ENTIDADES_ADIANTAMENTOS WHERE " &
                                               "(CD_EMPRESA = " & Codigo_Empresa & ") AND " &
                                               "(CD_FILIAL = " & Codigo_Filial & ") " &
                                               "GROUP BY CD_CONTA_CORRENTE_SAIDA, CD_ENTIDADE, X_ADTO_CLIENTE " &
                                               "HAVING CD_ENTIDADE = " & Me.ed_Entidade.Text & " AND X_ADTO_CLIENTE = 1 " &
                                               "ORDER BY ISNULL(SUM(VL_ENTRADA),0) - ISNULL(SUM(VL_SAIDA),0) DESC, CD_CONTA_CORRENTE_SAIDA"
                                    Else
                                        ' Company-wide variant, with the same grouping, HAVING and
                                        ' ordering as the branch query, so the account order
                                        ' matches between them.
                                        vSQL = "SELECT ISNULL(SUM(VL_SAIDA),0) AS VL_SAIDA, CD_CONTA_CORRENTE_SAIDA FROM dbo.TBL_ENTIDADES_ADIANTAMENTOS WHERE " &
                                               "(CD_EMPRESA = " & Codigo_Empresa & ") " &
                                               "GROUP BY CD_CONTA_CORRENTE_SAIDA, CD_ENTIDADE, X_ADTO_CLIENTE " &
                                               "HAVING CD_ENTIDADE = " & Me.ed_Entidade.Text & " AND X_ADTO_CLIENTE = 1 " &
                                               "ORDER BY ISNULL(SUM(VL_ENTRADA),0) - ISNULL(SUM(VL_SAIDA),0) DESC, CD_CONTA_CORRENTE_SAIDA"
                                    End If

                                    ' Opens the query on the recordset from the With block; the
                                    ' current method name and form name are passed along with the
                                    ' SQL.
                                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tabela_Entidade_Adiantamentos, vSQL)
                                    vSQL = vbNullString

                                    ' Only the first row is read, which is the account with the
                                    ' largest remaining advance. With no rows, vValor_Adiantado
                                    ' stays "0".
                                    If .RecordCount > 0 Then
                                        vValor_Adiantado = .Fields("VL_SAIDA").Value
                                    End If

                                    ' State 1 is adStateOpen; the object is closed here because
                                    ' the same Recordset is reopened with the entry-sum query
                                    ' below.
                                    If .State = 1 Then .Close()

                                    If Variaveis.X_Exibir_Adiantamentos_Todas_Filiais = True Then
                                        ' The entry sums use the same grouping and ordering as the
                                        ' exit query, so their first row refers to the same
                                        ' account. This recordset stays open, and
                                        ' CD_CONTA_CORRENTE_SAIDA is read from it later.
                                        vSQL = "SELECT ISNULL(SUM(VL_ENTRADA),0) AS VL_ENTRADA, CD_CONTA_CORRENTE_SAIDA FROM dbo.TBL_ENTIDADES_ADIANTAMENTOS WHERE " &
                                               "(CD_EMPRESA = " & Codigo_Empresa & ") AND " &
                                               "(CD_FILIAL = " & Codigo_Filial & ") " &
                                               "GROUP BY CD_CONTA_CORRENTE_SAIDA, CD_ENTIDADE, X_ADTO_CLIENTE " &
                                               "HAVING CD_ENTIDADE = " & Me.ed_Entidade.Text & " AND X_ADTO_CLIENTE = 1 " &
                                               "ORDER BY ISNULL(SUM(VL_ENTRADA),0) - ISNULL(SUM(VL_SAIDA),0) DESC, CD_CONTA_CORRENTE_SAIDA"
                                    Else
                                        vSQL = "SELECT ISNULL(SUM(VL_ENTRADA),0) AS VL_ENTRADA, CD_CONTA_CORRENTE_SAIDA FROM dbo.TBL_ENTIDADES_ADIANTAMENTOS WHERE " &
                                             "(CD_EMPRESA = " & Codigo_Empresa & ") " &
                                             "GROUP BY CD_CONTA_CORRENTE_SAIDA, CD_ENTIDADE, X_ADTO_CLIENTE " &
                                             "HAVING CD_ENTIDADE = " & Me.ed_Entidade.Text & " AND X_ADTO_CLIENTE = 1 " &
                                             "ORDER BY ISNULL(SUM(VL_ENTRADA),0) - ISNULL(SUM(VL_SAIDA),0) DESC, CD_CONTA_CORRENTE_SAIDA"
                                    End If

                                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tabela_Entidade_Adiantamentos, vSQL)
                                    vSQL = vbNullString

                                    If .RecordCount > 0 Then
                                        ' With no rows, vSaldo_Inicial stays "0", so the balance
                                        ' computed below is zero or negative and no prompt
                                        ' appears.
                                        vSaldo_Inicial = .Fields("VL_ENTRADA").Value
                                    End If

                                    'Calculando Saldo Atual
                                    vSaldoAtual = CStr(CDbl(vSaldo_Inicial) - CDbl(vValor_Adiantado))
                                    ' The open advance balance is entries minus exits for the top
                                    ' account. For example, entries 1500 and exits 400 give 1100,
                                    ' and "Standard" formats it as "1,100.00" under a US culture
                                    ' (the separators follow the current culture). CDbl parses it
                                    ' back under the same culture.
                                    vSaldoAtual = Format$(vSaldoAtual, "Standard")

                                    ' Only a positive balance triggers the prompt; a zero or
                                    ' negative balance falls through to paying the full title
                                    ' balance.
                                    If CDbl(vSaldoAtual) > 0 Then
                                        ' DefaultButton2 makes No the default, so pressing Enter
                                        ' declines using the advance.
                                        If MsgBox("Atenção! O Cliente Atual possui adiantamento em aberto." & vbCr &
                                                  "Saldo de Adiantamentos em Aberto: " & vSaldoAtual & vbCr &
                                                  "Deseja usar o saldo de adiantamento?",
                                                  vbQuestion + MsgBoxStyle.DefaultButton2 + vbYesNo,
                                                  My.Application.Info.Title) = vbYes Then

                                            ' The account is read from the current, first row of
                                            ' the still-open entry-sum recordset, which is the
                                            ' account with the largest balance.
                                            Me.txt_Conta_Corrente.Text = CStr(.Fields("CD_CONTA_CORRENTE_SAIDA").Value)

                                            ' Calling the Validating handler directly fills
                                            ' lbl_Conta_Corrente; the CancelEventArgs is
                                            ' discarded, so a failed lookup only leaves an error
                                            ' mark. X_Permitir_Baixar_Adto is on here, so the
                                            ' handler does not exclude advance accounts.
                                            Call txt_Conta_Corrente_Validating(Me, New CancelEventArgs)

                                            ' The history field is filled only when the branch
                                            ' settings gave a numeric customer-advance history
                                            ' code; its handler then fills the description.
                                            If IsNumeric(_HistoricoBaixadaTitulo_Adiantamento) Then
                                                Me.txt_Historico.Text = _HistoricoBaixadaTitulo_Adiantamento
                                                Call txt_Historico_Validating(Me, New CancelEventArgs)
                                            End If

                                            ' Receives the smaller of the advance balance and the
                                            ' title balance. For example, advance 300.00 against
                                            ' title 500.00 gives 300.00, while advance 800.00
                                            ' against title 500.00 gives 500.00.
                                            If ToDouble(vSaldoAtual, 0) < ToDouble(Me.ed_VlSaldo.Text, 0) Then
                                                Me.txt_VlRecebido.Text = vSaldoAtual
                                            Else
                                                Me.txt_VlRecebido.Text = Me.ed_VlSaldo.Text
                                            End If
                                        Else
                                            ' Declining the advance keeps the default of receiving
                                            ' the full title balance.
                                            Me.txt_VlRecebido.Text = Me.ed_VlSaldo.Text
                                        End If
                                    Else
                                        Me.txt_VlRecebido.Text = Me.ed_VlSaldo.Text
                                    End If

                                    ' This closes the entry-sum recordset opened by the second
                                    ' query, whether or not the prompt was shown.
                                    .Close()
                                    Tabela_Entidade_Adiantamentos = Nothing
                                End With
                            End If
                        End If
                    End If

            End Select

            ' The launch code must be numeric because it is concatenated into the lookup filter.
            ' Only a "CR" origin fetches the title's payment form; other origins leave txt_FrPagto
            ' as it is.
            If IsNumeric(Me.ed_Lancamento.Text) Then

                ' The first two characters of the origin label choose the case; for example, "CR -
                ' CONTAS A RECEBER" gives "CR".
                Select Case Mid(Me.lab_Origem.Text, 1, 2)
                    Case "CR"
                        Me.txt_FrPagto.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_FORMA_PAGAMENTO", "TBL_FINANCEIRO_TITULOS_ARECEBER", "CD_LANCAMENTO = " & Me.ed_Lancamento.Text, "", "", False)
                    Case Else

                End Select

            End If

            Dim ee As New CancelEventArgs
            ' Validating the payment form runs only when a numeric code is present, either from
            ' the lookup above or already on the form; an empty or non-numeric field is left
            ' alone.
            If IsNumeric(Me.txt_FrPagto.Text) Then
                Call txt_FrPagto_Validating(Me, ee)
            Else
                'Não Faz Nada
            End If

        Catch ex As Exception
            ' Any exception here stops the remaining load steps; the message is reported together
            ' with this method's name.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' The save prompt appears only for users whose permission row has X_Alterar set. Other users
    ''' close with no prompt and no error check.
    ''' </summary>
    Private Sub frm_Financeiro_Baixa_Titulos_Baixa_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try

            '/******************************************************************************
            '/*        MANIPULAÇÃO: GRAVAR, CANCELAR, NOVO, FECHAR E MENSAGENS             */
            '/******************************************************************************/
            '/*
            '/* DESCRIÇÃO: Se Saindo Do Formulario
            '/*            Verifica Se Alguma Coisa Foi Alterada e Caso Sim,
            '/*            Pergunta ao Usuario O Que Fazer (Salvar, Cancelar ou Sair)
            '/*            Caso O Usuario Nao Tenha Permissao Para Alterar, Fecha Normalmente.
            '/*
            '/******************************************************************************/
            If TbPermissoes.Fields.Item("X_Alterar").Value = True Then

                ' A disabled Edit button is taken to mean a record is being edited, so only then
                ' is the user asked whether to save.
                If btn_Editar.Enabled = False Then
                    ' DefaultButton3 makes Cancel the default, so pressing Enter keeps the form
                    ' open.
                    Select Case MsgBox(Me.Text & " não salvo." & Chr(13) &
                                       "Salvar Registro?", vbQuestion + vbYesNoCancel + MsgBoxStyle.DefaultButton3,
                                       My.Application.Info.Title)
                        Case vbYes
                            ' After saving, control reaches the ErrorProvider check below, so
                            ' closing is still blocked if validation errors remain.
                            Call Gravar(0)

                        Case vbNo
                            frm_Principal.ErrorProvider.Clear()

                            ' On No, the main form's error marks are cleared, and the form is
                            ' disposed only when the MDI parent itself is closing.
                            If e.CloseReason = CloseReason.MdiFormClosing Then Me.Dispose()

                        Case vbCancel
                            ' Exit Sub skips the ErrorProvider check, so Cancel stays True and the
                            ' form stays open.
                            e.Cancel = True
                            Exit Sub
                    End Select
                End If

                ' Whatever Verifica_ErrorProvider returns decides whether closing is cancelled.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Shared focus helpers highlight the field and show the given hint on entry and restore it on
    ''' exit; the numeric argument differs between fields.
    ''' </summary>
    Private Sub txt_Historico_GotFocus(sender As Object, e As EventArgs) Handles txt_Historico.GotFocus
        Call ComFocus(txt_Historico, "Código do Histórico.", 0)
    End Sub

    Private Sub txt_Historico_LostFocus(sender As Object, e As EventArgs) Handles txt_Historico.LostFocus
        Call SemFocus(txt_Historico, 1)
    End Sub

    Private Sub txt_Historico_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Historico.KeyDown
        Try
            ' Pressing the configured search key behaves like clicking the lookup button next to
            ' the field.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                Call btn_Historico_Click(sender, e)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Historico_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Historico.KeyPress
        ' Each typed character is replaced by the character whose code Numeros returns for it.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Historico_Validating(sender As Object, e As CancelEventArgs) Handles txt_Historico.Validating
        Try
            ' An empty field gets an error mark but does not set Cancel, so focus can still leave.
            ' Text equal to Variaveis.txt_DescCampo skips validation entirely.
            If Me.txt_Historico.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Historico, "Código do Histórico é Obrigatório.")
            ElseIf Me.txt_Historico.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            Else
                ' Non-numeric text clears the description and the error mark without a query and
                ' without cancelling.
                If IsNumeric(Me.txt_Historico.Text) Then
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Histórico Contábil."
                    Application.DoEvents()

                    Dim Tabela_Historico As New ADODB.Recordset
                    Dim vSQL As String

                    With Tabela_Historico
                        .ActiveConnection = cnBanco
                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                        vSQL = "SELECT DS_HISTORICO FROM DBO.TBL_CONTABIL_HISTORICO WHERE CD_HISTORICO = " & Me.txt_Historico.Text

                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tabela_Historico, vSQL)
                        vSQL = vbNullString

                        ' No matching history sets an error and cancels, which keeps focus in the
                        ' field. A match shows the description and clears the error mark.
                        If .RecordCount = 0 Then
                            Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Historico, "Nenhum Histórico com este Código.")
                            e.Cancel = True
                        Else
                            Me.lbl_Historico.Text = .Fields("DS_HISTORICO").Value
                            Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Historico, "")
                        End If

                        .Close()
                        Tabela_Historico = Nothing
                    End With
                Else
                    Me.lbl_Historico.Text = ""
                    Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Historico, "")
                End If
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Historico_Click(sender As Object, e As EventArgs) Handles btn_Historico.Click
        Try
            ' The shared frm_Nome is set to this form's name before the history lookup form is
            ' opened.
            Variaveis.frm_Nome = Me.Name

            Call Centra_Pesquisa(frm_PesqContabil_Historicos, "")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Conta_CTB_GotFocus(sender As Object, e As EventArgs) Handles txt_Conta_CTB.GotFocus
        Call ComFocus(txt_Conta_CTB, "Código da Conta Contábil.", 1)
    End Sub

    Private Sub txt_Conta_CTB_LostFocus(sender As Object, e As EventArgs) Handles txt_Conta_CTB.LostFocus
        Call SemFocus(txt_Conta_CTB, 1)
    End Sub

    Private Sub txt_Conta_CTB_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Conta_CTB.KeyDown
        Try
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                ' Pressing the configured search key opens the ledger-account lookup, just as the
                ' button does.
                Call btn_Conta_CTB_Click(sender, e)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Conta_Credito_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Conta_CTB.KeyPress
        ' Despite its name, this handler filters keystrokes for txt_Conta_CTB, using the same
        ' Numeros mapping as the other code fields.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Conta_CTB_Validating(sender As Object, e As CancelEventArgs) Handles txt_Conta_CTB.Validating
        Try
            If Me.txt_Conta_CTB.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Conta_CTB, "Código da Conta Contábil é Obrigatório.")
            ElseIf Me.txt_Conta_CTB.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            Else

                ' Unlike the history field, non-numeric text here clears the description but still
                ' sets a required-code error, without cancelling.
                If IsNumeric(Me.txt_Conta_CTB.Text) Then
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Conta Contábil."
                    Application.DoEvents()

                    Dim Tabela_Conta As New ADODB.Recordset
                    Dim vSQL As String

                    With Tabela_Conta
                        .ActiveConnection = cnBanco
                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                        vSQL = "SELECT DS_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = " & Me.txt_Conta_CTB.Text

                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tabela_Conta, vSQL)
                        vSQL = vbNullString

                        ' An unknown account code cancels validation and keeps focus; a known one
                        ' shows DS_CONTA and clears the error mark.
                        If .RecordCount = 0 Then
                            Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Conta_CTB, "Nenhum Registro com este Código")
                            e.Cancel = True
                        Else
                            Me.lbl_Conta_CTB.Text = .Fields("DS_CONTA").Value
                            Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Conta_CTB, "")
                        End If

                        .Close()
                        Tabela_Conta = Nothing
                    End With
                Else
                    Me.lbl_Conta_CTB.Text = ""
                    Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Conta_CTB, "Código da Conta Contábil é Obrigatório")
                End If
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Conta_CTB_Click(sender As Object, e As EventArgs) Handles btn_Conta_CTB.Click
        Try
            Variaveis.frm_Nome = Me.Name

            ' The ledger-account lookup opens with an empty second argument, like the history
            ' lookup.
            Call Centra_Pesquisa(My.Forms.frm_PesqContabil_Plano_Contas, "")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Conta_Corrente_GotFocus(sender As Object, e As EventArgs) Handles txt_Conta_Corrente.GotFocus
        Call ComFocus(txt_Conta_Corrente, "Código da Conta Corrente.", 0)
    End Sub

    Private Sub txt_Conta_Corrente_LostFocus(sender As Object, e As EventArgs) Handles txt_Conta_Corrente.LostFocus
        Call SemFocus(txt_Conta_Corrente, 1)
    End Sub

    Private Sub txt_Conta_Corrente_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Conta_Corrente.KeyDown
        Try
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                Call btn_Conta_Corrente_Click(sender, e)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Conta_Corrente_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Conta_Corrente.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Conta_Corrente_Validating(sender As Object, e As CancelEventArgs) Handles txt_Conta_Corrente.Validating
        Try
            If Me.txt_Conta_Corrente.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Conta_Corrente, "Código do Convênio é Obrigatório.")
            ElseIf Me.txt_Conta_Corrente.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            Else
                ' A numeric code is looked up in the current-account view; non-numeric text clears
                ' the description and marks the field as required.
                If IsNumeric(Me.txt_Conta_Corrente.Text) Then
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Conta Corrente."
                    Application.DoEvents()

                    Dim Tabela_Conta_Corrente As New ADODB.Recordset
                    Dim vSQL As String

                    With Tabela_Conta_Corrente
                        .ActiveConnection = cnBanco
                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                        vSQL = "SELECT DS_CONTA_CORRENTE FROM DBO.SEL_FINANCEIRO_CONTA_CORRENTE WHERE CD_CONTA_CORRENTE = " & Me.txt_Conta_Corrente.Text

                        ' When advance settlement is not allowed, accounts flagged as
                        ' customer-advance accounts are filtered out, so entering such a code
                        ' gives the "no account" error.
                        If Variaveis.X_Permitir_Baixar_Adto = False Then
                            vSQL = vSQL & " AND (X_CONTA_ADIANTAMENTO_CLIENTE = 0)"
                        End If

                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tabela_Conta_Corrente, vSQL)

                        vSQL = vbNullString

                        ' No match cancels validation and keeps focus; a match shows
                        ' DS_CONTA_CORRENTE and clears the error mark.
                        If .RecordCount = 0 Then
                            Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Conta_Corrente, "Nenhuma Conta Corrente com este Código.")
                            e.Cancel = True
                        Else
                            Me.lbl_Conta_Corrente.Text = .Fields("DS_CONTA_CORRENTE").Value
                            Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Conta_Corrente, "")
                        End If

                        .Close()
                        Tabela_Conta_Corrente = Nothing
                    End With
                Else
                    Me.lbl_Conta_Corrente.Text = ""
                    Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Conta_Corrente, "Código da Conta Corrente é Obrigatório.")
                End If
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Conta_Corrente_Click(sender As Object, e As EventArgs) Handles btn_Conta_Corrente.Click

        Try
            Variaveis.frm_Nome = Me.Name
            ' Unlike the other lookups, this one is opened with the name
            ' "frm_Financeiro_Conta_Corrente" as its second argument.
            Call Centra_Pesquisa(My.Forms.frm_PesqFinanceiro_Conta_Corrente, "frm_Financeiro_Conta_Corrente")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Novo_Click(sender As Object, e As EventArgs) Handles btn_Novo.Click
        Try
            ' The click sends the shortcut set in Variaveis.Cd_Novo, whose SendKeys name
            ' Busca_Descricao_Tecla supplies inside braces, so clicking follows the same path as
            ' pressing the key.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Variaveis.Cd_Novo) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Editar_Click(sender As Object, e As EventArgs) Handles btn_Editar.Click
        Try
            ' The Edit button works the same way, sending the shortcut set in Variaveis.Cd_Editar.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Variaveis.Cd_Editar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

' Keeps the cost-breakdown form working: renumbering a posting's item lines, handling the form's
' lifecycle, routing hotkeys and toolbar clicks to the edit actions, and validating the
' cost-centre code. Load wires the shared recordsets TbDesdobramento and TbDesdobramentoTotal to
' CnBanco and reads branch and financial settings. From the costing regime and the calling form it
' picks a numeric context code in Me.Tag and usually a Codigo_Pesquisado, then runs Pesquisa,
' Carrega_Totais_Itens and Novo(0) in that order. Shown either locates the searched record or
' reloads totals, and FormClosed closes whichever of the three recordsets are still open. Toolbar
' buttons send the same keystrokes that the KeyDown handler tests, so clicks and hotkeys reach one
' code path.
Imports System.ComponentModel

Partial Public Class frm_Custos_Desdobramentos
    Inherits System.Windows.Forms.Form

#Region "==================================> SUB-ROTINAS"

    ''' <summary>
    ''' Renumbers the items of the posting in ed_Lancamento so they run 1..n in their current
    ''' CD_ITEM order. For example, items 3, 7 and 12 become 1, 2 and 3. Each UPDATE targets the old
    ''' item number read from the client-side recordset, which keeps the values it loaded while the
    ''' table changes. A non-numeric posting code makes CLng throw, and that error goes to
    ''' Trata_Erros.
    ''' </summary>
    Private Sub Atualiza_Item()
        Try

            Dim RsSelect As New ADODB.Recordset
            Dim SQL As String

            With RsSelect
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            ' Sorting by CD_ITEM is what keeps the relative order of the items when they are
            ' renumbered.
            SQL = "SELECT * FROM DBO.TBL_CUSTOS_DESDOBRADOS WHERE (CD_LANCAMENTO = " & CLng(ed_Lancamento.Text) & ") ORDER BY CD_ITEM"

            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, RsSelect, SQL)
            SQL = String.Empty

            ' With a client-side cursor RecordCount is a real count, so an empty posting skips the
            ' loop and only closes the recordset.
            If RsSelect.RecordCount > 0 Then
                Dim Contador As Integer = 1
                RsSelect.MoveFirst()
                While Not RsSelect.EOF
                    ' The WHERE clause uses both the posting and the old item number, so only one
                    ' posting's row is touched per step. Contador is the new position starting at
                    ' 1.
                    CnBanco.Execute("UPDATE DBO.TBL_CUSTOS_DESDOBRADOS SET CD_ITEM = " & Contador & " WHERE (CD_LANCAMENTO = " & CLng(ed_Lancamento.Text) & ") AND (CD_ITEM = " & RsSelect.Fields("CD_ITEM").Value & ")")
                    Contador += 1
                    RsSelect.MoveNext()
                End While
            End If
            RsSelect.Close()

            RsSelect = Nothing

        Catch Ex As Exception
            Trata_Erros(Ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Sets header alignment for grid columns 0 to 5: centred, centred, left, then three
    ''' right-aligned. If the grid has fewer than six columns, the indexer throws and the error goes
    ''' to Trata_Erros.
    ''' </summary>
    Private Sub Alinha_Header()
        Try

            dgv_Detalhamento.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns(2).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Detalhamento.Columns(3).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.Columns(4).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.Columns(5).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            ' With auto-generation off, binding a data source fills only the columns already
            ' defined and adds none from the source's fields.
            dgv_Detalhamento.AutoGenerateColumns = False

        Catch Ex As Exception
            Trata_Erros(Ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Releases the form's shared recordsets after the window closes and then calls Libera_Form.
    ''' </summary>
    Private Sub frm_Custos_Desdobramentos_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try

            ' In ADO, State 1 means open. Closing only open recordsets avoids an error on one that
            ' was never opened, such as TbDesdobramentoTotal when no totals were loaded.
            If TbDesdobramento.State = 1 Then TbDesdobramento.Close()
            TbDesdobramento = Nothing
            If TbDesdobramentoTotal.State = 1 Then TbDesdobramentoTotal.Close()
            TbDesdobramentoTotal = Nothing
            If TbPermissoes.State = 1 Then TbPermissoes.Close()
            TbPermissoes = Nothing

            Libera_Form(Me)

        Catch Ex As Exception
            Trata_Erros(Ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the configured hotkeys (Cd_Novo, Cd_Salvar and so on) to the form's actions. Every
    ''' branch requires Shift to be up, so the Shift variants of the same keys are ignored here. The
    ''' toolbar buttons send these same keys.
    ''' </summary>
    Private Sub frm_Custos_Desdobramentos_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Cd_Novo And e.Shift = False Then
                e.Handled = False
                Novo(0)
                ' Focus moves to the cost-centre box only when Novo has left it enabled. Focusing
                ' a disabled control would have no effect.
                If txt_Centro_Custo.Enabled = True Then txt_Centro_Custo.Focus()
            ElseIf e.KeyCode = Cd_Salvar And e.Shift = False Then
                e.Handled = False
                Gravar(0)
            ElseIf e.KeyCode = Cd_Imprimir And e.Shift = False Then
                e.Handled = False
                Relatorio()
            ElseIf e.KeyCode = Cd_Editar And e.Shift = False Then
                e.Handled = False
                Alterar()
            ElseIf e.KeyCode = Cd_Excluir And e.Shift = False Then
                e.Handled = False
                Excluir()
            ElseIf e.KeyCode = Cd_Cancelar And e.Shift = False Then
                e.Handled = False
                ' Focus is set before Cancelar runs, so the cost-centre box holds focus while the
                ' cancel takes place.
                If txt_Centro_Custo.Enabled = True Then txt_Centro_Custo.Focus()
                Cancelar()
            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = False Then
                e.Handled = False
                ' Passes the table name and its SEL_ view name to the table-information helper.
                Informacao_Tabelas(Me, "TBL_CUSTOS_DESDOBRADOS", "SEL_CUSTOS_DESDOBRADOS")
            ElseIf e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                Close()
            End If
        Catch Ex As Exception
            Trata_Erros(Ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Hands every key press at form level to Enter_Tab.
    ''' </summary>
    Private Sub frm_Custos_Desdobramentos_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Enter_Tab(Me, e)
        Catch Ex As Exception
            Trata_Erros(Ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' When the form was opened from a registry screen with a searched code above zero, Localizar
    ''' takes over. The totals reload and the maximising are then skipped.
    ''' </summary>
    Private Sub frm_Custos_Desdobramentos_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try

            If Variaveis.frm_Nome = "CHAMOU_CADASTRO" AndAlso Codigo_Pesquisado > 0 Then
                Localizar()
                Exit Sub
            End If

            Carrega_Totais_Itens()
            Me.WindowState = FormWindowState.Maximized

        Catch Ex As Exception
            Trata_Erros(Ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Runs in a fixed order: permissions, menu hints, images, form settings, focus helpers,
    ''' recordset setup, configuration, context code, grid headers, then search, totals and a new
    ''' blank entry. Pesquisa and Carrega_Totais_Itens need the recordsets and Me.Tag prepared
    ''' first.
    ''' </summary>
    Private Sub frm_Custos_Desdobramentos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            Get_Permissao_User()

            Dicas_BarraMenu(Me, bar_Menu)

            Carrega_Imagens()

            Carrega_Configuracoes_Formulario(Me)

            Cria_TxtFoco(Me)

            ' Both shared recordsets get the connection and a client-side cursor here. Later opens
            ' of them rely on this, and FormClosed closes them.
            With TbDesdobramento
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            With TbDesdobramentoTotal
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Dim DtSConfiguracoesFilial As New DataSet
            DtSConfiguracoesFilial = Get_Configuracoes_Filial()
            ' Settings are read only when the dataset has a table with at least one row. Otherwise
            ' Nr_Regime_Apuracao_Custo keeps its prior value, and if that is not 1, 2 or 3 no case
            ' below sets Me.Tag.
            If DtSConfiguracoesFilial.Tables.Count > 0 AndAlso DtSConfiguracoesFilial.Tables(0).Rows.Count > 0 Then
                Nr_Regime_Apuracao_Custo = CInt(DtSConfiguracoesFilial.Tables(0).Rows(0).Item("NR_REGIME_APURACAO_CUSTOS").ToString)
            End If

            Dim DtSConfiguracoesFinanceiras As New DataSet
            DtSConfiguracoesFinanceiras = Get_Configuracoes_Financeiras()
            If DtSConfiguracoesFinanceiras.Tables.Count > 0 AndAlso DtSConfiguracoesFinanceiras.Tables(0).Rows.Count > 0 Then
                ' CBool on the text value accepts "True"/"False" or numeric strings. Any other
                ' text throws, and the error ends the whole Load through Trata_Erros.
                X_Sugerir_Data_Lancamento_Desdobro_Igual_Lcto_Origem = CBool(DtSConfiguracoesFinanceiras.Tables(0).Rows(0).Item("X_SUGERIR_DATA_LANCAMENTO_DESDOBRO_IGUAL_LCTO").ToString)
                X_Deduzir_Desconto_Custo_CR = CBool(DtSConfiguracoesFinanceiras.Tables(0).Rows(0).Item("X_DEDUZIR_DESCONTO_CUSTO_CR").ToString)
                X_Deduzir_Desconto_Custo_CP = CBool(DtSConfiguracoesFinanceiras.Tables(0).Rows(0).Item("X_DEDUZIR_DESCONTO_CUSTO_CP").ToString)
            End If

            ' Me.Tag carries a numeric code for where the breakdown came from. Under regime 1 it
            ' is 1 to 6 or 19 for the known callers and 99 otherwise. Regimes 2 and 3 use 10 and
            ' 11 for payable and receivable title settlements, and 999 for an unknown caller.
            Select Case Nr_Regime_Apuracao_Custo
                Case 1   'PEPS
                    Select Case frm_Chamou
                        Case "frm_NotaFiscal_Entrada"
                            Me.Tag = 1
                        Case "frm_Notas_Faturamento"
                            Me.Tag = 2
                        Case "frm_Financeiro_Titulos_APagar"
                            Me.Tag = 3
                        Case "frm_Financeiro_Titulos_AReceber"
                            Me.Tag = 4
                        Case "frm_Financeiro_Lancamentos_Diarios"
                            Me.Tag = 5
                        Case "frm_Financeiro_Conta_Corrente_Transferencias"
                            Me.Tag = 6
                        Case "frm_Ordem_Servico"
                            ' The service order on its window (Tag 19).
                            Me.Tag = 19
                            Codigo_Pesquisado = CLng(frm_Ordem_Servico.lbl_Cod.Text)
                        Case "frm_Financeiro_Baixa_Titulos_Baixa"
                            Dim VarDestino As String = ""
                            ' The first two characters of the settlement's origin label choose the
                            ' branch. Only "CP" and "CR" are handled, and any other prefix leaves
                            ' Me.Tag and Codigo_Pesquisado unchanged.
                            Select Case Mid(frm_Financeiro_Baixa_Titulos_Baixa.lab_Origem.Text, 1, 2)
                                Case "CP"
                                    VarDestino = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "CD_ENTRADA_COMPRA", "TBL_FINANCEIRO_TITULOS_APAGAR", "CD_LANCAMENTO = " & CLng(frm_Financeiro_Baixa_Titulos_Baixa.ed_Lancamento.Text), "", "", False)
                                    ' A payable title tied to a purchase entry is treated as a
                                    ' purchase note: Tag 1, with the entry code. For example,
                                    ' title 500 with CD_ENTRADA_COMPRA 120 gives Tag 1 and code
                                    ' 120. Without a numeric entry code it stays Tag 3, with the
                                    ' title's own number.
                                    If IsNumeric(VarDestino) Then
                                        Me.Tag = 1
                                        Codigo_Pesquisado = CLng(VarDestino)
                                    Else
                                        Me.Tag = 3
                                        Codigo_Pesquisado = CLng(frm_Financeiro_Baixa_Titulos_Baixa.ed_Lancamento.Text)
                                    End If
                                Case "CR"
                                    'chamar pela via de faturamento
                                    VarDestino = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "CD_NOTA_FATURAMENTO", "TBL_FINANCEIRO_TITULOS_ARECEBER", "CD_LANCAMENTO = " & CLng(frm_Financeiro_Baixa_Titulos_Baixa.ed_Lancamento.Text), "", "", False)
                                    ' The same choice applies to receivables: a linked billing
                                    ' note gives Tag 2 and the note code, otherwise Tag 4 and the
                                    ' title code. Both paths enable the button that generates the
                                    ' breakdown from the origin.
                                    If IsNumeric(VarDestino) Then
                                        Me.Tag = 2
                                        Codigo_Pesquisado = CLng(VarDestino)
                                        btn_GerarDesdobramentoOrigem.Enabled = True
                                    Else
                                        Me.Tag = 4
                                        Codigo_Pesquisado = CLng(frm_Financeiro_Baixa_Titulos_Baixa.ed_Lancamento.Text)
                                        btn_GerarDesdobramentoOrigem.Enabled = True
                                    End If
                            End Select
                        Case Else
                            Me.Tag = 99
                    End Select
                Case 2   'Valor Médio
                    'Passar as opções de pesquisa para DESABILITADO
                    btn_Pesq_NotasDeEntrada.Enabled = False
                    btn_Pesq_NotasDeVenda.Enabled = False
                    btn_Pesq_ContasPagar.Enabled = False
                    btn_Pesq_ContasReceber.Enabled = False
                    btn_Pesq_CaixaDiario.Enabled = False
                    btn_Pesq_Transferencias.Enabled = False
                    btn_GerarDesdobramentoOrigem.Enabled = True
                    Select Case frm_Chamou
                        Case "frm_Financeiro_Baixa_Titulos_Baixa"
                            Select Case Mid(frm_Financeiro_Baixa_Titulos_Baixa.lab_Origem.Text, 1, 2)
                                Case "CP"
                                    Me.Tag = 10 '=> Desdobramento do Título a Pagar
                                    Codigo_Pesquisado = CLng(frm_Financeiro_Baixa_Titulos_Baixa.ed_Lancamento.Text)
                                Case "CR"
                                    Me.Tag = 11 '=> Desdobramento do Título a Receber
                                    Codigo_Pesquisado = CLng(frm_Financeiro_Baixa_Titulos_Baixa.ed_Lancamento.Text)
                            End Select
                        Case Else
                            Me.Tag = 999
                    End Select
                Case 3   'Último Preço => Não fixo (Muita Atenção aos Digitadores!)
                    ' Unlike regime 2, billing notes and other notes are accepted here, each
                    ' taking its code from the calling form's lbl_Cod label.
                    Select Case Variaveis.frm_Chamou
                        Case "frm_Notas_Faturamento"
                            Me.Tag = 2
                            Codigo_Pesquisado = CLng(frm_Notas_Faturamento.lbl_Cod.Text)
                        Case "frm_Outras_Notas"
                            Me.Tag = 7
                            Codigo_Pesquisado = CLng(frm_Outras_Notas.lbl_Cod.Text)
                        Case "frm_Financeiro_Baixa_Titulos_Baixa"
                            Select Case Mid(frm_Financeiro_Baixa_Titulos_Baixa.lab_Origem.Text, 1, 2)
                                Case "CP"
                                    Me.Tag = 10 '=> Desdobramento do Título a Pagar
                                    Codigo_Pesquisado = CLng(frm_Financeiro_Baixa_Titulos_Baixa.ed_Lancamento.Text)
                                Case "CR"
                                    Me.Tag = 11 '=> Desdobramento do Título a Receber
                                    Codigo_Pesquisado = CLng(frm_Financeiro_Baixa_Titulos_Baixa.ed_Lancamento.Text)
                            End Select
                        Case Else
                            Me.Tag = 999
                    End Select
            End Select

            ' Stores the calling form's name before other code overwrites frm_Chamou. The search
            ' button, for example, sets it to this form's name.
            frm_Chamou_Custo = frm_Chamou

            Alinha_Header()

            Pesquisa()

            Carrega_Totais_Itens()

            Novo(0)

        Catch Ex As Exception
            Trata_Erros(Ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Blocks closing while the grid is empty if the company requires the breakdown for
    ''' settlements. When only the branch regime is non-zero, it just warns and lets the close
    ''' continue.
    ''' </summary>
    Private Sub frm_Custos_Desdobramentos_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            'Se Não houver Registro Gravado e Existir Informações Direcionando para Desvio do Desdobramento =====> BLOQUEAR
            If dgv_Detalhamento.RowCount <= 0 Then
                ' The company flag is read as text and turned into a Boolean. CBool throws on text
                ' it cannot convert, and that error goes to Trata_Erros.
                If CBool(Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "X_DESDOBRA_PLANO_GERENCIAL_BAIXAS", "TBL_EMPRESAS", "CD_EMPRESA = " & Codigo_Empresa, "", "", False)) = True Then
                    MsgBox("O Desdobramento deve ser Informado de Acordo com a Configuração da Empresa.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    e.Cancel = True
                    Exit Sub
                Else
                    If Nr_Regime_Apuracao_Custo <> 0 Then
                        MsgBox("O Desdobramento deve ser Informado de Acordo com a Configuração da Filial!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    End If
                End If
            End If
            ' Only users with edit permission get the unsaved-record prompt and the ErrorProvider
            ' check.
            If TbPermissoes.Fields("X_Alterar").Value = True Then
                ' The disabled edit button is taken here as a sign that a record is open for
                ' editing and not yet saved.
                If btn_Editar.Enabled = False Then
                    ' The OR of OkCancel (1) and AbortRetryIgnore (2) gives 3, the YesNoCancel
                    ' style. DefaultButton3 makes Cancel the default answer.
                    Select Case MsgBox(Me.Text + " não salvo." + Chr(13) + "Salvar Registro?", MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton3, My.Application.Info.Title)
                        Case MsgBoxResult.Cancel
                            e.Cancel = True
                            Exit Sub
                        Case MsgBoxResult.No
                            frm_Principal.ErrorProvider.Clear()
                            If e.CloseReason = CloseReason.MdiFormClosing Then
                                ' When the MDI parent is closing, choosing No disposes the form at
                                ' once.
                                Me.Dispose()
                            End If
                        Case MsgBoxResult.Yes
                            Gravar(0)
                    End Select
                End If
                ' This runs even after Yes or No. Any error still held by the ErrorProvider for
                ' this form cancels the close, including one left after Gravar.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If
        Catch Ex As Exception
            Trata_Erros(Ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Puts this form's name in frm_Nome before opening the cost-centre search, so that form can
    ''' read which form opened it.
    ''' </summary>
    Private Sub btn_Centro_Custo_Click(sender As Object, e As EventArgs) Handles btn_Centro_Custo.Click
        Try
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqCentro_Custos, "frm_Centro_Custos")
        Catch Ex As Exception
            Trata_Erros(Ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Centro_Custo_GotFocus(sender As Object, e As EventArgs) Handles txt_Centro_Custo.GotFocus
        ComFocus(txt_Centro_Custo, "Código do Centro de Custos.", 0)
    End Sub

    Private Sub txt_Centro_Custo_LostFocus(sender As Object, e As EventArgs) Handles txt_Centro_Custo.LostFocus
        SemFocus(txt_Centro_Custo, 1)
    End Sub

    Private Sub txt_Centro_Custo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Centro_Custo.KeyPress
        ' Each typed character goes through Numeros as its character code, and the code returned
        ' replaces the keystroke.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' An empty code flags an error but leaves e.Cancel unset, so focus can still leave. An unknown
    ''' numeric code also sets e.Cancel, which keeps focus in the box.
    ''' </summary>
    Private Sub txt_Centro_Custo_Validating(sender As Object, e As CancelEventArgs) Handles txt_Centro_Custo.Validating
        Try

            If txt_Centro_Custo.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Centro_Custo, "Código do Centro de Custo é Obrigatório.")
                lbl_Centro_Custo.Text = ""
                Exit Sub
            End If

            ' If the text equals txt_DescCampo, validation stops and keeps the current label and
            ' error state.
            If txt_Centro_Custo.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Centro_Custo.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Centro de Custo."
                ' DoEvents lets the status bar repaint before the query blocks the UI thread.
                Application.DoEvents()

                Dim SQL As String
                Dim RsSelect As New ADODB.Recordset

                With RsSelect
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With

                ' The code is appended to the SQL text directly. IsNumeric having passed is the
                ' only check on it.
                SQL = "SELECT DS_CENTRO_CUSTO FROM DBO.SEL_CUSTOS_CENTRO_CUSTOS WHERE CD_CENTRO_CUSTO = " & txt_Centro_Custo.Text

                RsSelect.Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                SQL = String.Empty

                If RsSelect.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Centro_Custo, "Nenhum Registro com este Código.")
                    e.Cancel = True
                Else : lbl_Centro_Custo.Text = RsSelect.Fields("DS_CENTRO_CUSTO").Value : Provider_Erro(frm_Principal.ErrorProvider, txt_Centro_Custo, "")
                End If

                RsSelect.Close()
                RsSelect = Nothing
            Else
                ' Non-numeric text clears the label and flags the field as required but does not
                ' cancel, so focus can move on.
                lbl_Centro_Custo.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Centro_Custo, "Código do Centro de Custo é Obrigatório.")
            End If

        Catch Ex As Exception
            Trata_Erros(Ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Novo_Click(sender As Object, e As EventArgs) Handles btn_Novo.Click
        Try
            ' Busca_Descricao_Tecla turns the key code into the name SendKeys expects inside
            ' braces. The click then arrives as the same keystroke that the Novo hotkey branch of
            ' KeyDown tests for.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
        Catch Ex As Exception
            Trata_Erros(Ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Editar_Click(sender As Object, e As EventArgs) Handles btn_Editar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
        Catch Ex As Exception
            Trata_Erros(Ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Excluir_Click(sender As Object, e As EventArgs) Handles btn_Excluir.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")
        Catch Ex As Exception
            Trata_Erros(Ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            ' frm_Chamou is set to this form's name before the search key is sent. Load had
            ' already copied the earlier caller into frm_Chamou_Custo.
            frm_Chamou = Me.Name
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")
        Catch Ex As Exception
            Trata_Erros(Ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

End Class

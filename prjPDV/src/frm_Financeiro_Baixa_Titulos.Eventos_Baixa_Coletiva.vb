' Event handlers for the collective write-off panel of the title write-off form, plus the list of
' titles picked for that write-off. btn_Baixa_Coletiva shows or hides gb_BaixaColetiva and
' pre-fills the current account from the logged-in user. Each code box (current account, history,
' payment form, currency) follows the same cycle: ComFocus and SemFocus on focus changes, a key
' filter on KeyPress, the Cd_Campo_Pesq key opening a search form through Centra_Pesquisa, and
' Validating looking up the description and writing it to the matching label. The handlers share
' the CnBanco connection, the repositories, frm_Principal's ErrorProvider and status bar, and the
' global frm_Nome, which is set before each search. adicionarLancamento and removerLancamento keep
' listaTitulos keyed on launch code and instalment.
Imports ADODB
Imports Mivorio.Empresarial.Negocios.Empresarial
Imports Mivorio.Empresarial.Entities.Empresarial
Imports Mivorio.Empresarial.Repositorio
Imports System.ComponentModel
Imports Mivorio.Empresarial.Dominio.ObjetosDeValor

Partial Public Class frm_Financeiro_Baixa_Titulos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The button's Checked state decides the outcome: checked opens and resets the panel,
    ''' unchecked hides it. The Checked state is read after the grid check below, so that check can
    ''' turn the panel off first.
    ''' </summary>
    Private Sub btn_Baixa_Coletiva_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Baixa_Coletiva.Click

        Try

            ' Only the "Contas a Receber" tab is tested for rows; on any other tab the panel opens
            ' even when its grid is empty. An empty receivables grid unchecks the button, and Exit
            ' Try jumps past the panel and focus code.
            Select Case tab_Titulos.SelectedTab.Text
                Case "Contas a Receber"

                    If dgv_Contas_AReceber.RowCount <= 0 Then
                        btn_Baixa_Coletiva.Checked = False
                        Exit Try
                    End If

            End Select

        If btn_Baixa_Coletiva.Checked = True Then
            gb_BaixaColetiva.Visible = True

            txt_Moeda.Text = ""
            lbl_Moeda.Text = ""

            ' ObterUsuario may give Nothing, so ?. yields Nothing and If falls back to "". For
            ' example, a user whose account code is 5 gets "5", and a user with no account gets an
            ' empty box.
            txt_Conta_Corrente_Baixa.Text = If(_repositorioUsuario.ObterUsuario(Integer.Parse(Variaveis.Codigo_Usuario))?.CodigoContaCorrente, "")
            ' An empty box is looked up as account 0 instead of failing in Int32.Parse; when no
            ' account is found, ?. leaves the label with Nothing.
            lbl_Conta_Corrente_Baixa.Text = _repositorioFinanceiro.ObterContaCorrente(Int32.Parse(If(txt_Conta_Corrente_Baixa.Text = "", 0, txt_Conta_Corrente_Baixa.Text)))?.Descricao

            txt_Historico.Text = ""
            lbl_Historico.Text = ""

            txt_DtRecebimento.Text = ""

        Else
            gb_BaixaColetiva.Visible = False
        End If

        ' Focus runs in both branches, so opening the panel starts entry at the currency field.
        txt_Moeda.Focus()
        Exit Try

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
    Private Sub txt_Conta_Corrente_Baixa_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Conta_Corrente_Baixa.GotFocus

        Try

            ComFocus(txt_Conta_Corrente_Baixa, "Código da Conta Corrente para Baixa.")

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub
    Private Sub txt_Conta_Corrente_Baixa_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Conta_Corrente_Baixa.LostFocus

        Try

            SemFocus(txt_Conta_Corrente_Baixa)

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub
    Private Sub txt_Conta_Corrente_Baixa_Baixa_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txt_Conta_Corrente_Baixa.KeyDown

        Try

            ' Pressing the Cd_Campo_Pesq key does the same as clicking the search button, with the
            ' same sender and event arguments.
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Conta_Corrente_Baixa_Click(sender, e)
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub
    Private Sub txt_Conta_Corrente_Baixa_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Conta_Corrente_Baixa.KeyPress

        ' The typed character is replaced with whatever Numeros returns for its character code, so
        ' the filtering rule is kept in Numeros and shared by the other code boxes.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub
    Private Sub txt_Conta_Corrente_Baixa_Validating(sender As Object, e As CancelEventArgs) Handles txt_Conta_Corrente_Baixa.Validating

        Try

            ' An empty code shows the required message and clears the label, but it doesn't set
            ' e.Cancel, so focus can still leave the box.
            If txt_Conta_Corrente_Baixa.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Conta_Corrente_Baixa, "Código do Conta Corrente de Baixa é Obrigatório.")
                lbl_Conta_Corrente_Baixa.Text = ""
                Exit Sub
            End If

            ' Text equal to txt_DescCampo skips the lookup, leaving the label and the error
            ' indicator as they were.
            If txt_Conta_Corrente_Baixa.Text = txt_DescCampo Then Exit Sub

            ' Only numeric text is put into the query. Other text clears the label and shows the
            ' required message, without cancelling.
            If IsNumeric(txt_Conta_Corrente_Baixa.Text) = True Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Conta Corrente Baixa."
                ' DoEvents lets the status bar repaint with the wait message before the query
                ' blocks the UI thread.
                Application.DoEvents()

                Dim Ds_Tabela As New ADODB.Recordset
                Dim Ds_Sql As String = Nothing

                With Ds_Tabela
                    .ActiveConnection = CnBanco
                    ' A client-side ADO cursor gives a real RecordCount; a server-side
                    ' forward-only cursor reports -1, which would break the zero test below.
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Ds_Sql = "SELECT DS_CONTA_CORRENTE FROM DBO.SEL_FINANCEIRO_CONTA_CORRENTE WHERE CD_CONTA_CORRENTE = " & txt_Conta_Corrente_Baixa.Text

                    ' When X_Permitir_Baixar_Adto is False, accounts flagged
                    ' X_CONTA_ADIANTAMENTO_CLIENTE are filtered out. Such a code then gets
                    ' "Nenhuma Conta Corrente" and is rejected, just like an unknown code.
                    If Variaveis.X_Permitir_Baixar_Adto = False Then
                        Ds_Sql = Ds_Sql & " AND (X_CONTA_ADIANTAMENTO_CLIENTE = 0)"
                    End If

                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Ds_Tabela, Ds_Sql)

                    Ds_Sql = String.Empty
                    ' No row sets e.Cancel, which keeps focus in the box until a valid code is
                    ' typed. A match writes the description and clears the error by passing an
                    ' empty message.
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Conta_Corrente_Baixa, "Nenhuma Conta Corrente com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Conta_Corrente_Baixa.Text = .Fields("DS_CONTA_CORRENTE").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Conta_Corrente_Baixa, "")
                    End If

                    ' The recordset is closed and released on both branches before leaving the
                    ' With block.
                    .Close()
                    Ds_Tabela = Nothing
                End With

            Else
                lbl_Conta_Corrente_Baixa.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Conta_Corrente_Baixa, "Código da Conta Corrente de Baixa é Obrigatório.")
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub
    Private Sub btn_Conta_Corrente_Baixa_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Conta_Corrente_Baixa.Click

        Try

            ' The "_Baixa_Coletiva" suffix makes frm_Nome differ from the value the history and
            ' currency searches write, so code reading frm_Nome can tell this account search
            ' apart.
            frm_Nome = Me.Name & "_Baixa_Coletiva"
            Call Centra_Pesquisa(frm_PesqFinanceiro_Conta_Corrente, "frm_Financeiro_Conta_Corrente")

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub
    Private Sub txt_Historico_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Historico.GotFocus

        ComFocus(txt_Historico, "Código do Histórico.")

    End Sub
    Private Sub txt_Historico_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Historico.LostFocus

        SemFocus(txt_Historico)

    End Sub
    Private Sub txt_Historico_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txt_Historico.KeyDown

        Try

            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Historico_Click(sender, e)
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub
    Private Sub txt_Historico_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Historico.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub
    Private Sub txt_Historico_Validating(sender As Object, e As CancelEventArgs) Handles txt_Historico.Validating

        Try

            ' Same lookup cycle as the current account, against TBL_CONTABIL_HISTORICO and with no
            ' advance-account filter.
            If txt_Historico.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Historico, "Código do Histórico é Obrigatório.")
                lbl_Historico.Text = ""
                Exit Sub
            End If

            If txt_Historico.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Historico.Text) = True Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Histórico."
                Application.DoEvents()

                Dim Ds_Tabela As New ADODB.Recordset
                Dim Ds_Sql As String = Nothing

                With Ds_Tabela
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Ds_Sql = "SELECT DS_HISTORICO FROM DBO.TBL_CONTABIL_HISTORICO WHERE CD_HISTORICO = " & txt_Historico.Text

                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Ds_Tabela, Ds_Sql)

                    Ds_Sql = String.Empty
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Historico, "Nenhum Histórico com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Historico.Text = .Fields("DS_HISTORICO").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Historico, "")
                    End If

                    .Close()
                    Ds_Tabela = Nothing
                End With

            Else
                ' Unlike the account and currency boxes, non-numeric history text clears both the
                ' label and the error indicator instead of showing the required message.
                lbl_Historico.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Historico, "")
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub
    Private Sub btn_Historico_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Historico.Click

        Try

            ' frm_Nome is set to the plain form name, the same value the currency search uses.
            frm_Nome = Me.Name

            Call Centra_Pesquisa(frm_PesqContabil_Historicos, "")

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub txtFormaPagamento_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFormaPagamento.GotFocus

        ComFocus(txtFormaPagamento, "Código da Forma de Pagamento.")

    End Sub
    Private Sub txtFormaPagamento_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFormaPagamento.LostFocus

        SemFocus(txtFormaPagamento)

    End Sub
    Private Sub txtFormaPagamento_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFormaPagamento.KeyDown

        Try

            If e.KeyCode = Cd_Campo_Pesq Then
                Call btnFormaPagamento_Click(sender, e)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub
    Private Sub txtFormaPagamento_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFormaPagamento.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub
    Private Sub txtFormaPagamento_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtFormaPagamento.Validating

        Try
            ' Goes through _repositorioFinanceiro instead of an ADODB query. Empty or non-numeric
            ' text clears the label and shows no error.
            If IsNumeric(txtFormaPagamento.Text) = True Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Forma de Pagamento."
                Application.DoEvents()

                Dim descricao As String = _repositorioFinanceiro.ObterFormaPagamento(txtFormaPagamento.Text)?.Descricao

                ' An unknown code shows a message box and clears the label, but it doesn't cancel,
                ' so focus moves on with no description.
                If descricao Is Nothing Then
                    MsgBox("Nenhuma forma de pagamento com esse código!", vbInformation, My.Application.Info.Title)
                    Me.lblFormaPagamento.Text = ""
                Else
                    Me.lblFormaPagamento.Text = descricao
                End If
            Else
                Me.lblFormaPagamento.Text = ""
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub
    Private Sub btnFormaPagamento_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFormaPagamento.Click

        Try

            Dim nameForm = Me.Name
            ' The search runs with the "_BaixaMultipla" suffix in frm_Nome. Once Centra_Pesquisa
            ' returns, frm_Nome is set to the literal form name, so later readers don't see the
            ' suffix.
            frm_Nome = String.Format("{0}_BaixaMultipla", Me.Name)
            Call Centra_Pesquisa(frm_PesqForma_Pagamento, "")
            frm_Nome = "frm_Financeiro_Baixa_Titulos"

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_DtRecebimento_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_DtRecebimento.GotFocus

        Try

            ComFocus(txt_DtRecebimento, "Data de Recebimento.")

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub
    Private Sub txt_DtRecebimento_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_DtRecebimento.LostFocus

        Try

            SemFocus(txt_DtRecebimento)

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
    Private Sub txt_DtRecebimento_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtRecebimento.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub
    Private Sub txt_DtRecebimento_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtRecebimento.Validating
        Try

            ' An empty or blank date passes validation. Any other text goes to Format_Data along
            ' with the box, and a False result cancels so focus stays on the date.
            If Trim(txt_DtRecebimento.Text) <> "" Then
                If Format_Data(txt_DtRecebimento, txt_DtRecebimento.Text) = False Then e.Cancel = True
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Moeda_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Moeda.GotFocus

        ComFocus(txt_Moeda, "Código da Moeda.")

    End Sub
    Private Sub txt_Moeda_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Moeda.LostFocus

        SemFocus(txt_Moeda)

    End Sub
    Private Sub txt_Moeda_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txt_Moeda.KeyDown

        Try

            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Moeda_Click(sender, e)
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub
    Private Sub txt_Moeda_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Moeda.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub
    Private Sub txt_Moeda_Validating(sender As Object, e As CancelEventArgs) Handles txt_Moeda.Validating

        Try

            ' Same lookup cycle as the current account, against SEL_FINANCEIRO_MOEDAS, with a
            ' required message for empty or non-numeric codes.
            If txt_Moeda.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Moeda, "Código do Moeda é Obrigatório.")
                lbl_Moeda.Text = ""
                Exit Sub
            End If

            If txt_Moeda.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Moeda.Text) = True Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Moeda."
                Application.DoEvents()

                Dim Ds_Tabela As New ADODB.Recordset
                Dim Ds_Sql As String = Nothing

                With Ds_Tabela
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Ds_Sql = "SELECT DS_MOEDA FROM DBO.SEL_FINANCEIRO_MOEDAS WHERE CD_MOEDA = " & txt_Moeda.Text

                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Ds_Tabela, Ds_Sql)

                    Ds_Sql = String.Empty
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Moeda, "Nenhuma Moeda com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Moeda.Text = .Fields("DS_MOEDA").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Moeda, "")
                    End If

                    .Close()
                    Ds_Tabela = Nothing
                End With

            Else
                lbl_Moeda.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Moeda, "Código da Moeda é Obrigatório.")
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub
    Private Sub btn_Moeda_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Moeda.Click

        Try

            ' Like the history search, this writes the plain form name; the
            ' "frm_Financeiro_Moedas" argument goes to Centra_Pesquisa alongside the search form.
            frm_Nome = Me.Name

            Call Centra_Pesquisa(frm_PesqFinanceiro_Moedas, "frm_Financeiro_Moedas")

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub
    ''' <summary>
    ''' Hides the panel directly as well as unchecking the button, because setting Checked in code
    ''' doesn't run btn_Baixa_Coletiva_Click. The field contents and listaTitulos are left as they
    ''' are.
    ''' </summary>
    Private Sub btn_Cancelar_Baixa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar_Baixa.Click

        btn_Baixa_Coletiva.Checked = False
        gb_BaixaColetiva.Visible = False

    End Sub
    Private Sub txt_NrCheque_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_NrCheque.GotFocus

        Call ComFocus(txt_NrCheque, "Informa o Número do Cheque.")

    End Sub
    Private Sub txt_NrCheque_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrCheque.KeyPress

        ' NumerosD also receives the active control's current text, so its decision for each key
        ' can depend on what is already typed.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))

    End Sub
    Private Sub txt_NrCheque_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_NrCheque.LostFocus

        Call SemFocus(txt_NrCheque)

    End Sub
    Private Sub txt_NrCheque_Validating(sender As Object, e As CancelEventArgs) Handles txt_NrCheque.Validating
        Try

            ' Formata_Campos runs for any other cheque text; this handler never cancels, so the
            ' cheque number can be left as it is.
            If txt_NrCheque.Text = txt_DescCampo Then Exit Sub

            Call Formata_Campos()

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a grid row to listaTitulos, or adds its interest and fine to an entry that already has
    ''' the same code and instalment. Any exception goes to Trata_Erros, so a failing cell value or
    ''' conversion never reaches the caller.
    ''' </summary>
    Public Sub adicionarLancamento(data As Windows.Forms.DataGridViewRow)
        Try


            ' Entries are keyed on CD_LANCAMENTO and NR_PARCELA, as removerLancamento removes them. A
            ' second row with the same pair adds its interest and fine to the existing entry and keeps
            ' that entry's client and received amount. For example, juros 2.50 followed by 1.00 gives 3.50.
            If listaTitulos.Where(Function(p) p.cdLancamento = data.Cells("CD_LANCAMENTO").Value AndAlso p.nrParcela = data.Cells("NR_PARCELA").Value).Count <= 0 Then
                ' A new entry copies its values from the row's cells, with vlRecebido starting at
                ' the open balance VL_SALDO.
                Dim item As New BaixaTitulosPDV
                With item
                    .cdLancamento = data.Cells("CD_LANCAMENTO").Value
                    .cdCliente = data.Cells("CD_CLIENTE").Value
                    .nomeCliente = data.Cells("DS_CLIENTE").Value
                    .nrParcela = data.Cells("NR_PARCELA").Value
                    .vlRecebido = data.Cells("VL_SALDO").Value
                    .vlJuroMensal = data.Cells("VL_JUROS_MENSAL").Value
                    .vlMultaMensal = data.Cells("VL_MULTA_MENSAL").Value
                End With
                listaTitulos.Add(item)
            Else
                ' This cannot return Nothing here, because the count test above has already found
                ' at least one entry with this code and instalment.
                Dim i = listaTitulos.Where(Function(p) p.cdLancamento = data.Cells("CD_LANCAMENTO").Value AndAlso p.nrParcela = data.Cells("NR_PARCELA").Value).FirstOrDefault
                With i
                    i.vlJuroMensal += data.Cells("VL_JUROS_MENSAL").Value
                    i.vlMultaMensal += data.Cells("VL_MULTA_MENSAL").Value
                End With
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Removes the first entry matching the code and instalment; a pair that isn't in the list is
    ''' ignored. adicionarLancamento never adds a second entry for the same pair, so one call drops
    ''' the whole merged entry along with its accumulated interest and fine.
    ''' </summary>
    Public Sub removerLancamento(codL As Integer, nrParcela As Integer)

        Dim item = listaTitulos.Where(Function(p) p.cdLancamento = codL _
                                          AndAlso p.nrParcela = nrParcela).FirstOrDefault
        If Not IsNothing(item) Then
            listaTitulos.Remove(item)
        End If

    End Sub
End Class

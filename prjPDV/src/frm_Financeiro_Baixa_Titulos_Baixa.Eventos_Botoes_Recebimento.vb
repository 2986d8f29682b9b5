' Handles the input events of the form where a financial title is settled (paid or received).
' Toolbar clicks are turned into synthetic keystrokes, so a click and its keyboard shortcut run
' the same handler. The value, cheque, date and currency boxes filter keys as they are typed, show
' help text on focus and check their contents on Validating. The currency code is looked up in the
' database; when the origin label starts with "CR" and that currency needs a cheque, the cheque
' form is opened before the currency is accepted. Shared variables such as frm_Chamou, frm_Nome,
' Codigo_Pesquisado and Linha_Atual are set just before other forms or routines run, because those
' routines take no arguments for them.
Imports System.ComponentModel
Imports ADODB

Partial Public Class frm_Financeiro_Baixa_Titulos_Baixa
    Inherits System.Windows.Forms.Form

#Region "Botoes de Controle"
    ''' <summary>
    ''' Sends the key named by Busca_Descricao_Tecla for Cd_Excluir, wrapped in braces as SendKeys
    ''' expects for named keys, so the same handler as the keyboard shortcut runs. SendKeys targets
    ''' the active window, so this form must still have focus when the click arrives. Any exception
    ''' goes to Trata_Erros, with the current method's name added to the message to show where it
    ''' came from.
    ''' </summary>
    Private Sub btn_Excluir_Click(sender As System.Object, e As System.EventArgs) Handles btn_Excluir.Click
        Try
            Call SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " &
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             Me.Name,
                             Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' frm_Chamou is set before the key is sent, so whatever handles the search key can tell this
    ''' form made the request. Setting it after Send could leave it holding an earlier caller.
    ''' </summary>
    Private Sub btn_Pesquisar_Click(sender As System.Object, e As System.EventArgs) Handles btn_Pesquisar.Click
        Try
            frm_Chamou = Me.Name
            Call SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " &
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             Me.Name,
                             Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Print button: the same keystroke pattern, using Cd_Imprimir.
    ''' </summary>
    Private Sub btn_Imprimir_Click(sender As System.Object, e As System.EventArgs) Handles btn_Imprimir.Click
        Try
            Call SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Imprimir) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " &
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             Me.Name,
                             Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Save button: sends the Cd_Salvar key, so saving by click and by shortcut go through one
    ''' path.
    ''' </summary>
    Private Sub btn_Salvar_Click(sender As System.Object, e As System.EventArgs) Handles btn_Salvar.Click
        Try
            Call SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " &
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             Me.Name,
                             Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Cancel button: sends the Cd_Cancelar key.
    ''' </summary>
    Private Sub btn_Cancelar_Click(sender As System.Object, e As System.EventArgs) Handles btn_Cancelar.Click
        Try
            Call SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " &
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             Me.Name,
                             Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Help button: sends the Cd_Ajuda key.
    ''' </summary>
    Private Sub btn_Ajuda_Click(sender As System.Object, e As System.EventArgs) Handles btn_Ajuda.Click
        Try
            Call SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " &
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             Me.Name,
                             Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Information button: sends the key for Cd_InfoTab.
    ''' </summary>
    Private Sub btn_Informacao_Click(sender As System.Object, e As System.EventArgs) Handles btn_Informacao.Click
        Try
            Call SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " &
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             Me.Name,
                             Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Exit button: sends the Cd_Sair key, so closing follows the same path as the shortcut.
    ''' </summary>
    Private Sub btn_Sair_Click(sender As System.Object, e As System.EventArgs) Handles btn_Sair.Click
        Try
            Call SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " &
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             Me.Name,
                             Nothing)
        End Try
    End Sub

#End Region

#Region "Campos de Pesquisa"
    ''' <summary>
    ''' On focus, ComFocus receives the box and the help text to display. The value boxes all pass 0
    ''' here and 1 to SemFocus when focus is lost.
    ''' </summary>
    Private Sub txt_VlJuros_GotFocus(sender As Object, e As EventArgs) Handles txt_VlJuros.GotFocus
        Call ComFocus(Me.txt_VlJuros, "Valor do Juro.", 0)
    End Sub

    Private Sub txt_VlJuros_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlJuros.KeyPress
        ' The typed character is replaced by Chr of whatever code NumerosD returns. NumerosD also
        ' receives the text already in the active control, which is this box while it has focus,
        ' so the filter can take what was typed earlier into account.
        e.KeyChar = Chr(NumerosD(Asc(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlJuros_LostFocus(sender As Object, e As EventArgs) Handles txt_VlJuros.LostFocus
        Call SemFocus(Me.txt_VlJuros, 1)
    End Sub

    Private Sub txt_VlJuros_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlJuros.Validating
        Try
            ' If the text equals txt_DescCampo, no formatting is done. Otherwise Formata_Campos
            ' runs with no arguments, the same call used by every value box.
            If Me.txt_VlJuros.Text = txt_DescCampo Then
                Exit Sub
            End If

            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " &
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             Me.Name,
                             Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The cheque number box uses the same focus, key filter and validation pattern as the value
    ''' boxes.
    ''' </summary>
    Private Sub txt_NrCheque_GotFocus(sender As Object, e As EventArgs) Handles txt_NrCheque.GotFocus
        Call ComFocus(Me.txt_NrCheque, "Informa o Número do Cheque.", 0)
    End Sub

    Private Sub txt_NrCheque_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrCheque.KeyPress
        e.KeyChar = Chr(NumerosD(Asc(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_NrCheque_LostFocus(sender As Object, e As EventArgs) Handles txt_NrCheque.LostFocus
        Call SemFocus(Me.txt_NrCheque, 1)
    End Sub

    Private Sub txt_NrCheque_Validating(sender As Object, e As CancelEventArgs) Handles txt_NrCheque.Validating
        Try
            ' The cheque number's Validating formats fields but never cancels, so focus can always
            ' leave this box.
            If Me.txt_NrCheque.Text = txt_DescCampo Then
                Exit Sub
            End If

            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " &
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             Me.Name,
                             Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The received value box is the only value box that also marks a value as invalid.
    ''' </summary>
    Private Sub txt_VlRecebido_GotFocus(sender As Object, e As EventArgs) Handles txt_VlRecebido.GotFocus
        Call ComFocus(Me.txt_VlRecebido, "Valor do Recebimento/Pagamento.", 0)
    End Sub

    Private Sub txt_VlRecebido_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlRecebido.KeyPress
        e.KeyChar = Chr(NumerosD(Asc(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlRecebido_LostFocus(sender As Object, e As EventArgs) Handles txt_VlRecebido.LostFocus
        Call SemFocus(Me.txt_VlRecebido, 1)
    End Sub

    Private Sub txt_VlRecebido_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlRecebido.Validating
        Try
            If Me.txt_VlRecebido.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' CDbl converts using the current culture, so "0,00" gives 0 and shows the error,
            ' while "10,50" gives 10.5 and clears it (an empty message). Text CDbl cannot convert
            ' throws, and the error goes to Trata_Erros with Formata_Campos skipped. e.Cancel is
            ' never set here, so focus can leave even when the value is marked invalid.
            If CDbl(txt_VlRecebido.Text) > 0 Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlRecebido, "")
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider,
                                   txt_VlRecebido,
                                   "Valor Informado é Inválido.")
            End If

            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " &
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             Me.Name,
                             Nothing)
        End Try
    End Sub

    Private Sub txt_VlVariacao_GotFocus(sender As Object, e As EventArgs) Handles txt_VlVariacao.GotFocus
        Call ComFocus(Me.txt_VlVariacao, "Valor da Variação.", 0)
    End Sub

    Private Sub txt_VlVariacao_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_VlVariacao.KeyDown
        ' Enter in the variation box asks for confirmation before posting. vbDefaultButton2 makes
        ' No the default, so a second stray Enter does not confirm. Only Yes calls Gravar(0).
        If e.KeyCode = Keys.Enter Then
            If MsgBox("Confirma Lançamento?",
                      vbQuestion + vbYesNo + vbDefaultButton2,
                      My.Application.Info.Title) = vbYes Then
                Call Gravar(0)
            End If
        End If
    End Sub

    Private Sub txt_VlVariacao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlVariacao.KeyPress
        ' The same NumerosD filter as the other value boxes, given the box's current text.
        e.KeyChar = Chr(NumerosD(Asc(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlVariacao_LostFocus(sender As Object, e As EventArgs) Handles txt_VlVariacao.LostFocus
        Call SemFocus(Me.txt_VlVariacao, 1)
    End Sub

    Private Sub txt_VlVariacao_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlVariacao.Validating
        Try
            ' Validating works the same way as in the interest and discount boxes.
            If Me.txt_VlVariacao.Text = txt_DescCampo Then
                Exit Sub
            End If

            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " &
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             Me.Name,
                             Nothing)
        End Try
    End Sub

    Private Sub txt_VlDesconto_GotFocus(sender As Object, e As EventArgs) Handles txt_VlDesconto.GotFocus
        ' The discount box follows the same focus, filter and formatting pattern.
        Call ComFocus(Me.txt_VlDesconto, "Valor do Desconto.", 0)
    End Sub

    Private Sub txt_VlDesconto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlDesconto.KeyPress
        e.KeyChar = Chr(NumerosD(Asc(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlDesconto_LostFocus(sender As Object, e As EventArgs) Handles txt_VlDesconto.LostFocus
        Call SemFocus(Me.txt_VlDesconto, 1)
    End Sub

    Private Sub txt_VlDesconto_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlDesconto.Validating
        Try
            If Me.txt_VlDesconto.Text = txt_DescCampo Then
                Exit Sub
            End If

            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " &
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             Me.Name,
                             Nothing)
        End Try
    End Sub

    Private Sub txt_DtRecebimento_GotFocus(sender As Object, e As EventArgs) Handles txt_DtRecebimento.GotFocus
        Call ComFocus(Me.txt_DtRecebimento, "Data de Recebimento.", 0)
    End Sub

    Private Sub txt_DtRecebimento_LostFocus(sender As Object, e As EventArgs) Handles txt_DtRecebimento.LostFocus
        Call SemFocus(Me.txt_DtRecebimento, 1)
    End Sub

    Private Sub txt_DtRecebimento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtRecebimento.KeyPress
        ' The date box uses Numeros, which, unlike NumerosD, does not receive the current text.
        e.KeyChar = Chr(Numeros(Asc(e.KeyChar)))
    End Sub

    Private Sub txt_DtRecebimento_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtRecebimento.Validating
        Try
            ' A blank date passes without any check, so the field can be left empty.
            If Trim(txt_DtRecebimento.Text) = "" Then
                Exit Sub
            End If

            ' The result of Format_Data is converted with CBool. False sets e.Cancel, which keeps
            ' focus in the date box until it holds a value Format_Data accepts.
            If Not CBool(Format_Data(txt_DtRecebimento, txt_DtRecebimento.Text)) Then
                e.Cancel = True
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " &
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             Me.Name,
                             Nothing)
        End Try
    End Sub

    Private Sub txt_Moeda_GotFocus(sender As Object, e As EventArgs) Handles txt_Moeda.GotFocus
        Call ComFocus(Me.txt_Moeda, "Código da Moeda.", 0)
    End Sub

    Private Sub txt_Moeda_LostFocus(sender As Object, e As EventArgs) Handles txt_Moeda.LostFocus
        Call SemFocus(Me.txt_Moeda, 1)
    End Sub

    Private Sub txt_Moeda_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Moeda.KeyDown
        Try
            ' The lookup key Cd_Campo_Pesq opens the same currency search as the button next to
            ' the box.
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Moeda_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " &
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             Me.Name,
                             Nothing)
        End Try
    End Sub

    Private Sub txt_Moeda_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Moeda.KeyPress
        ' Only characters that pass Numeros reach the box, which supports the IsNumeric test in
        ' Validating.
        e.KeyChar = Chr(Numeros(Asc(e.KeyChar)))
    End Sub

    Private Sub txt_Moeda_Validating(sender As Object, e As CancelEventArgs) Handles txt_Moeda.Validating
        Try
            Dim sFld_Descricao As String
            Dim sSql As String
            Dim TMOEDA As Recordset

            ' An empty code shows the mandatory-field error and clears the description. The event
            ' is not cancelled, so the user can still move to another field.
            If Me.txt_Moeda.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider,
                                   txt_Moeda,
                                   "Código do Moeda é Obrigatório.")
                lbl_Moeda.Text = ""
                Exit Sub
            End If

            ' Text equal to txt_DescCampo is left as it is, with no lookup.
            If Me.txt_Moeda.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Moeda.Text) Then
                ' The status text is set and DoEvents is called so the status bar repaints before
                ' the database query blocks the UI thread.
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Moeda."

                System.Windows.Forms.Application.DoEvents()

                TMOEDA = New ADODB.Recordset
                With TMOEDA
                    .ActiveConnection = CnBanco
                    ' A client-side cursor is used because ADO only reports an accurate
                    ' RecordCount with one, and the tests below depend on that count.
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' The query is only built when the code is numeric, and the code is appended
                ' directly to the WHERE clause.
                sSql = "SELECT " &
                       "DS_MOEDA, " &
                       "X_CHEQUE " &
                       "FROM DBO.SEL_FINANCEIRO_MOEDAS " &
                       "WHERE CD_MOEDA = " & txt_Moeda.Text

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                     Me.Name,
                                     TMOEDA,
                                     sSql)
                sSql = ""

                ' An unknown code shows the error and cancels validation, so focus stays in the
                ' currency box.
                If TMOEDA.RecordCount = 0 Then
                    Call Provider_Erro(frm_Principal.ErrorProvider,
                                       txt_Moeda,
                                       "Nenhum Registro com este Código.")

                    e.Cancel = True
                Else
                    ' A matching row fills the description label from DS_MOEDA and clears any
                    ' earlier error on the box.
                    lbl_Moeda.Text = TMOEDA.Fields("DS_MOEDA").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Moeda, "")

                    ' The first two characters of lab_Origem choose the rule. A cheque is demanded
                    ' only when they are "CR", no cheque number has been typed, and the currency's
                    ' X_CHEQUE flag is true.
                    sFld_Descricao = Mid(lab_Origem.Text, 1, 2)

                    If sFld_Descricao = "CR" AndAlso
                       Trim(txt_NrCheque.Text) = "" AndAlso
                       TMOEDA.Fields("X_CHEQUE").Value = True Then
                        MsgBox("Para o Tipo de Moeda deve ser Cadastrado o Cheque Referente a Baixa Atual!",
                               vbExclamation + vbOKOnly,
                               My.Application.Info.Title)

                        ' frm_Nome is set before the cheque form opens, so that form can tell
                        ' which screen opened it. The form is shown through CentraMDIFilho_Modal.
                        frm_Nome = Me.Name
                        Call CentraMDIFilho_Modal(frm_Financeiro_Cheques_Recebidos, 0)

                        ' When the cheque form closes, txt_NrCheque is checked again. If no cheque
                        ' number was entered while it was open, the currency code and description
                        ' are cleared and the error is shown. Validation is still not cancelled.
                        If Trim(txt_NrCheque.Text) = "" Then
                            txt_Moeda.Text = ""
                            lbl_Moeda.Text = ""

                            Call Provider_Erro(frm_Principal.ErrorProvider,
                                               txt_Moeda,
                                               "Deve se Cadastrado o Cheque Referente a Baixa Atual.")
                        End If
                    End If
                End If

                ' The recordset is closed after both the found and not-found cases, before the
                ' reference is released.
                TMOEDA.Close()

                TMOEDA = Nothing
            Else
                ' Non-numeric text clears the description and shows the mandatory-code error
                ' without a lookup.
                lbl_Moeda.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider,
                                   txt_Moeda,
                                   "Código da Moeda é Obrigatório.")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " &
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             Me.Name,
                             Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the currency search and, after it returns, applies the same cheque rule as Validating
    ''' to whatever code is now in the box. It reads X_CHEQUE through Busca_Campo_Tabela on
    ''' TBL_FINANCEIRO_MOEDAS instead of using the view that Validating queries.
    ''' </summary>
    Private Sub btn_Moeda_Click(sender As Object, e As EventArgs) Handles btn_Moeda.Click
        Try
            Dim sFld_Descricao As String

            ' frm_Nome identifies this form to the search screen before it opens.
            frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqFinanceiro_Moedas, "frm_Financeiro_Moedas")

            ' The check runs only if the box holds a number after the search, for example when a
            ' currency was picked.
            If IsNumeric(txt_Moeda.Text) Then
                sFld_Descricao = Mid(lab_Origem.Text, 1, 2)

                If sFld_Descricao = "CR" Then
                    frm_Principal.st_Status.Text = "Aguarde... Verificando Tipo de Moeda."
                    System.Windows.Forms.Application.DoEvents()

                    ' CBool turns the X_CHEQUE value into a Boolean. The message and the cheque
                    ' form follow only when that flag is true and txt_NrCheque is blank.
                    If CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                Me.Name,
                                                "X_CHEQUE",
                                                "TBL_FINANCEIRO_MOEDAS",
                                                "CD_MOEDA = " & txt_Moeda.Text,
                                                "",
                                                "",
                                                False)) AndAlso
                        Trim(txt_NrCheque.Text) = "" Then
                        MsgBox("Para o Tipo de Moeda deve ser Cadastrado o Cheque Referente a Baixa Atual!",
                               vbExclamation + vbOKOnly,
                               My.Application.Info.Title)

                        frm_Nome = Me.Name
                        ' Here the cheque form is opened with Centra_Detalhamento, while the
                        ' Validating path uses CentraMDIFilho_Modal.
                        Call Centra_Detalhamento(frm_Financeiro_Cheques_Recebidos, 0)

                        ' As in Validating, if the cheque number is still blank, the currency code
                        ' and description are cleared and the error is shown.
                        If Trim(txt_NrCheque.Text) = "" Then
                            txt_Moeda.Text = ""
                            lbl_Moeda.Text = ""

                            Call Provider_Erro(frm_Principal.ErrorProvider,
                                               txt_Moeda,
                                               "Deve se Cadastrado o Cheque Referente a Baixa Atual.")
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " &
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             Me.Name,
                             Nothing)
        End Try
    End Sub

#End Region

#Region "Grid Detalhamento"

    ''' <summary>
    ''' RowCount is checked first, because an empty grid has no CurrentRow whose cells could be
    ''' read.
    ''' </summary>
    Private Sub dgv_Detalhamento_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Detalhamento.DoubleClick
        Try
            If dgv_Detalhamento.RowCount > 0 Then
                ' The item code and row index are stored in shared variables before Localizar is
                ' called. Localizar takes no arguments, so this order is required.
                Codigo_Pesquisado = dgv_Detalhamento.CurrentRow.Cells("CD_ITEM").Value
                Linha_Atual = dgv_Detalhamento.CurrentRow.Index()

                Call Localizar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " &
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             Me.Name,
                             Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Fills txt_Conta_CTB and lbl_Conta_CTB in one of two ways. When
    ''' Verifica_Empresa_Gera_Conta_Ctb_Automatica is true, the chart of accounts is searched by
    ''' document number. Otherwise the accounting accounts recorded for the entity are read. In both
    ''' cases only a "CR" origin leads to values being filled.
    ''' </summary>
    Private Sub Busca_Conta_Contabil()
        Try
            Dim sSql As String
            Dim TConta_Contabil As Recordset
            Dim TEntidade_Contabil As Recordset

            sSql = ""

            If Verifica_Empresa_Gera_Conta_Ctb_Automatica() Then
                TConta_Contabil = New ADODB.Recordset
                With TConta_Contabil
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' Only the "CR" origin builds a query. The first 10 characters of ed_CNPJCPF are
                ' matched anywhere in NR_CPFCNPJ, with single quotes doubled. For example,
                ' "11222333000144" becomes LIKE '%1122233300%'. The query also restricts to
                ' X_ATRIBUTO=1 and the current Codigo_Empresa.
                Select Case Mid(lab_Origem.Text, 1, 2)
                    Case "CR"
                        sSql = "SELECT " &
                               "CD_CONTA, " &
                               "DS_CONTA " &
                               "FROM DBO.TBL_CONTABIL_PLANO_CONTAS " &
                               "WHERE (NR_CPFCNPJ Like '%" & Replace(Mid(ed_CNPJCPF.Text, 1, 10), "'", "''") & "%') AND " &
                               "(X_ATRIBUTO=1) AND " &
                               "(CD_EMPRESA = " & Codigo_Empresa & ")"
                End Select

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                     Me.Name,
                                     TConta_Contabil,
                                     sSql)

                sSql = ""

                ' When several accounts match, the first row returned is used. When none match,
                ' the existing contents of the account fields stay unchanged.
                If TConta_Contabil.RecordCount > 0 Then
                    Me.txt_Conta_CTB.Text = TConta_Contabil.Fields("CD_CONTA").Value
                    Me.lbl_Conta_CTB.Text = TConta_Contabil.Fields("DS_CONTA").Value
                End If

                TConta_Contabil.Close()

                TConta_Contabil = Nothing
            Else
                ' The entity lookup runs only when ed_Entidade holds a number, since the value is
                ' appended directly to the query.
                If IsNumeric(ed_Entidade.Text) Then
                    TEntidade_Contabil = New ADODB.Recordset
                    With TEntidade_Contabil
                        .ActiveConnection = CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient
                    End With

                    sSql = "SELECT * FROM DBO.SEL_ENTIDADES_CONTA_CONTABEIS " &
                           "WHERE (CD_ENTIDADE = " & Me.ed_Entidade.Text & ")"

                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                         Me.Name,
                                         TEntidade_Contabil,
                                         sSql)

                    sSql = ""

                    ' An entity with no row in the view leaves the fields unchanged without any
                    ' message.
                    If TEntidade_Contabil.RecordCount > 0 Then
                        Select Case Mid(lab_Origem.Text, 1, 2)
                            Case "CR"
                                ' The customer account is copied only when CD_CONTA_CTB_CLI is
                                ' numeric. Any other value, such as a null, shows a warning asking
                                ' the user to check the entity's registration.
                                If IsNumeric(TEntidade_Contabil.Fields("CD_CONTA_CTB_CLI").Value) Then
                                    Me.txt_Conta_CTB.Text = TEntidade_Contabil.Fields("CD_CONTA_CTB_CLI").Value
                                    Me.lbl_Conta_CTB.Text = TEntidade_Contabil.Fields("DS_CONTA_CTB_CLI").Value
                                Else
                                    MsgBox("Conta Contábil da Entidade não Localizada." & vbNewLine &
                                           "Verifique o Cadastro da Entidade!",
                                           vbExclamation + vbOKOnly,
                                           My.Application.Info.Title)
                                End If
                        End Select
                    End If

                    TEntidade_Contabil.Close()

                    TEntidade_Contabil = Nothing
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " &
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             Me.Name,
                             Nothing)
        End Try
    End Sub

#End Region

#Region "Botoes"

    Private Sub btn_Custos_Click(sender As Object, e As EventArgs) Handles btn_Custos.Click
        ' frm_Chamou is set before the cost breakdown form opens, so that form knows which screen
        ' called it.
        frm_Chamou = Me.Name
        Call Centra_Detalhamento(frm_Custos_Desdobramentos, 0)
    End Sub

    Private Sub btn_Recibo_Click(sender As Object, e As EventArgs) Handles btn_Recibo.Click
        ' The receipt form opens only when lbl_ID holds a number. It is shown without maximizing,
        ' using mode 2.
        If IsNumeric(lbl_ID.Text) Then
            Call Centra_Detalhamento_Sem_Maximizar(frm_Financeiro_Baixa_Titulos_Baixa_Documento_Nao_Fiscal, 2)
        End If
    End Sub

#End Region

#Region "Forma de Pagamento"

    Private Sub txt_FrPagto_GotFocus(sender As Object, e As EventArgs) Handles txt_FrPagto.GotFocus
        ' Unlike the value boxes, the payment method box passes 1 to ComFocus.
        Call ComFocus(txt_FrPagto, "Código da Forma de Pagamento.", 1)
    End Sub

    Private Sub txt_FrPagto_LostFocus(sender As Object, e As EventArgs) Handles txt_FrPagto.LostFocus
        Call SemFocus(txt_FrPagto, 1)
    End Sub

    Private Sub txt_FrPagto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_FrPagto.KeyDown
        Try
            ' The lookup key runs the same routine as the payment method search button.
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_FrPagto_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " &
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             Me.Name,
                             Nothing)
        End Try
    End Sub

    Private Sub txt_FrPagto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_FrPagto.KeyPress
        ' The payment method code accepts only characters that pass the Numeros filter.
        e.KeyChar = Chr(Numeros(Asc(e.KeyChar)))
    End Sub

#End Region

End Class

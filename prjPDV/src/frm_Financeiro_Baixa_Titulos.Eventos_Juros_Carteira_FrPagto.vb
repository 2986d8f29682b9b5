' Event handlers and a lookup for the title settlement form: the group, wallet and payment-method
' code boxes, the interest base date, the interest, fine and tolerance-day fields, and the booklet
' barcode box. The code boxes share one cycle: GotFocus and LostFocus go through
' Procedures.ComFocus and SemFocus, KeyPress filters each typed character, and the search key set
' in Cd_Campo_Pesq opens the matching search form. Validating then looks up the typed code through
' a client-side ADODB recordset on CnBanco and shows its description or an error.
' Busca_Conta_Contabil returns an entity's accounting account, and which query it uses depends on
' the title tab currently selected.
Imports ADODB
Partial Public Class frm_Financeiro_Baixa_Titulos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the accounting account for Cd_Entidade, using the selected tab to choose between the
    ''' receivable and payable account. When Verifica_Empresa_Gera_Conta_Ctb_Automatica is True, the
    ''' account is matched by the entity's CPF/CNPJ in the chart of accounts. Otherwise it is read
    ''' from SEL_ENTIDADES_CONTA_CONTABEIS. If nothing matches or an error is caught, execution
    ''' reaches End Function without a Return, so VB gives the Long default of 0.
    ''' </summary>
    Private Function Busca_Conta_Contabil(ByVal Cd_Entidade As Long) As Long
        Try

            Dim StrSql As String = ""

            '07/10/2021 - Campo Usado para buscar empresas que controlam a geração automática da conta contábil
            If Funcoes.Verifica_Empresa_Gera_Conta_Ctb_Automatica() = True Then

                Dim Rst As New ADODB.Recordset
                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' Only the "Contas a Receber" and "Contas a Pagar" tab captions build a query
                    ' here. The two queries differ only in X_ATRIBUTO, which is 1 for receivables
                    ' and 2 for payables.
                    Select Case tab_Titulos.SelectedTab.Text
                        Case "Contas a Receber"
                            ' Mid(...,1,10) keeps the first 10 characters of the entity's stored
                            ' CPF/CNPJ, and the LIKE wraps them in %. For example,
                            ' "12.345.678/0001-99" becomes "12.345.678", which gives LIKE
                            ' '%12.345.678%'. Any account whose document contains that prefix
                            ' matches, and the company filter narrows the result to
                            ' Codigo_Empresa.
                            StrSql = "SELECT CD_CONTA, DS_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE (NR_CPFCNPJ Like '%" & Mid(Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CPFCNPJ", "TBL_ENTIDADES", "(CD_ENTIDADE = " & Cd_Entidade & ")", "", "", False), 1, 10) & "%') AND (X_ATRIBUTO=1) AND (CD_EMPRESA = " & Codigo_Empresa & ")"

                        Case "Contas a Pagar"
                            StrSql = "SELECT CD_CONTA, DS_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE (NR_CPFCNPJ Like '%" & Mid(Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CPFCNPJ", "TBL_ENTIDADES", "(CD_ENTIDADE = " & Cd_Entidade & ")", "", "", False), 1, 10) & "%') AND (X_ATRIBUTO=2) AND (CD_EMPRESA = " & Codigo_Empresa & ")"

                    End Select

                    Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst, StrSql)
                    StrSql = String.Empty

                    ' When several accounts match, only the first row's CD_CONTA is returned. The
                    ' recordset is closed before returning, because the Return leaves the With
                    ' block early.
                    If .RecordCount > 0 Then
                        Dim Cd_Conta As Long = .Fields("CD_CONTA").Value
                        .Close()
                        Return Cd_Conta

                    Else
                        .Close()
                    End If

                    Rst = Nothing
                End With

            Else

                Dim Rst As New ADODB.Recordset
                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    StrSql = "SELECT * FROM DBO.SEL_ENTIDADES_CONTA_CONTABEIS WHERE (CD_ENTIDADE = " & Cd_Entidade & ")"
                    Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst, StrSql)
                    StrSql = String.Empty

                    If .RecordCount > 0 Then

                        ' The view row carries both a client account and a supplier account, and
                        ' the tab caption picks which field to return. With any other caption, the
                        ' Select falls through to the Close below, and the function returns 0.
                        Select Case tab_Titulos.SelectedTab.Text
                            Case "Contas a Receber"
                                Dim Cd_Conta_Cli As Long = .Fields("CD_CONTA_CTB_CLI").Value
                                .Close()
                                Return Cd_Conta_Cli

                            Case "Contas a Pagar"
                                Dim Cd_Conta_For As Long = .Fields("CD_CONTA_CTB_FOR").Value
                                .Close()
                                Return Cd_Conta_For

                        End Select

                    End If

                    .Close()
                    Rst = Nothing
                End With

            End If

        Catch ex As Exception
            ' The error goes to Trata_Erros, together with this method's name from reflection. No
            ' value is returned after that, so callers receive 0.
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Only the receivables caption changes any state: it enables the grouped receivables button,
    ''' the situation button and the group filter controls, and it disables the cheque and grouped
    ''' payables buttons. Clicking any other tab leaves the enabled states as the last receivables
    ''' click set them.
    ''' </summary>
    Private Sub tab_Titulos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tab_Titulos.Click

        Select Case tab_Titulos.SelectedTab.Text
            Case "Contas a Receber"
                btn_Gerar_Cheques.Enabled = False
                btn_Gerar_Cheques_Unico.Enabled = False
                btn_GeraCP_Agrupado.Enabled = False
                btn_GeraCR_Agrupado.Enabled = True
                btn_SituacaoTitulos.Enabled = True

                txt_Grupo.Enabled = True
                lbl_Grupo.Enabled = True
                lab_Grupo.Enabled = True
                btn_Grupo.Enabled = True
        End Select

    End Sub

    Private Sub txt_Grupo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Grupo.GotFocus
        Procedures.ComFocus(txt_Grupo, "Código do Grupo de Entidades.", 1)
    End Sub

    Private Sub txt_Grupo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Grupo.KeyDown
        Try
            ' Pressing the key held in Cd_Campo_Pesq opens the group search exactly as the button
            ' does, passing the key event arguments through as EventArgs.
            If e.KeyCode = Cd_Campo_Pesq Then btn_Grupo_Click(sender, e)
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Grupo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Grupo.KeyPress
        ' Funcoes.Letras returns the character that replaces each typed key, so it decides what
        ' can be entered in the group box.
        e.KeyChar = Funcoes.Letras(e.KeyChar)
    End Sub

    Private Sub txt_Grupo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Grupo.LostFocus
        Procedures.SemFocus(txt_Grupo, 1)
    End Sub

    ''' <summary>
    ''' Looks up the typed group code and puts its description in lbl_Grupo. When the code is not
    ''' found, the error provider is set and e.Cancel keeps focus in the box. Text that is not
    ''' numeric, including an empty box, clears the label and the error and is accepted.
    ''' </summary>
    Private Sub txt_Grupo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Grupo.Validating
        Try
            ' When the box holds the same text as txt_DescCampo, validation is skipped entirely.
            If txt_Grupo.Text = txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Grupo.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Grupo Entidades."
                ' DoEvents lets the status bar text repaint before the query blocks the UI thread.
                ' The status text is not reset afterwards in this handler.
                Application.DoEvents()

                Dim Rst As New ADODB.Recordset
                Dim StrSql As String
                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' The code is concatenated directly into the WHERE clause. The IsNumeric check
                    ' above is the only thing that keeps this text numeric.
                    StrSql = "SELECT CD_GRUPO, DS_GRUPO FROM DBO.TBL_ENTIDADES_GRUPO WHERE CD_GRUPO = " & txt_Grupo.Text
                    Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst, StrSql)
                    StrSql = String.Empty

                    If .RecordCount = 0 Then
                        Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Grupo, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Grupo.Text = .Fields("DS_GRUPO").Value
                        Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Grupo, "")
                    End If

                    .Close()
                    Rst = Nothing
                End With

            Else
                lbl_Grupo.Text = ""
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Grupo, "")
                Exit Sub

            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Grupo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Grupo.Click
        Try
            ' frm_Nome is set to this form's name before Centra_Pesquisa opens the group search
            ' form, so the shared value is already in place when that form loads.
            frm_Nome = Me.Name
            Procedures.Centra_Pesquisa(frm_PesqEntidades_Grupos, "")
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtBase_Juros_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtBase_Juros.GotFocus
        Procedures.ComFocus(txt_DtBase_Juros, "Data Inicial.", 0)
    End Sub

    Private Sub txt_DtBase_Juros_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtBase_Juros.LostFocus
        Procedures.SemFocus(txt_DtBase_Juros, 1)
    End Sub

    Private Sub txt_DtBase_Juros_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtBase_Juros.KeyPress
        ' Each key code goes through Funcoes.Numeros, and the character it returns replaces the
        ' typed one.
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' A non-blank date must pass Funcoes.Format_Data, which receives the box itself as well as its
    ''' text; a False result cancels and keeps focus here. A blank box is accepted and filled with
    ''' the server's date from Busca_DataHora_Servidor(1), so this field never stays empty after
    ''' validation.
    ''' </summary>
    Private Sub txt_DtBase_Juros_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtBase_Juros.Validating
        Try

            If Trim(txt_DtBase_Juros.Text) <> "" Then
                If Funcoes.Format_Data(txt_DtBase_Juros, txt_DtBase_Juros.Text) = False Then
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                txt_DtBase_Juros.Text = Funcoes.Busca_DataHora_Servidor(1)
            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_PrJuros_Mensal_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_PrJuros_Mensal.GotFocus
        Procedures.ComFocus(txt_PrJuros_Mensal, "Percentual de Juros Mensal.", 0)
    End Sub

    Private Sub txt_PrJuros_Mensal_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_PrJuros_Mensal.LostFocus
        Procedures.SemFocus(txt_PrJuros_Mensal, 1)
    End Sub

    Private Sub txt_PrJuros_Mensal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_PrJuros_Mensal.KeyPress
        ' NumerosD receives both the key code and the current text of the focused box, so whether
        ' a key is accepted can depend on what is already typed. Me.ActiveControl is this box
        ' while its KeyPress runs.
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    ''' <summary>
    ''' Unless the box holds the txt_DescCampo text, leaving the interest field reruns
    ''' Formata_Campos. This handler never cancels, so focus can always leave.
    ''' </summary>
    Private Sub txt_PrJuros_Mensal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_PrJuros_Mensal.Validating
        Try
            If txt_PrJuros_Mensal.Text = txt_DescCampo Then Exit Sub

            Formata_Campos()

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_PrMulta_Mensal_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_PrMulta_Mensal.GotFocus
        Procedures.ComFocus(txt_PrMulta_Mensal, "Percentual de Multa Mensal.", 0)
    End Sub

    Private Sub txt_PrMulta_Mensal_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_PrMulta_Mensal.LostFocus
        Procedures.SemFocus(txt_PrMulta_Mensal, 1)
    End Sub

    Private Sub txt_PrMulta_Mensal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_PrMulta_Mensal.KeyPress
        ' This uses the same filter as the interest percentage, with the current text of the
        ' focused box passed in.
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_PrMulta_Mensal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_PrMulta_Mensal.Validating
        Try
            ' Like the interest field, leaving the fine field reruns Formata_Campos, unless the
            ' box matches txt_DescCampo.
            If txt_PrMulta_Mensal.Text = txt_DescCampo Then Exit Sub

            Formata_Campos()

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_NrDias_Tolerancia_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrDias_Tolerancia.GotFocus
        Procedures.ComFocus(txt_NrDias_Tolerancia, "Dias de Tolerância após o Vencimento.", 0)
    End Sub

    Private Sub txt_NrDias_Tolerancia_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrDias_Tolerancia.LostFocus
        Procedures.SemFocus(txt_NrDias_Tolerancia, 1)
    End Sub

    ''' <summary>
    ''' The tolerance-days box has only a digit filter and no Validating handler, so any text that
    ''' passes Numeros is accepted as typed.
    ''' </summary>
    Private Sub txt_NrDias_Tolerancia_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrDias_Tolerancia.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Carteira_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Carteira.GotFocus
        Procedures.ComFocus(txt_Carteira, "Código da Carteira.", 1)
    End Sub

    Private Sub txt_Carteira_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Carteira.LostFocus
        Procedures.SemFocus(txt_Carteira, 1)
    End Sub

    Private Sub txt_Carteira_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Carteira.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Carteira_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Carteira.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Carteira_Click(sender, e)
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' This follows the same lookup pattern as the group box, against TBL_FINANCEIRO_CARTEIRA. A
    ''' numeric code with no match sets the error provider and cancels. A match fills lbl_Carteira.
    ''' Non-numeric or empty text clears the label and is accepted.
    ''' </summary>
    Private Sub txt_Carteira_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Carteira.Validating
        Try
            If txt_Carteira.Text = txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Carteira.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Carteira."
                Application.DoEvents()

                Dim Rst As New ADODB.Recordset
                Dim StrSql As String
                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    StrSql = "SELECT DS_CARTEIRA FROM DBO.TBL_FINANCEIRO_CARTEIRA WHERE CD_CARTEIRA = " & txt_Carteira.Text
                    Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst, StrSql)
                    StrSql = String.Empty

                    If .RecordCount = 0 Then
                        Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Nenhuma Carteira com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Carteira.Text = .Fields("DS_CARTEIRA").Value
                        Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "")
                    End If

                    .Close()
                    Rst = Nothing
                End With

            Else
                lbl_Carteira.Text = ""
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "")
                Exit Sub

            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Cod_Barras_Carne_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cod_Barras_Carne.GotFocus
        Procedures.ComFocus(txt_Cod_Barras_Carne, "Código de Barras do Carnê.", 0)
    End Sub

    Private Sub txt_Cod_Barras_Carne_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cod_Barras_Carne.LostFocus
        Procedures.SemFocus(txt_Cod_Barras_Carne, 1)
    End Sub

    ''' <summary>
    ''' The ";" character passes through untouched, because it separates codes. Every other key goes
    ''' through Funcoes.Numeros.
    ''' </summary>
    Private Sub txt_Cod_Barras_Carne_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Cod_Barras_Carne.KeyPress
        If e.KeyChar <> ";" Then e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Cod_Barras_Carne_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Cod_Barras_Carne.KeyDown
        ' Enter appends ";" after the current code, so a scanner that sends digits followed by
        ' Enter builds up a list. For example, two scans of 123 and 456 give "123;456;".
        If e.KeyCode = Keys.Enter Then txt_Cod_Barras_Carne.Text = txt_Cod_Barras_Carne.Text & ";"
    End Sub

    ''' <summary>
    ''' After each non-blank entry, Contas_AReceber runs with the barcode text. Focus is then forced
    ''' back into the box, and SendKeys sends End to put the caret after the last separator, so the
    ''' next scan is appended instead of replacing the text.
    ''' </summary>
    Private Sub txt_Cod_Barras_Carne_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Cod_Barras_Carne.Validating
        Try
            If txt_Cod_Barras_Carne.Text = txt_DescCampo Then Exit Sub

            If Trim(txt_Cod_Barras_Carne.Text) <> "" Then
                Contas_AReceber()
                txt_Cod_Barras_Carne.Focus()
                SendKeys.Send("{END}")
            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the form name first, as in the group search, then opens the wallet search through
    ''' Centra_Pesquisa with "frm_Carteira" as its second argument.
    ''' </summary>
    Private Sub btn_Carteira_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Carteira.Click
        Try
            frm_Nome = Me.Name
            Procedures.Centra_Pesquisa(frm_PesqCarteira, "frm_Carteira")
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_FrPagto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_FrPagto.GotFocus
        Procedures.ComFocus(txt_FrPagto, "Código da Forma de Pagamento.", 1)
    End Sub

    Private Sub txt_FrPagto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_FrPagto.LostFocus
        Procedures.SemFocus(txt_FrPagto, 1)
    End Sub

    Private Sub txt_FrPagto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_FrPagto.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_FrPagto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_FrPagto.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_FrPagto_Click(sender, e)
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' This is the same lookup as for the wallet, against TBL_FINANCEIRO_FORMAS_PAGAMENTO. An
    ''' unknown numeric code cancels with an error, a known code fills lbl_FrPagto, and non-numeric
    ''' text clears the label and is accepted.
    ''' </summary>
    Private Sub txt_FrPagto_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_FrPagto.Validating
        Try
            If txt_FrPagto.Text = txt_DescCampo Then Exit Sub
            If IsNumeric(txt_FrPagto.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Forma de Pagamento."
                Application.DoEvents()

                Dim Rst As New ADODB.Recordset
                Dim StrSql As String
                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    StrSql = "SELECT DS_FORMA_PAGAMENTO FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = " & txt_FrPagto.Text
                    Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst, StrSql)
                    StrSql = String.Empty

                    If .RecordCount = 0 Then
                        Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Nenhuma Registro com este Código")
                        e.Cancel = True
                    Else
                        lbl_FrPagto.Text = .Fields("DS_FORMA_PAGAMENTO").Value
                        Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "")
                    End If

                    .Close()
                    Rst = Nothing
                End With

            Else
                lbl_FrPagto.Text = ""
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "")
                Exit Sub

            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sets frm_Nome and then opens the payment-method search, passing "frm_Forma_Pagamento" as
    ''' Centra_Pesquisa's second argument.
    ''' </summary>
    Private Sub btn_FrPagto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_FrPagto.Click
        Try
            frm_Nome = Me.Name
            Procedures.Centra_Pesquisa(frm_PesqForma_Pagamento, "frm_Forma_Pagamento")
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

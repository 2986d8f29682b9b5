' Handles input for the filter and interest fields of a title search form: four code boxes, a base
' date, tolerance days, monthly interest and fine percentages, filter options and print buttons.
' Each code box validates a numeric code by reading one description column over the shared
' connection ConexaoBd.CnBanco. The description then fills the matching label; an unknown code
' flags the box through Provider_Erro and holds focus. Key filters rewrite typed characters, and a
' configured key opens the same lookup as the box's button. Filter options and the mirror print
' button act only on the "Contas a Receber" tab, and handler exceptions go to Trata_Erros.
Imports ADODB
Partial Public Class frm_PesqFinanceiro_Baixa_Titulos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Numeric input is looked up and its description shown in lbl_Conta_Corrente. An unknown code
    ''' sets an error and e.Cancel, so focus stays in the box. Non-numeric text, including an empty
    ''' box, clears the label and the error and lets focus leave.
    ''' </summary>
    Private Sub txt_Conta_Corrente_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Conta_Corrente.Validating
        Try
            ' Text equal to Variaveis.txt_DescCampo returns before any lookup, leaving the label
            ' and error state as they were.
            If txt_Conta_Corrente.Text = Variaveis.txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Conta_Corrente.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Conta Corrente."
                ' DoEvents lets the status-bar message repaint before the query blocks the UI
                ' thread.
                Application.DoEvents()
                Dim rstTemp As New ADODB.Recordset
                With rstTemp
                    .ActiveConnection = ConexaoBd.CnBanco
                    ' A client-side cursor makes RecordCount below return the real row count. With
                    ' a server-side cursor ADO may report -1, which the zero test would take as a
                    ' found record.
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With
                Dim strSQL As String
                ' The typed text is appended as it stands, so entering 15 produces "WHERE
                ' CD_CONTA_CORRENTE = 15".
                strSQL = "SELECT DS_CONTA_CORRENTE " &
                         "FROM DBO.SEL_FINANCEIRO_CONTA_CORRENTE " &
                         "WHERE CD_CONTA_CORRENTE = " & txt_Conta_Corrente.Text

                ' Abrir_RecordSet receives this method's name and the form name along with the
                ' recordset and SQL text.
                Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Name, rstTemp, strSQL)
                strSQL = String.Empty
                ' Zero rows means no such code. Otherwise the description comes from the current
                ' row, which is the first one right after opening.
                If rstTemp.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Conta_Corrente, "Nenhuma Conta Corrente Com Este Código.")
                    e.Cancel = True
                Else
                    lbl_Conta_Corrente.Text = rstTemp.Fields("DS_CONTA_CORRENTE").Value
                    ' The empty message is what every accepted or non-numeric path passes, in
                    ' contrast to the error text on the zero-row path.
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Conta_Corrente, "")
                End If
                ' The recordset is closed on both branches. An exception before this point skips
                ' the close and goes to the Catch, which does not set e.Cancel, so focus can leave
                ' the box.
                rstTemp.Close()
                rstTemp = Nothing
            Else
                lbl_Conta_Corrente.Text = ""

                Provider_Erro(frm_Principal.ErrorProvider, txt_Conta_Corrente, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Conta_Corrente_Click(sender As Object, e As EventArgs) Handles btn_Conta_Corrente.Click
        Try
            ' frm_Nome is shared state, set to this form's name before Centra_Pesquisa is called.
            ' Each lookup button here sets it the same way.
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqFinanceiro_Conta_Corrente, "frm_Financeiro_Conta_Corrente")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' This option and the four below all run the same Contas_AReceber call with no argument, so
    ''' nothing in these handlers tells the options apart.
    ''' </summary>
    Private Sub X_EmAberto_Click(sender As Object, e As EventArgs) Handles X_EmAberto.Click
        ' The match is on the selected tab's caption. On any other tab the click does nothing, and
        ' a changed caption would stop every filter option from reloading.
        Dim strTitulos As String = tab_Titulos.SelectedTab.Text
        Select Case strTitulos
            Case "Contas a Receber"
                Contas_AReceber()
        End Select
    End Sub

    Private Sub X_AVencer_Click(sender As Object, e As EventArgs) Handles X_AVencer.Click
        Dim strTitulos As String = tab_Titulos.SelectedTab.Text
        Select Case strTitulos
            Case "Contas a Receber"
                Contas_AReceber()
        End Select
    End Sub

    Private Sub X_Baixados_Click(sender As Object, e As EventArgs) Handles X_Baixados.Click
        Dim strTitulos As String = tab_Titulos.SelectedTab.Text
        Select Case strTitulos
            Case "Contas a Receber"
                Contas_AReceber()
        End Select
    End Sub

    Private Sub X_Todos_Click(sender As Object, e As EventArgs) Handles X_Todos.Click
        Dim strTitulos As String = tab_Titulos.SelectedTab.Text
        Select Case strTitulos
            Case "Contas a Receber"
                Contas_AReceber()
        End Select
    End Sub

    Private Sub X_Vencidos_Click(sender As Object, e As EventArgs) Handles X_Vencidos.Click
        Dim strTitulos As String = tab_Titulos.SelectedTab.Text
        Select Case strTitulos
            Case "Contas a Receber"
                Contas_AReceber()
        End Select
    End Sub

    Private Sub txt_Grupo_GotFocus(sender As Object, e As EventArgs) Handles txt_Grupo.GotFocus
        ' ComFocus gets the box, its hint text and a numeric flag. Every box here pairs it with a
        ' SemFocus call in LostFocus.
        ComFocus(txt_Grupo, "Código do Grupo de Entidades.", 1)
    End Sub

    Private Sub txt_Grupo_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Grupo.KeyDown
        Try
            ' Pressing the key whose code equals Cd_Campo_Pesq calls the button's click handler
            ' directly, so the keyboard and mouse lookups share one path. The KeyEventArgs is
            ' passed on as the EventArgs.
            If e.KeyCode = Cd_Campo_Pesq Then btn_Grupo_Click(sender, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Grupo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Grupo.KeyPress
        ' The character Letras returns replaces the typed one before the box receives it.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Grupo_LostFocus(sender As Object, e As EventArgs) Handles txt_Grupo.LostFocus
        SemFocus(txt_Grupo, 1)
    End Sub

    ''' <summary>
    ''' Follows the same flow as the account box, against TBL_ENTIDADES_GRUPO. For example, entering
    ''' 3 gives "WHERE CD_GRUPO = 3", and DS_GRUPO goes to lbl_Grupo.
    ''' </summary>
    Private Sub txt_Grupo_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Grupo.Validating
        Try
            If txt_Grupo.Text = Variaveis.txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Grupo.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Grupo Entidades."
                Application.DoEvents()
                Dim rstTemp As New ADODB.Recordset
                With rstTemp
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With
                Dim strSQL As String
                strSQL = "SELECT CD_GRUPO, DS_GRUPO " &
                         "FROM DBO.TBL_ENTIDADES_GRUPO " &
                         "WHERE CD_GRUPO = " & txt_Grupo.Text
                Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Name, rstTemp, strSQL)
                strSQL = String.Empty
                If rstTemp.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Grupo, "Nenhum Registro Com Este Código.")
                    e.Cancel = True
                Else
                    lbl_Grupo.Text = rstTemp.Fields("DS_GRUPO").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Grupo, "")
                End If
                rstTemp.Close()
                rstTemp = Nothing
            Else
                lbl_Grupo.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Grupo, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Grupo_Click(sender As Object, e As EventArgs) Handles btn_Grupo.Click
        Try
            frm_Nome = Me.Name
            ' Unlike the other lookup buttons, this one passes an empty string as the second
            ' argument of Centra_Pesquisa.
            Centra_Pesquisa(frm_PesqEntidades_Grupos, "")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtBase_Juros_GotFocus(sender As Object, e As EventArgs) Handles txt_DtBase_Juros.GotFocus
        ComFocus(txt_DtBase_Juros, "Data Inicial.", 0)
    End Sub

    Private Sub txt_DtBase_Juros_LostFocus(sender As Object, e As EventArgs) Handles txt_DtBase_Juros.LostFocus
        SemFocus(txt_DtBase_Juros, 1)
    End Sub

    Private Sub txt_DtBase_Juros_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtBase_Juros.KeyPress
        ' The key's character code goes through Numeros as an Int32. The returned code is
        ' converted back to a Char, which replaces the typed key.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Non-blank text must pass Format_Data, whose result is read with CBool, or focus is held. A
    ''' blank box is filled from Busca_DataHora_Servidor(1) instead, so leaving it empty puts a
    ''' value in it.
    ''' </summary>
    Private Sub txt_DtBase_Juros_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtBase_Juros.Validating
        Try
            If Trim(txt_DtBase_Juros.Text) <> "" Then
                ' Format_Data receives both the box and its current text.
                If Not CBool(Format_Data(txt_DtBase_Juros, txt_DtBase_Juros.Text)) Then
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                txt_DtBase_Juros.Text = Busca_DataHora_Servidor(1)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_NrDias_Tolerancia_GotFocus(sender As Object, e As EventArgs) Handles txt_NrDias_Tolerancia.GotFocus
        ComFocus(txt_NrDias_Tolerancia, "Dias de Tolerância após o Vencimento.", 0)
    End Sub

    Private Sub txt_NrDias_Tolerancia_LostFocus(sender As Object, e As EventArgs) Handles txt_NrDias_Tolerancia.LostFocus
        SemFocus(txt_NrDias_Tolerancia, 1)
    End Sub

    Private Sub txt_NrDias_Tolerancia_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrDias_Tolerancia.KeyPress
        ' Tolerance days use the same Numeros filter as the date box.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_PrJuros_Mensal_GotFocus(sender As Object, e As EventArgs) Handles txt_PrJuros_Mensal.GotFocus
        ComFocus(txt_PrJuros_Mensal, "Percentual de Juros Mensal.", 0)
    End Sub

    Private Sub txt_PrJuros_Mensal_LostFocus(sender As Object, e As EventArgs) Handles txt_PrJuros_Mensal.LostFocus
        SemFocus(txt_PrJuros_Mensal, 1)
    End Sub

    Private Sub txt_PrJuros_Mensal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_PrJuros_Mensal.KeyPress
        ' Me.ActiveControl is the box receiving the keystroke. NumerosD therefore gets the text
        ' already typed along with the new key code.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    ''' <summary>
    ''' Any text other than Variaveis.txt_DescCampo, empty text included, leads to Formata_Campos.
    ''' This handler never sets e.Cancel, so focus always leaves the box.
    ''' </summary>
    Private Sub txt_PrJuros_Mensal_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_PrJuros_Mensal.Validating
        Try
            If txt_PrJuros_Mensal.Text = Variaveis.txt_DescCampo Then Exit Sub

            Formata_Campos()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_PrMulta_Mensal_GotFocus(sender As Object, e As EventArgs) Handles txt_PrMulta_Mensal.GotFocus
        ComFocus(txt_PrMulta_Mensal, "Percentual de Multa Mensal.", 0)
    End Sub

    Private Sub txt_PrMulta_Mensal_LostFocus(sender As Object, e As EventArgs) Handles txt_PrMulta_Mensal.LostFocus
        SemFocus(txt_PrMulta_Mensal, 1)
    End Sub

    Private Sub txt_PrMulta_Mensal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_PrMulta_Mensal.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    ''' <summary>
    ''' The fine percentage follows the interest percentage exactly: both call Formata_Campos when
    ''' the box is left.
    ''' </summary>
    Private Sub txt_PrMulta_Mensal_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_PrMulta_Mensal.Validating
        Try
            If txt_PrMulta_Mensal.Text = Variaveis.txt_DescCampo Then Exit Sub

            Formata_Campos()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Carteira_GotFocus(sender As Object, e As EventArgs) Handles txt_Carteira.GotFocus
        ComFocus(txt_Carteira, "Código Da Carteira.", 1)
    End Sub

    Private Sub txt_Carteira_LostFocus(sender As Object, e As EventArgs) Handles txt_Carteira.LostFocus
        SemFocus(txt_Carteira, 1)
    End Sub

    Private Sub txt_Carteira_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Carteira.KeyPress
        ' The carteira code box shares the Numeros key filter with the date and tolerance boxes.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Carteira_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Carteira.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Carteira_Click(sender, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the other code boxes. For example, 7 gives "WHERE CD_CARTEIRA = 7" and
    ''' DS_CARTEIRA fills lbl_Carteira; a missing code holds focus here.
    ''' </summary>
    Private Sub txt_Carteira_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Carteira.Validating
        Try
            If txt_Carteira.Text = Variaveis.txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Carteira.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Carteira."
                Application.DoEvents()
                Dim rstTemp As New ADODB.Recordset
                With rstTemp
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With
                Dim strSQL As String
                strSQL = "SELECT DS_CARTEIRA FROM DBO.TBL_FINANCEIRO_CARTEIRA " &
                         "WHERE CD_CARTEIRA = " & txt_Carteira.Text
                Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Name, rstTemp, strSQL)
                strSQL = String.Empty
                If rstTemp.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Nenhuma Carteira Com Este Código.")
                    e.Cancel = True
                Else
                    lbl_Carteira.Text = rstTemp.Fields("DS_CARTEIRA").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "")
                End If
                rstTemp.Close()
                rstTemp = Nothing
            Else
                lbl_Carteira.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Carteira_Click(sender As Object, e As EventArgs) Handles btn_Carteira.Click
        Try
            frm_Nome = Me.Name
            ' The second argument names the related form for Centra_Pesquisa, as the account and
            ' payment buttons also do.
            Centra_Pesquisa(frm_PesqCarteira, "frm_Carteira")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_FrPagto_GotFocus(sender As Object, e As EventArgs) Handles txt_FrPagto.GotFocus
        ComFocus(txt_FrPagto, "Código Da Forma De Pagamento.", 1)
    End Sub

    Private Sub txt_FrPagto_LostFocus(sender As Object, e As EventArgs) Handles txt_FrPagto.LostFocus
        SemFocus(txt_FrPagto, 1)
    End Sub

    Private Sub txt_FrPagto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_FrPagto.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_FrPagto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_FrPagto.KeyDown
        Try
            ' The same key code as the other lookup boxes routes here to the payment-form button
            ' handler.
            If e.KeyCode = Cd_Campo_Pesq Then btn_FrPagto_Click(sender, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow, against TBL_FINANCEIRO_FORMAS_PAGAMENTO. For example, 2 gives "WHERE
    ''' CD_FORMA_PAGAMENTO = 2" and the description fills lbl_FrPagto.
    ''' </summary>
    Private Sub txt_FrPagto_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_FrPagto.Validating
        Try
            If txt_FrPagto.Text = Variaveis.txt_DescCampo Then Exit Sub

            If IsNumeric(txt_FrPagto.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Forma De Pagamento."
                Application.DoEvents()
                Dim rstTemp As New ADODB.Recordset
                With rstTemp
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With
                Dim strSQL As String
                strSQL = "SELECT DS_FORMA_PAGAMENTO FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO " &
                         "WHERE CD_FORMA_PAGAMENTO = " & txt_FrPagto.Text
                Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Name, rstTemp, strSQL)
                strSQL = String.Empty
                ' A missing payment form flags the box and sets e.Cancel like the other lookups,
                ' so the user must enter a valid code or non-numeric text to leave.
                If rstTemp.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Nenhuma Registro Com ESte Código")
                    e.Cancel = True
                Else
                    lbl_FrPagto.Text = rstTemp.Fields("DS_FORMA_PAGAMENTO").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "")
                End If
                rstTemp.Close()
                rstTemp = Nothing
            Else
                lbl_FrPagto.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_FrPagto_Click(sender As Object, e As EventArgs) Handles btn_FrPagto.Click
        Try
            frm_Nome = Me.Name
            ' frm_Nome is set before the call, as in every lookup button, so the name recorded is
            ' always this form's.
            Centra_Pesquisa(frm_PesqForma_Pagamento, "frm_Forma_Pagamento")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Imprimir_Recibos_Click(sender As Object, e As EventArgs) Handles btn_Imprimir_Recibos.Click
        ' Relatorio_Recibos runs whatever tab is selected, unlike the mirror print below.
        Relatorio_Recibos()
    End Sub

    Private Sub btn_Imprimir_Espelho_Click(sender As Object, e As EventArgs) Handles btn_Imprimir_Espelho.Click
        ' The mirror prints only from the "Contas a Receber" tab and passes False to
        ' Espelho_Titulos; other tabs ignore the click.
        Dim strTitulos As String = tab_Titulos.SelectedTab.Text
        Select Case strTitulos
            Case "Contas a Receber"
                Espelho_Titulos(False)
        End Select
    End Sub

    Private Sub cmb_Situacao_Filtro_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Situacao_Filtro.SelectedIndexChanged
        ' Any change of selection, including one made in code, sends a TAB keystroke. SendKeys
        ' targets the active window, so focus moves to the next control in tab order only while
        ' this form is active.
        SendKeys.Send("{TAB}")
    End Sub
End Class

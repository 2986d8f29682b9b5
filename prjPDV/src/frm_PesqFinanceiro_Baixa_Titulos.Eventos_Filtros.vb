' Handles the filter fields of a title write-off search form: the focus, keystroke and validation
' events of each field, plus the form's Shown event and its search and exit buttons. Filial and
' entity codes are checked on Validating with a query through the shared connection CnBanco and
' Abrir_RecordSet. A found code writes its description into a label; a missing one sets the error
' icon and cancels. When a start field of a range is validated, its value is copied into the
' matching end field, and the end handlers flag a reversed range without cancelling. Each handler
' reports failures to Trata_Erros under its own name.
Partial Public Class frm_PesqFinanceiro_Baixa_Titulos
    Inherits System.Windows.Forms.Form

    Private Sub txt_Filial_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles ed_Filial.Validating
        Try
            ' A field whose text equals txt_DescCampo is skipped entirely: no query runs, the
            ' label and error icon keep their state, and validation passes.
            If ed_Filial.Text = txt_DescCampo Then Exit Sub
            ' Only numeric text reaches the database. Blank or non-numeric text clears the label
            ' and the error icon instead, and validation passes.
            If IsNumeric(ed_Filial.Text) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Filial."
                ' DoEvents lets the status text repaint before the query runs.
                Application.DoEvents()

                Dim rcFilial As ADODB.Recordset
                Dim SQL As String
                rcFilial = New ADODB.RecordsetClass
                With rcFilial
                    .ActiveConnection = CnBanco
                    ' CursorLocation 3 is the ADO client-side cursor. With it, RecordCount gives
                    ' the real row count, which the zero check below depends on.
                    .CursorLocation = 3
                End With
                ' CLng turns the numeric text into a whole number before it is concatenated. The
                ' lookup is also limited to Codigo_Empresa, so a filial code of another company
                ' counts as not found.
                SQL = "SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & CLng(ed_Filial.Text) & " AND CD_EMPRESA = " & Codigo_Empresa
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rcFilial, SQL)
                SQL = ""
                ' With zero rows, the error icon is set and the event is cancelled. Focus stays on
                ' the field until a found code, non-numeric text or txt_DescCampo is entered.
                If rcFilial.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "Nenhuma Filial Com Este Código")
                    e.Cancel = True
                Else
                    'atualiza o label
                    lbl_Filial.Text = rcFilial.Fields.Item("DS_FILIAL").Value
                    ' An empty message clears an error icon left by an earlier failed lookup.
                    Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "")
                End If
                ' The recordset is opened for each validation and closed right after its single
                ' field is read.
                rcFilial.Close()
                rcFilial = Nothing
            Else
                lbl_Filial.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "")
            End If
        Catch ex As Exception
            ' A failure, query errors included, is reported with this handler's name. e.Cancel
            ' keeps whatever value it had before the failure.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Filial_Click(sender As Object, e As EventArgs) Handles btn_Filial.Click
        Try
            ' frm_Nome is assigned before Centra_Pesquisa is called, so it already holds this
            ' form's name while frm_PesqFilial is opened.
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqFilial, "frm_Filial")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Entidade_GotFocus(sender As Object, e As EventArgs) Handles txt_Entidade.GotFocus
        ' This field passes 1 as the third argument of ComFocus, while the date, value and
        ' document-number fields pass 0.
        ComFocus(txt_Entidade, "Código Da Entidade.", 1)
    End Sub

    Private Sub txt_Entidade_LostFocus(sender As Object, e As EventArgs) Handles txt_Entidade.LostFocus
        SemFocus(txt_Entidade, 1)
    End Sub

    Private Sub txt_Entidade_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Entidade.KeyPress
        ' Each keystroke is replaced by the character whose code NumerosP returns for the typed
        ' code. The document-number fields use the same conversion.
        e.KeyChar = ChrW(NumerosP(AscW(e.KeyChar)))
    End Sub

    Private Sub txt_Entidade_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Entidade.KeyDown
        Try
            ' Pressing the key stored in Cd_Campo_Pesq opens the same entity search as the button,
            ' with the key event passed as the click arguments.
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Entidade_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Entidade_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Entidade.Validating
        Try
            If txt_Entidade.Text = txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Entidade.Text) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Entidade."
                Application.DoEvents()

                Dim rcEntidades As ADODB.Recordset
                Dim SQL As String
                rcEntidades = New ADODB.RecordsetClass
                With rcEntidades
                    .ActiveConnection = CnBanco
                    .CursorLocation = 3
                End With
                ' Unlike the filial lookup, this query is not restricted by Codigo_Empresa, and it
                ' reads VL_LIMITE as well as the name.
                SQL = "SELECT CD_ENTIDADE, DS_ENTIDADE, VL_LIMITE FROM DBO.SEL_ENTIDADES WHERE CD_ENTIDADE = " & CLng(txt_Entidade.Text)
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rcEntidades, SQL)
                SQL = ""
                ' Same not-found rule as the filial: error icon plus cancel, so focus stays here.
                If rcEntidades.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Nenhuma Entidade Com Este Código.")
                    e.Cancel = True
                Else
                    'atualiza o label
                    lbl_Entidade.Text = rcEntidades.Fields.Item("DS_ENTIDADE").Value
                    ' The limit is appended only when it is above zero, so a zero or negative
                    ' limit shows the name alone. A null VL_LIMITE also shows the name alone.
                    If Not IsDBNull(rcEntidades.Fields.Item("VL_LIMITE").Value) AndAlso CDbl(rcEntidades.Fields.Item("VL_LIMITE").Value) > 0 Then lbl_Entidade.Text = lbl_Entidade.Text & "         Limite De Crédito: " & rcEntidades.Fields.Item("VL_LIMITE").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "")
                End If
                rcEntidades.Close()
                rcEntidades = Nothing
            Else
                lbl_Entidade.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Entidade_Click(sender As Object, e As EventArgs) Handles btn_Entidade.Click
        Try
            frm_Nome = Me.Name
            ' frm_PesqEntidades is opened both from this button and from the Cd_Campo_Pesq
            ' shortcut in txt_Entidade_KeyDown.
            Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtInicial_GotFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.GotFocus
        ComFocus(txt_DtInicial, "Data Inicial.", 0)
    End Sub

    Private Sub txt_DtInicial_LostFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.LostFocus
        SemFocus(txt_DtInicial, 1)
    End Sub

    Private Sub txt_DtInicial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        ' The date fields convert keystrokes with Numeros, while the value fields use NumerosD,
        ' which also receives the current text.
        e.KeyChar = ChrW(Numeros(AscW(e.KeyChar)))
    End Sub

    Private Sub txt_DtInicial_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating
        Try
            If Trim(txt_DtInicial.Text) <> "" Then
                ' Format_Data receives the textbox as well as its text, and its result goes
                ' through CBool. False cancels and exits before the end date is touched or any
                ' error icon is cleared.
                If CBool(Format_Data(txt_DtInicial, txt_DtInicial.Text)) = False Then e.Cancel = True : Exit Sub
                ' A valid start date overwrites the end date. With a start of 05/03, any earlier
                ' end date becomes 05/03, and the user edits the end date afterwards to widen the
                ' range.
                txt_DtFinal.Text = txt_DtInicial.Text
            Else
                ' Blanking the start also blanks the end, so both ends of the due-date range are
                ' left open.
                txt_DtFinal.Text = ""
            End If
            ' Both icons are cleared here, including a reversed-range error set earlier on the end
            ' field.
            Provider_Erro(frm_Principal.ErrorProvider, txt_DtInicial, "")
            Provider_Erro(frm_Principal.ErrorProvider, txt_DtFinal, "")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtFinal_GotFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.GotFocus
        ComFocus(txt_DtFinal, "Data Final.", 0)
    End Sub

    Private Sub txt_DtFinal_LostFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.LostFocus
        SemFocus(txt_DtFinal, 1)
    End Sub

    Private Sub txt_DtFinal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        e.KeyChar = ChrW(Numeros(AscW(e.KeyChar)))
    End Sub

    Private Sub txt_DtFinal_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating
        Try
            If Trim(txt_DtFinal.Text) <> "" Then
                ' Same Format_Data rule as the start date: a False result cancels and skips the
                ' range check.
                If CBool(Format_Data(txt_DtFinal, txt_DtFinal.Text)) = False Then e.Cancel = True : Exit Sub
                ' A blank start date leaves the range open below. A reversed range only sets the
                ' error icon. e.Cancel stays False, so focus is allowed to move on.
                If IsDate(txt_DtInicial.Text) AndAlso CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_DtFinal, "A Data Final Deve Ser Maior Que a Data Inicial.")
                Else
                    Provider_Erro(frm_Principal.ErrorProvider, txt_DtInicial, "")
                    Provider_Erro(frm_Principal.ErrorProvider, txt_DtFinal, "")
                End If
            Else
                ' A blank end is refilled from the start date. A blank start copies in a blank
                ' value, so clearing the end alone does not stick while a start date is set.
                If IsDate(txt_DtFinal.Text) = False Then
                    txt_DtFinal.Text = txt_DtInicial.Text
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtEmissao_Inicial_GotFocus(sender As Object, e As EventArgs) Handles txt_DtEmissao_Inicial.GotFocus
        ComFocus(txt_DtEmissao_Inicial, "Data De Emissão Inicial.", 0)
    End Sub

    Private Sub txt_DtEmissao_Inicial_LostFocus(sender As Object, e As EventArgs) Handles txt_DtEmissao_Inicial.LostFocus
        SemFocus(txt_DtEmissao_Inicial, 1)
    End Sub

    Private Sub txt_DtEmissao_Inicial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtEmissao_Inicial.KeyPress
        e.KeyChar = ChrW(Numeros(AscW(e.KeyChar)))
    End Sub

    Private Sub txt_DtEmissao_Inicial_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtEmissao_Inicial.Validating
        Try
            If Trim(txt_DtEmissao_Inicial.Text) <> "" Then
                ' The issue-date pair follows the due-date pair step for step. A valid start
                ' overwrites the end, and a blank start blanks it.
                If CBool(Format_Data(txt_DtEmissao_Inicial, txt_DtEmissao_Inicial.Text)) = False Then e.Cancel = True : Exit Sub
                txt_DtEmissao_Final.Text = txt_DtEmissao_Inicial.Text
            Else
                ' Blanking the start issue date leaves the issue-date range open at both ends.
                txt_DtEmissao_Final.Text = ""
            End If
            Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao_Inicial, "")
            Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao_Final, "")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtEmissao_Final_GotFocus(sender As Object, e As EventArgs) Handles txt_DtEmissao_Final.GotFocus
        ComFocus(txt_DtEmissao_Final, "Data De Emissão Final.", 0)
    End Sub

    Private Sub txt_DtEmissao_Final_LostFocus(sender As Object, e As EventArgs) Handles txt_DtEmissao_Final.LostFocus
        SemFocus(txt_DtEmissao_Final, 1)
    End Sub

    Private Sub txt_DtEmissao_Final_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtEmissao_Final.KeyPress
        e.KeyChar = ChrW(Numeros(AscW(e.KeyChar)))
    End Sub

    Private Sub txt_DtEmissao_Final_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtEmissao_Final.Validating
        Try
            If Trim(txt_DtEmissao_Final.Text) <> "" Then
                ' A False result from Format_Data cancels here too, before the range comparison
                ' below.
                If CBool(Format_Data(txt_DtEmissao_Final, txt_DtEmissao_Final.Text)) = False Then e.Cancel = True : Exit Sub
                ' This follows the same rules as the due-date pair. A blank start date leaves the
                ' range open, and a reversed range is flagged without cancelling.
                If IsDate(txt_DtEmissao_Inicial.Text) AndAlso CDate(txt_DtEmissao_Final.Text) < CDate(txt_DtEmissao_Inicial.Text) Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao_Final, "A Data de Emissão Final Deve Ser Maior Que A Data De Emissão Inicial.")
                Else
                    Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao_Inicial, "")
                    Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao_Final, "")
                End If
            Else
                ' As with the due date, a blank end issue date takes the start issue date, blank
                ' or not.
                If IsDate(txt_DtEmissao_Final.Text) = False Then txt_DtEmissao_Final.Text = txt_DtEmissao_Inicial.Text
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlInicial_GotFocus(sender As Object, e As EventArgs) Handles txt_VlInicial.GotFocus
        ComFocus(txt_VlInicial, "Valor Inicial De Pesquisa.", 0)
    End Sub

    Private Sub txt_VlInicial_LostFocus(sender As Object, e As EventArgs) Handles txt_VlInicial.LostFocus
        SemFocus(txt_VlInicial, 1)
    End Sub

    Private Sub txt_VlInicial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlInicial.KeyPress
        ' NumerosD gets the key code together with the text of Me.ActiveControl, not of
        ' txt_VlInicial directly.
        e.KeyChar = ChrW(NumerosD(AscW(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlInicial_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles txt_VlInicial.Validating
        Try
            ' The end value is overwritten before Formata_Campos runs, so both boxes go through
            ' the same formatting pass. There is no blank branch here, and the start value is not
            ' checked.
            txt_VlFinal.Text = txt_VlInicial.Text
            Call Formata_Campos()
            Provider_Erro(frm_Principal.ErrorProvider, txt_VlInicial, "")
            Provider_Erro(frm_Principal.ErrorProvider, txt_VlFinal, "")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlFinal_GotFocus(sender As Object, e As EventArgs) Handles txt_VlFinal.GotFocus
        ComFocus(txt_VlFinal, "Valor Final De Pesquisa.", 0)
    End Sub

    Private Sub txt_VlFinal_LostFocus(sender As Object, e As EventArgs) Handles txt_VlFinal.LostFocus
        SemFocus(txt_VlFinal, 1)
    End Sub

    Private Sub txt_VlFinal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlFinal.KeyPress
        e.KeyChar = ChrW(NumerosD(AscW(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlFinal_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles txt_VlFinal.Validating
        Try
            ' Formata_Campos runs before the comparison, so both texts are in the form it produces
            ' when CDbl converts them.
            Call Formata_Campos()
            ' The comparison is numeric. With a start of 100 and an end of 50, CDbl(50) <
            ' CDbl(100) sets the error icon. As with the dates, the event is never cancelled.
            If CDbl(txt_VlFinal.Text) < CDbl(txt_VlInicial.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_VlFinal, "Valor Final Deve Ser Maior Que O Valor Inicial.")
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_VlInicial, "")
                Provider_Erro(frm_Principal.ErrorProvider, txt_VlFinal, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_NrDocumento_Inicial_GotFocus(sender As Object, e As EventArgs) Handles txt_NrDocumento_Inicial.GotFocus
        ComFocus(txt_NrDocumento_Inicial, "Número Do Documento Inicial.", 0)
    End Sub

    Private Sub txt_NrDocumento_Inicial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrDocumento_Inicial.KeyPress
        ' Document numbers use the same NumerosP keystroke conversion as the entity code.
        e.KeyChar = ChrW(NumerosP(AscW(e.KeyChar)))
    End Sub

    Private Sub txt_NrDocumento_Inicial_LostFocus(sender As Object, e As EventArgs) Handles txt_NrDocumento_Inicial.LostFocus
        SemFocus(txt_NrDocumento_Inicial, 1)
    End Sub

    Private Sub txt_NrDocumento_Inicial_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles txt_NrDocumento_Inicial.Validating
        Try
            ' The end number is set to the start number with no numeric or order check in this
            ' handler.
            txt_NrDocumento_Final.Text = txt_NrDocumento_Inicial.Text
            Provider_Erro(frm_Principal.ErrorProvider, txt_NrDocumento_Inicial, "")
            Provider_Erro(frm_Principal.ErrorProvider, txt_NrDocumento_Final, "")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_NrDocumento_Final_GotFocus(sender As Object, e As EventArgs) Handles txt_NrDocumento_Final.GotFocus
        ComFocus(txt_NrDocumento_Final, "Número Do Documento Final.", 0)
    End Sub

    Private Sub txt_NrDocumento_Final_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrDocumento_Final.KeyPress
        e.KeyChar = ChrW(NumerosP(AscW(e.KeyChar)))
    End Sub

    Private Sub txt_NrDocumento_Final_LostFocus(sender As Object, e As EventArgs) Handles txt_NrDocumento_Final.LostFocus
        SemFocus(txt_NrDocumento_Final, 1)
    End Sub

    Private Sub frm_PesqFinanceiro_Baixa_Titulos_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Try
            ' Busca_DataHora_Servidor(1) fills the interest base date each time the form is shown.
            txt_DtBase_Juros.Text = Busca_DataHora_Servidor(1)
            Dim dsConfig_Financeiras As New DataSet
            dsConfig_Financeiras = Get_Configuracoes_Financeiras()
            ' Both checks guard against a missing table or an empty result. When either fails,
            ' Pr_Juro_Padrao and Pr_Multa_Padrao keep the values they already held, and those
            ' values are still copied into the text boxes below.
            If dsConfig_Financeiras.Tables.Count > 0 Then
                If dsConfig_Financeiras.Tables(0).Rows.Count > 0 Then
                    ' The rates are stored as their ToString text, so a DBNull column becomes an
                    ' empty string.
                    Pr_Juro_Padrao = dsConfig_Financeiras.Tables(0).Rows(0)("PR_JUROS_PADRAO").ToString
                    Pr_Multa_Padrao = dsConfig_Financeiras.Tables(0).Rows(0)("PR_MULTA_PADRAO").ToString
                End If
            End If
            txt_PrJuros_Mensal.Text = Pr_Juro_Padrao
            txt_PrMulta_Mensal.Text = Pr_Multa_Padrao
            ' Formata_Campos runs after the rates are placed, so the loaded values are formatted
            ' too. Habilita_Campo(1, Me) is the last step.
            Call Formata_Campos()
            Call Habilita_Campo(1, Me)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            ' The click becomes a simulated key press. Busca_Descricao_Tecla turns the
            ' Cd_Pesquisar code into a key name, which is wrapped in braces as SendKeys expects
            ' for named keys. The search itself runs in whatever handles that key.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            ' Exit works the same way: the key named for Cd_Sair is sent, and closing is left to
            ' the code that handles that key.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

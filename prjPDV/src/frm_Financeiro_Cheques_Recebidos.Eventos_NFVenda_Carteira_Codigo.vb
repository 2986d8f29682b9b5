' Validates and looks up three code boxes on the received-cheques form: the sales invoice, the
' Carteira and the record code used for searching. For a numeric entry, each Validating handler
' shows a wait message in frm_Principal's status bar and runs one SELECT over the shared CnBanco
' connection through Abrir_RecordSet with a client-side recordset. The invoice and Carteira
' lookups report through Provider_Erro and cancel validation when no row matches, which holds
' focus in the box. The code lookup instead loads the found record with Localizar or resets the
' form with Novo(0). Buttons and a hotkey open search forms through Centra_Pesquisa after storing
' this form's name in frm_Nome.
Imports ADODB

Partial Public Class frm_Financeiro_Cheques_Recebidos
    Inherits System.Windows.Forms.Form

    Private Sub txt_NFVenda_Validating(ByVal sender As Object, _
                                   ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_NFVenda.Validating

        Try
            ' When the box holds the same text as txt_DescCampo, no lookup or error update is done
            ' and validation passes.
            If txt_NFVenda.Text = txt_DescCampo Then Exit Sub

            ' A non-numeric entry, including an empty box, skips the query and is accepted without
            ' cancelling, so this field is optional.
            If IsNumeric(txt_NFVenda.Text) = True Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Nota Fiscal de Venda."
                ' DoEvents lets the status bar repaint before the synchronous query blocks the UI
                ' thread.
                Application.DoEvents()

                Dim rst As New Recordset
                Dim Consulta As String

                With rst
                    .ActiveConnection = CnBanco
                    ' A client-side cursor makes RecordCount return the real row count; ADO
                    ' returns -1 for a server-side forward-only cursor, which the zero tests below
                    ' would not catch.
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Consulta = "SELECT CD_LANCAMENTO, NR_DOCUMENTO" & _
                               " FROM DBO.TBL_NOTAS_FATURAMENTO" & _
                               " WHERE CD_LANCAMENTO = " & txt_NFVenda.Text

                    Try
                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rst, Consulta)

                        Consulta = ""

                        If .RecordCount = 0 Then
                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_NFVenda, "Nenhum Registro com este Código.")
                            ' Setting Cancel keeps focus in the box until a code that exists is
                            ' entered.
                            e.Cancel = True
                        Else
                            ' The typed text is replaced by the key value read back from the
                            ' table.
                            txt_NFVenda.Text = .Fields("CD_LANCAMENTO").Value
                            ' The document number is shown padded to seven digits, e.g. 1234
                            ' becomes "Nota Fiscal Nr.: 0001234"; a NULL number shows all zeros.
                            If IsDBNull(.Fields("NR_DOCUMENTO").Value) = False Then lbl_NFVenda.Text = "Nota Fiscal Nr.: " & Format(CDbl(.Fields("NR_DOCUMENTO").Value), "0000000") Else _
                                                                                lbl_NFVenda.Text = "Nota Fiscal Nr.: 0000000"
                            ' Passing an empty message clears any earlier error icon on the box.
                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_NFVenda, "")
                        End If

                    Finally
                        ' Closed on every path. An exception then goes to Trata_Erros, and the
                        ' field passes validation.
                        If .State <> ObjectStateEnum.adStateClosed Then .Close()
                    End Try
                    rst = Nothing
                End With
                frm_Principal.st_Status.Text = "Pronto."
            Else
                ' Clearing the label stops a description from an earlier valid code staying beside
                ' an entry that no longer matches it.
                lbl_NFVenda.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_NFVenda, "")
            End If

        Catch ex As Exception
            ' The message sent to Trata_Erros carries the exception text and the handler's own
            ' name, taken by reflection.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_NFVenda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_NFVenda.Click
        Try
            'Alimenta o Nome do Formulário a ser Enviado
            frm_Nome = Me.Name

            '''Chama Rotina de Pesquisa
            Call Centra_Pesquisa(frm_PesqNotas_Faturamento, "frm_Notas_Faturamento")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Carteira_GotFocus(ByVal sender As Object, _
                                 ByVal e As System.EventArgs) Handles txt_Carteira.GotFocus

        Call ComFocus(txt_Carteira, "Código da Carteira.", 1)

    End Sub

    Private Sub txt_Carteira_LostFocus(ByVal sender As Object, _
                                  ByVal e As System.EventArgs) Handles txt_Carteira.LostFocus

        Call SemFocus(txt_Carteira, 1)

    End Sub

    Private Sub txt_Carteira_KeyPress(ByVal sender As Object, _
                                 ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Carteira.KeyPress

        ' The keystroke is turned into its character code, passed to Numeros, and whatever
        ' character Numeros returns replaces the one typed.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_Carteira_KeyDown(ByVal sender As Object, _
                                ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Carteira.KeyDown

        Try
            Select Case e.KeyCode
                ' Pressing the Cd_Campo_Pesq key opens the same search as the button, passing the
                ' KeyEventArgs on as plain EventArgs.
                Case Cd_Campo_Pesq
                    Call btn_Carteira_Click(sender, e)
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Carteira_Validating(ByVal sender As Object, _
                                   ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Carteira.Validating

        Try
            ' An empty box gets the mandatory message, but the handler exits without setting
            ' Cancel, so focus can still leave.
            If txt_Carteira.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")
                Exit Sub
            End If

            ' As with the invoice box, text equal to txt_DescCampo skips the lookup.
            If txt_Carteira.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Carteira.Text) = True Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Carteira."
                Application.DoEvents()

                Dim rst As New Recordset
                Dim Consulta As String

                With rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Consulta = "SELECT DS_CARTEIRA FROM DBO.TBL_FINANCEIRO_CARTEIRA" & _
                               " WHERE CD_CARTEIRA = " & txt_Carteira.Text

                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rst, Consulta)

                    Consulta = ""

                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Nenhuma Carteira com este Código.")
                        e.Cancel = True
                    Else
                        ' On a match the label shows the Carteira description, and the typed code
                        ' is left as entered.
                        lbl_Carteira.Text = .Fields("DS_CARTEIRA").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "")
                    End If

                    .Close()
                    rst = Nothing
                End With
                frm_Principal.st_Status.Text = "Pronto."
            Else
                ' Non-numeric text clears the description and shows the same mandatory message as
                ' an empty box, again without cancelling.
                lbl_Carteira.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Carteira_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) Handles btn_Carteira.Click
        Try

            'Alimenta o Nome do Formulário a ser Enviado
            frm_Nome = Me.Name

            ''Chama Rotina de Pesquisa
            Call Centra_Pesquisa(frm_PesqCarteira, "frm_Carteira")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub txt_Codigo_GotFocus(ByVal sender As Object, _
                                    ByVal e As System.EventArgs) Handles txt_Codigo.GotFocus

        Call ComFocus(txt_Codigo, "Código para Pesquisar.", 0)

    End Sub

    Private Sub txt_Codigo_KeyPress(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Codigo.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_Codigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Codigo.LostFocus
        Call SemFocus(txt_Codigo, 1)
    End Sub

    Private Sub txt_Codigo_Validating(ByVal sender As Object, _
                                      ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Codigo.Validating

        Try
            ' Text equal to txt_DescCampo skips the search, but the status line below is still
            ' set.
            If txt_Codigo.Text = txt_DescCampo Then Exit Sub

            ' Non-numeric text runs no query and leaves the form as it is.
            If IsNumeric(txt_Codigo.Text) = True Then
                Dim rst As New Recordset

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."
                Application.DoEvents()

                Dim Consulta As String

                With rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Consulta = "SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_CHEQUES_RECEBIDOS" & _
                               " WHERE (CD_LANCAMENTO = " & txt_Codigo.Text & ")"

                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rst, Consulta)

                    Consulta = ""

                    ' The key read from the table, not the typed text, is stored in
                    ' Codigo_Pesquisado before Localizar is called.
                    If .RecordCount > 0 Then
                        Codigo_Pesquisado = .Fields("CD_LANCAMENTO").Value
                        Call Localizar()
                    Else
                        ' The message explains that this code only searches, so a missing code
                        ' does not cancel validation, unlike the other two boxes.
                        MsgBox("Nenhum Registro Localizado!" & vbNewLine & _
                               "O Código Digitado é Utilizado Apenas para Pesquisa.", vbExclamation, My.Application.Info.Title)

                        ' Focus is requested only while the box is enabled, since a disabled
                        ' control cannot take focus.
                        If txt_Codigo.Enabled = True Then
                            txt_Codigo.Focus()
                        End If

                        txt_Codigo.Text = ""

                        ' After the box is cleared, Novo(0) runs so the form does not keep showing
                        ' a record that differs from the search.
                        Call Novo(0)
                    End If

                    .Close()
                    rst = Nothing
                End With
            End If

            ' This lookup sets the status back to "Pronto.", as do the other two after their
            ' queries.
            frm_Principal.st_Status.Text = "Pronto."


        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

End Class

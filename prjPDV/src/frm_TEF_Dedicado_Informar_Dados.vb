' Collects one piece of data asked for in the TEF flow and stores the answer in the shared
' Ds_Retorno_SITEF. The prompt comes from lbl_Informacao, and the allowed length comes from
' Get_Tamanho_Minimo and Get_Tamanho_Maximo. Pressing Enter picks either the typed text or a
' default set by TipoCampo. For fields 505 and 511, the installment count is checked against the
' database before the form disposes itself. Escape only sets a flag in the shared TefDedicado
' state.
Imports System.Windows.Forms
Imports ADODB
Imports System.Reflection
Imports System.Text.RegularExpressions

Public Class frm_TEF_Dedicado_Informar_Dados

    Private Const CP_NOCLOSE_BUTTON As Integer = &H200

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim myCp As CreateParams = MyBase.CreateParams
            ' OR-ing this bit into the class style removes the window's close button, so pressing
            ' Enter in the text box is the only path here that disposes the form.
            myCp.ClassStyle = myCp.ClassStyle Or CP_NOCLOSE_BUTTON
            Return myCp
        End Get
    End Property

    Private Sub frm_TEF_Dedicado_Informar_Dados_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then

            ' Escape does not close or dispose the form; it only sets X_Continua to 1 for other
            ' code to read.
            Variaveis.TefDedicado.X_Continua = 1

        End If

    End Sub

    Private Sub frm_TEF_Dedicado_Informar_Dados_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Call Enter_Tab(Me, e)
    End Sub

    Private Sub frm_TEF_Dedicado_Informar_Dados_Load(sender As Object, e As EventArgs) Handles Me.Load

        Try

            ' The match ignores case, so any prompt containing "supervisor" in any casing masks
            ' the input with asterisks.
            If lbl_Informacao.Text.ToUpper.IndexOf("SUPERVISOR") >= 0 Then

                txt_Informacao.PasswordChar = "*"

            Else

                txt_Informacao.PasswordChar = ""

            End If

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Usuario_GotFocus(sender As Object, e As EventArgs) Handles txt_Informacao.GotFocus
        Call ComFocus(txt_Informacao, "Digite os Dados Solicitados Acima.")
    End Sub

    Private Sub txt_Informacao_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Informacao.KeyDown

        Try

            If e.KeyCode = Keys.Enter Then

                ' Len counts the untrimmed text, so spaces count toward the minimum; text that is
                ' too short makes Enter do nothing and keeps the form open.
                If Len(txt_Informacao.Text) < Variaveis.TefDedicado.Get_Tamanho_Minimo Then Exit Sub

                ' Text that is not blank is stored trimmed; blank text falls through to defaults
                ' chosen by TipoCampo.
                If Trim(txt_Informacao.Text) <> "" Then

                    Ds_Retorno_SITEF = Trim(txt_Informacao.Text)

                Else

                    Select Case Variaveis.TefDedicado.TipoCampo

                        ' For -1, any ProximoComando other than 30 or 34 leaves Ds_Retorno_SITEF
                        ' holding whatever value it already had.
                        Case -1

                            Select Case Variaveis.TefDedicado.ProximoComando

                                Case 30 'DATA
                                    Ds_Retorno_SITEF = Replace(Busca_DataHora_Servidor(1), "/", "")

                                Case 34 'TIPO DE AÇÃO DE CONSULTA DE CHEQUE

                                    ' Blank text is never numeric, so this branch and the ones
                                    ' below store "0".
                                    If Not IsNumeric(txt_Informacao.Text) Then Ds_Retorno_SITEF = "0"

                            End Select

                        Case 130, 504, 505, 511, 714 'Campo não digitado é imprescindível que seja informado!

                            Select Case Variaveis.TefDedicado.TipoCampo

                                Case 130, 504, 505

                                    If Not IsNumeric(txt_Informacao.Text) Then Ds_Retorno_SITEF = "0"

                                Case 511, 714

                                    If Not IsNumeric(txt_Informacao.Text) Then Ds_Retorno_SITEF = "0"

                            End Select

                        Case 506

                            ' Keeps only the digits of the prompt, so a label reading "Valor
                            ' 12,50" yields "1250".
                            Ds_Retorno_SITEF = Regex.Replace(lbl_Informacao.Text, "[^0-9]", String.Empty)

                        Case Else

                            ' Every other field type defaults to the server date with its slashes
                            ' removed.
                            Ds_Retorno_SITEF = Replace(Busca_DataHora_Servidor(1), "/", "")

                    End Select

                End If

                Select Case Variaveis.TefDedicado.TipoCampo

                    Case 505, 511

                        If IsNumeric(Variaveis.TefDedicado.Cod_Forma_Pagamento) = True Then

                            ' If the check fails, the method exits before Dispose, so the form
                            ' stays open for a corrected value.
                            If Verifica_Numero_Parcelas(Variaveis.Ds_Retorno_SITEF) = False Then Exit Sub

                        End If

                End Select

                Me.Dispose()

            End If

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Informacao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Informacao.KeyPress

        ' Once the maximum length is reached, every key except backspace (code 8) is swallowed,
        ' which also blocks typing over selected text.
        If Len(txt_Informacao.Text) >= Variaveis.TefDedicado.Get_Tamanho_Maximo Then

            If Asc(e.KeyChar) <> 8 Then

                e.Handled = True

            End If

        End If

    End Sub

    Private Sub txt_Usuario_LostFocus(sender As Object, e As EventArgs) Handles txt_Informacao.LostFocus
        Call SemFocus(txt_Informacao)
    End Sub

    ''' <summary>
    ''' Returns False only when the payment method has day-interval rows and the requested
    ''' installments exceed their count. For example, with 3 rows, a value of 4 fails with a
    ''' message. Non-numeric input counts as 0 and passes, and if an exception is caught, the method
    ''' reports it and returns True.
    ''' </summary>
    Private Function Verifica_Numero_Parcelas(ByVal Nr_Parcelas As String)

        Dim Resultado As Boolean = True

        Try
            If IsNumeric(Nr_Parcelas) = False Then Nr_Parcelas = "0"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Intervalos Forma de Pagamento."

            ' Lets the status text repaint before the query blocks the interface.
            Application.DoEvents()

            Dim RsBusca As New Recordset
            Dim Sql As String = ""

            With RsBusca

                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' The number of day-interval rows for this payment method is the maximum
                ' installment count; the caller has already checked that Cod_Forma_Pagamento is
                ' numeric before this CLng.
                Sql = "SELECT COUNT(*) AS TOTAL FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO_DIAS WHERE CD_FORMA_PAGAMENTO = " & CLng(Variaveis.TefDedicado.Cod_Forma_Pagamento)

                Call Abrir_RecordSet(MethodInfo.GetCurrentMethod.Name, Me.Name, RsBusca, Sql)

                Sql = String.Empty

                If .RecordCount > 0 Then

                    If CDbl(.Fields("TOTAL").Value) > 0 Then

                        If CDbl(Nr_Parcelas) > .Fields("TOTAL").Value Then

                            Resultado = False

                            MsgBox("NÚMERO DE PARCELAS SUPERIOR AO CONFIGURADO NA FORMA DE PAGAMENTO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                        End If

                    End If

                End If

                .Close()

            End With

            RsBusca = Nothing

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try

        Return Resultado

    End Function

End Class

' Collects a start and end date, checks them, and after the user confirms, has GeracaoRegistrosPaf
' build the payment-means records file for that period. It then shows the file's path and opens
' the file. Load puts Dt_Servidor_Login into both date boxes. Each box's Validating handler checks
' its format and rejects an end date earlier than the start date. The generation routine checks
' both dates again, because Validating lets an empty box through.
Imports Mivorio.Empresarial.Utilitarios.Funcoes.FuncoesDadosParametros

Public Class frm_Registros_Meios_Pagamento_PAF_NFCe

    ''' <summary>
    ''' Both boxes start with the same date, so the default range already passes the
    ''' end-not-before-start check. Any exception goes to Trata_Erros together with the handler's
    ''' name.
    ''' </summary>
    Private Sub frm_Registros_Meios_Pagamento_PAF_NFCe_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Call Type_Cast(Me)
            txt_DtInicial.Text = Dt_Servidor_Login
            txt_DtFinal.Text = Dt_Servidor_Login

            Me.Icon = frm_Principal.Icon

            ' The message is added only when it is non-empty: a title "X" with message "M" becomes
            ' "X (M)".
            If Not String.IsNullOrEmpty(frm_Principal.mensagemPadraoPafNFCe) Then
                Me.Text = String.Format("{0} ({1})", Me.Text, frm_Principal.mensagemPadraoPafNFCe)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Registros_Meios_Pagamento_PAF_NFCe_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Call Enter_Tab(Me, e)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click
        ' There is no Try here because the generation routine catches its own exceptions.
        Call GerarRegistrosMeiosPagamentoPafNfceSC()
    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        ' Disposing closes the form without generating anything, and the typed dates are lost.
        Me.Dispose()
    End Sub

    Private Sub txt_DtInicial_GotFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.GotFocus
        Call ComFocus(txt_DtInicial, "Data Inicial.", 1)
    End Sub
    Private Sub txt_DtInicial_LostFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.LostFocus
        Call SemFocus(txt_DtInicial, 1)
    End Sub
    Private Sub txt_DtInicial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        ' Enter is turned into TAB so focus moves on, and leaving the box raises its Validating
        ' check.
        If e.KeyChar = vbCr Then
            SendKeys.Send("{TAB}")
        End If
        ' This runs after the Enter check as well, so every key, carriage return included, is
        ' replaced by the character whose code Numeros returns for the typed code.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub
    ''' <summary>
    ''' Blank text skips every check, so an empty start date is only rejected when the file is
    ''' generated. Setting e.Cancel keeps focus in the box.
    ''' </summary>
    Private Sub txt_DtInicial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating
        Try
            If Trim(txt_DtInicial.Text) <> "" Then
                If Not CBool(Format_Data(txt_DtInicial, txt_DtInicial.Text)) Then
                    e.Cancel = True
                Else
                    '*************** ERROR PROVIDER DA DATA *****************************
                    Provider_Erro(frm_Principal.ErrorProvider, txt_DtInicial, "")
                    ' The comparison needs both values to be dates. If either box is not a date,
                    ' this box is only marked "Data inválida" and the move is not cancelled.
                    ' Example: start on day 10 and end on day 9 of the same month shows the
                    ' message and cancels.
                    If Not IsDate(txt_DtInicial.Text) OrElse Not IsDate(txt_DtFinal.Text) Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_DtInicial, "Data inválida")
                    Else
                        Provider_Erro(frm_Principal.ErrorProvider, txt_DtInicial, "")
                        'VERIFICA SE A DATA FINAL E MAIOR DATA INICIAL.
                        If CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                            MsgBox("A DATA FINAL NÃO PODE SER INFERIOR A DATA INICIAL.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            e.Cancel = True
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtFinal_GotFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.GotFocus
        Call ComFocus(txt_DtFinal, "Data Final.", 1)
    End Sub
    Private Sub txt_DtFinal_LostFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.LostFocus
        Call SemFocus(txt_DtFinal, 1)
    End Sub

    ''' <summary>
    ''' The date checks below run even when Format_Data fails, which differs from the start-date
    ''' handler, where they run only on success.
    ''' </summary>
    Private Sub txt_DtFinal_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating
        Try
            If Trim(txt_DtFinal.Text) <> "" Then
                If Not CBool(Format_Data(txt_DtFinal, txt_DtFinal.Text)) Then
                    e.Cancel = True
                Else
                    Provider_Erro(frm_Principal.ErrorProvider, txt_DtFinal, "")
                End If
                '*************** ERROR PROVIDER DA DATA *****************************
                If Not IsDate(txt_DtInicial.Text) OrElse Not IsDate(txt_DtFinal.Text) Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_DtFinal, "Data inválida")
                Else
                    Provider_Erro(frm_Principal.ErrorProvider, txt_DtFinal, "")
                    'VERIFICA SE A DATA FINAL E MAIOR DATA INICIAL.
                    If CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                        MsgBox("A DATA FINAL NÃO PODE SER INFERIOR A DATA INICIAL.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        e.Cancel = True
                    End If
                End If
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Carriage return sends TAB and every key passes through Numeros, as in the start-date box.
    ''' </summary>
    Private Sub txt_DtFinal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        If e.KeyChar = vbCr Then
            SendKeys.Send("{TAB}")
        End If
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

#Region "Geracao Arquivo Registros Paf Nfce SC - 13/02/2023"

    ''' <summary>
    ''' The confirmation comes before any check and defaults to No, so pressing Enter at the prompt
    ''' cancels. Only Yes continues to the validations below.
    ''' </summary>
    Private Sub GerarRegistrosMeiosPagamentoPafNfceSC()
        Dim resposta As MsgBoxResult
        resposta = MsgBox("Confirma geração do arquivo PAF-NFCe?", MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, My.Application.Info.Title)

        If resposta = MsgBoxResult.No Then
            Exit Sub
        End If

        Try
            If Not IsDate(txt_DtInicial.Text) Then
                MsgBox("A DATA INICIAL É OBRIGATÓRIO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            If Not IsDate(txt_DtFinal.Text) Then
                MsgBox("A DATA FINAL É OBRIGATÓRIO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' This repeats the range rule because the Validating handlers can be bypassed, for
            ' example when a box was never focused.
            If CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                MsgBox("A DATA FINAL NÃO PODE SER INFERIOR A DATA INICIAL.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' The raw text of both boxes is passed as typed, after the IsDate checks above have
            ' accepted it.
            Dim geradorRegistrosPaf As New GeracaoRegistrosPaf("2.00", _
                                                               txt_DtInicial.Text, _
                                                               txt_DtFinal.Text, _
                                                               True)

            ' The path is shown and opened only when generation returns True. Process.Start hands
            ' the path to the shell, which opens the file with its associated application.
            If geradorRegistrosPaf.GerarRegistrosMeiosPagamento() Then
                MsgBox(String.Format("Arquivo gerado com sucesso.{0}{1}CAMINHO: {2}", vbNewLine, vbNewLine, geradorRegistrosPaf.ObterCaminhoArquivoRegistroPaf()), MsgBoxStyle.Information, My.Application.Info.Title)
                Process.Start(geradorRegistrosPaf.ObterCaminhoArquivoRegistroPaf())
            End If


        Catch ex As Exception
            ' Unlike the other handlers, this passes an empty string instead of Me.Name to
            ' Trata_Erros.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

#End Region

End Class

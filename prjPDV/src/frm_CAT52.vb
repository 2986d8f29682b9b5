' Lets the user enter an initial and a final date, checks them, and calls Arquivo_MFD with "CAT52"
' and the two typed dates. On load both boxes are filled from Busca_DataHora_Servidor(1). Each
' box's Validating handler runs Format_Data and cancels the focus change when it returns False.
' The confirm handler checks the dates again with IsDate and CDate before the call, so a range is
' checked even if a box was never validated. Enter is turned into Tab so the fields can be stepped
' through by keyboard.
Imports System.ComponentModel

Public Class frm_CAT52

    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click

        Try

            'GRAVAR ARQUIVO
            If Not (IsDate(Me.txt_Inicial.Text)) Then
                MsgBox("A Data Inicial deve é Obrigatório.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            If Not (IsDate(Me.txt_Final.Text)) Then
                MsgBox("A Data Final deve é Obrigatório.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' Equal dates pass, so a one-day range is allowed. A final date one day before the
            ' initial one fails here, and the error icon goes on the initial-date box, not the
            ' final one.
            If CDate(Me.txt_Final.Text) < CDate(Me.txt_Inicial.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Inicial, "A Data Final não pode ser Menor que a Data Inicial.")
                Exit Sub
            End If

            ' Dates go on as typed text, not as the parsed values. Only Pririro exceptions are
            ' caught; any other error leaves this handler.
            Arquivo_MFD("CAT52", False, True, False, False, txt_Inicial.Text, txt_Final.Text)

        Catch ex As Pririro.PririroException
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub frm_CAT52_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            ' Both boxes start with the same value, so an unchanged form gives a range from that
            ' value to itself, which passes the order check on confirm.
            Me.txt_Inicial.Text = Busca_DataHora_Servidor(1)
            Me.txt_Final.Text = Busca_DataHora_Servidor(1)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        MyBase.Dispose()
    End Sub

    Private Sub txt_Inicial_GotFocus(sender As Object, e As EventArgs) Handles txt_Inicial.GotFocus
        ComFocus(Me.txt_Inicial, "Data Inicial.", 1)
    End Sub

    Private Sub txt_Inicial_LostFocus(sender As Object, e As EventArgs) Handles txt_Inicial.LostFocus
        SemFocus(Me.txt_Inicial, 1)
    End Sub

    Private Sub txt_Inicial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Inicial.KeyPress
        ' SendKeys moves focus on Enter, but the key is still handed on below, so code 13 also
        ' goes through Numeros.
        If e.KeyChar = Chr(13) Then SendKeys.Send("{TAB}")
        ' Whatever code Numeros returns replaces the typed character, and the box shows that
        ' character instead.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Inicial_Validating(sender As Object, e As CancelEventArgs) Handles txt_Inicial.Validating
        Try

            ' An empty box only gets the error icon and is not cancelled, so focus may leave it;
            ' the IsDate check on confirm still stops the run.
            If Me.txt_Inicial.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Inicial, "A Data Inicial é Obrigatório.")
                Exit Sub
            Else
                ' Text made only of spaces skips formatting and leaves any earlier error icon as
                ' it was.
                If Not Trim(Me.txt_Inicial.Text) = "" Then
                    If Format_Data(txt_Inicial, txt_Inicial.Text) = False Then
                        ' Cancelling keeps focus in this box until Format_Data accepts the text.
                        e.Cancel = True
                    Else
                        ' The empty message clears any error icon set earlier on this box,
                        ' including the order error from confirm.
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Inicial, "")
                    End If
                End If
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Final_GotFocus(sender As Object, e As EventArgs) Handles txt_Final.GotFocus
        ComFocus(Me.txt_Final, "Data Final.", 1)
    End Sub

    Private Sub txt_Final_LostFocus(sender As Object, e As EventArgs) Handles txt_Final.LostFocus
        SemFocus(Me.txt_Final, 1)
    End Sub

    Private Sub txt_Final_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Final.KeyPress
        If e.KeyChar = Chr(13) Then SendKeys.Send("{TAB}")
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Final_Validating(sender As Object, e As CancelEventArgs) Handles txt_Final.Validating
        Try
            ' Follows the same rules as the initial-date box: an empty box is only flagged, spaces
            ' skip formatting, and a failed format keeps focus here.
            If Me.txt_Final.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Final, "A Data Final é Obrigatório.")
                Exit Sub
            Else
                If Not Trim(Me.txt_Final.Text) = "" Then
                    If Format_Data(txt_Final, txt_Final.Text) = False Then
                        e.Cancel = True
                    Else
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Final, "")
                    End If
                End If
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Inicial_TextChanged(sender As Object, e As EventArgs) Handles txt_Inicial.TextChanged

    End Sub
End Class

' Validation and lookup handlers for the company and branch code boxes on the Sintegra export
' form. Each Validating handler checks a numeric code against its database table, shows the
' description in a label, and either clears the error mark or sets one and keeps focus. The branch
' query also reads the company box, so the branch lookup depends on the company box already
' holding a code. Lookup buttons, and a search key on the branch box, open search forms. Errors go
' to Trata_Erros with the handler's name.
Imports System.ComponentModel
Partial Public Class frm_Exportar_Sintegra
    Inherits System.Windows.Forms.Form

    Private Sub txt_Empresa_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txt_Empresa.Validating

        Try

            ' When the box holds the shared value Variaveis.txt_DescCampo, it is left unchecked
            ' and the label and error mark are not changed.
            If txt_Empresa.Text = Variaveis.txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Empresa.Text) Then

                Variaveis.st_Status.Text = "Aguarde... Pesquisando Empresa."
                ' Lets the status text repaint before the blocking query runs.
                Application.DoEvents()

                Dim Rs As New ADODB.Recordset
                Dim SQL As String

                Rs.ActiveConnection = Variaveis.CnBanco
                ' The value 3 is ADO's client-side cursor, which gives the real row count that the
                ' RecordCount test below relies on.
                Rs.CursorLocation = 3
                SQL = "SELECT CD_EMPRESA, DS_EMPRESA FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = " & txt_Empresa.Text
                Rs.Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                SQL = String.Empty

                If Rs.RecordCount = 0 Then

                    Provider_Erro(Variaveis.ErrorProvider, txt_Empresa, "Nenhuma Empresa com este Código.")

                    ' Cancelling keeps focus in the box until a code that exists is entered.
                    e.Cancel = True

                Else

                    lbl_Empresa.Text = Rs.Fields("DS_EMPRESA").Value

                    Provider_Erro(Variaveis.ErrorProvider, txt_Empresa, "")

                End If

                Rs.Close()
                Rs = Nothing

            Else

                lbl_Empresa.Text = ""

                ' A non-numeric entry sets the error mark but does not cancel, so focus may still
                ' leave the box.
                Provider_Erro(Variaveis.ErrorProvider, txt_Empresa, "Código da Empresa é Obrigatório.")

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_Empresa_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Empresa.Click

        Try

            ' Stores this form's name in the shared Variaveis.frm_Nome before Centra_Pesquisa is
            ' called.
            Variaveis.frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqEmpresa, "frm_Empresa", False)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Filial_GotFocus(sender As Object, e As EventArgs) Handles txt_Filial.GotFocus
        ComFocus(txt_Filial, "Código da Filial.", 1)
    End Sub

    Private Sub txt_Filial_LostFocus(sender As Object, e As EventArgs) Handles txt_Filial.LostFocus
        SemFocus(txt_Filial, 1)
    End Sub

    Private Sub txt_Filial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Filial.KeyPress
        ' Each keystroke's character code is passed through Numeros, and the result replaces the
        ' typed character.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Filial_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txt_Filial.KeyDown
        Try
            ' Pressing the key set in Variaveis.Cd_Campo_Pesq opens the branch search, just as
            ' clicking its button does.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                btn_Filial_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Filial_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txt_Filial.Validating

        Try

            ' An empty box is flagged without cancelling, so focus can still leave it.
            If txt_Filial.Text = "" Then
                Provider_Erro(Variaveis.ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")
                Exit Sub
            ElseIf txt_Filial.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Filial.Text) Then

                Variaveis.st_Status.Text = "Aguarde... Pesquisando Filial."
                Application.DoEvents()

                Dim Rs As New ADODB.Recordset
                Dim SQL As String

                Rs.ActiveConnection = Variaveis.CnBanco
                Rs.CursorLocation = 3

                ' Both codes go into the query as typed. A company box that does not hold a number
                ' makes the query fail, and the Catch handles the error.
                SQL = "SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS " & _
                      "WHERE CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text


                Rs.Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                SQL = String.Empty

                If Rs.RecordCount = 0 Then

                    Provider_Erro(Variaveis.ErrorProvider, txt_Filial, "Nenhuma Filial com este Código")

                    ' As with the company box, an unknown code keeps focus in the branch box.
                    e.Cancel = True

                Else

                    lbl_Filial.Text = Rs.Fields("DS_FILIAL").Value
                    Provider_Erro(Variaveis.ErrorProvider, txt_Filial, "")

                End If

                Rs.Close()
                Rs = Nothing

            Else

                lbl_Filial.Text = ""
                Provider_Erro(Variaveis.ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")

            End If


        Catch ex As Exception
            ' The message includes the handler's own name, found through reflection, so the log
            ' shows which event failed.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_Filial_Click(sender As Object, e As EventArgs) Handles btn_Filial.Click
        Try

            Variaveis.frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqFilial, "frm_Filial", False)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

End Class

' Handles the date range, company and branch fields of the accounting export form. Each box passes
' typed characters through Numeros, calls ComFocus and SemFocus as focus enters and leaves, and
' checks its value in Validating. The date checks reformat the entry with Format_Data and copy it
' into the other end of the range when that end is not yet a valid date. Company and branch codes
' are looked up over the shared connection CnBanco, and the description found is shown in the
' label beside the box. The search key or the buttons open a lookup form, and handler errors go to
' Trata_Erros with the handler name.
Imports ADODB
Imports System.Windows.Forms

Partial Public Class frm_Exportar_Contabilidade
    Inherits System.Windows.Forms.Form

    Private Sub btn_Sair_Click(sender As System.Object, e As System.EventArgs) Handles btn_Sair.Click

        Try
            ' The key name from Busca_Descricao_Tecla is wrapped in braces, the SendKeys syntax
            ' for a named key, so the exit key is sent as a keystroke instead of the form being
            ' closed directly.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")

        Catch ex As Exception
            ' The reflected method name is added to the message, so the error report names the
            ' handler that failed.
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    Private Sub txt_DtInicial_GotFocus(sender As Object, e As System.EventArgs) Handles txt_DtInicial.GotFocus

        Call ComFocus(Me.txt_DtInicial, "Data Inicial.", 0)

    End Sub

    Private Sub txt_DtInicial_LostFocus(sender As Object, e As System.EventArgs) Handles txt_DtInicial.LostFocus

        Call SemFocus(Me.txt_DtInicial, 1)

    End Sub

    Private Sub txt_DtInicial_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtInicial.KeyPress

        ' Numeros receives the character code, and its result replaces the typed character, so
        ' this function decides what the date box accepts.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_DtInicial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating

        Try
            ' An empty box only shows the error icon and leaves without setting e.Cancel, so focus
            ' can still move away.
            If Me.txt_DtInicial.Text = "" Then
                Call Provider_Erro(ErrorProvider, Me.txt_DtInicial, "A Data Inicial é Obrigatório.")

                Exit Sub
            End If

            If Trim(Me.txt_DtInicial.Text) <> "" Then
                ' If Format_Data returns False, e.Cancel keeps focus in the box until the date is
                ' corrected.
                If Not Format_Data(Me.txt_DtInicial, Me.txt_DtInicial.Text) Then
                    e.Cancel = True

                    Exit Sub
                Else
                    ' Once the start date is accepted, a blank or invalid end date is filled with
                    ' the same value, so the range always has two usable ends.
                    If Not IsDate(Me.txt_DtFinal.Text) Then
                        Me.txt_DtFinal.Text = Me.txt_DtInicial.Text
                    End If
                End If
            Else
                ' This branch is reached only when the text is whitespace, since a truly empty box
                ' exited above.
                Me.txt_DtFinal.Text = ""
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    Private Sub txt_DtFinal_GotFocus(sender As Object, e As System.EventArgs) Handles txt_DtFinal.GotFocus

        Call ComFocus(Me.txt_DtFinal, "Data Final.", 0)

    End Sub

    Private Sub txt_DtFinal_LostFocus(sender As Object, e As System.EventArgs) Handles txt_DtFinal.LostFocus

        Call SemFocus(Me.txt_DtFinal, 1)

    End Sub

    Private Sub txt_DtFinal_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtFinal.KeyPress

        ' The same Numeros filter as the start date, so both ends accept the same characters.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_DtFinal_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating

        Try
            If Me.txt_DtFinal.Text = "" Then
                Call Provider_Erro(ErrorProvider, Me.txt_DtFinal, "A Data Final é Obrigatório.")

                Exit Sub
            End If

            If Trim(Me.txt_DtFinal.Text) <> "" Then
                If Not Format_Data(Me.txt_DtFinal, Me.txt_DtFinal.Text) Then
                    e.Cancel = True

                    Exit Sub
                Else
                    ' Mirrors the start date rule in the other direction: an accepted end date
                    ' fills a missing start date.
                    If Not IsDate(Me.txt_DtInicial.Text) Then
                        Me.txt_DtInicial.Text = Me.txt_DtFinal.Text
                    End If
                End If
            Else
                ' Whitespace-only input is cleared to an empty string.
                Me.txt_DtFinal.Text = ""
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    Private Sub txt_Empresa_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Empresa.GotFocus

        Try
            ' Unlike the date boxes, the last argument here is 1.
            Call ComFocus(Me.txt_Empresa, "Código da Empresa.", 1)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    Private Sub txt_Empresa_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Empresa.LostFocus

        Try
            Call SemFocus(Me.txt_Empresa, 1)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    Private Sub txt_Empresa_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Empresa.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_Empresa_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Empresa.KeyDown

        Try
            ' Pressing the key held in Cd_Campo_Pesq opens the same lookup as the button. The
            ' KeyEventArgs is passed on as a plain EventArgs.
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Empresa_Click(sender, e)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    Private Sub txt_Empresa_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Empresa.Validating

        Try
            ' When the text equals txt_DescCampo, the lookup is skipped and no error is set.
            If Me.txt_Empresa.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(Me.txt_Empresa.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Empresa."
                ' DoEvents lets the status bar repaint before the query blocks the UI thread.
                Application.DoEvents()

                Dim Sql As String
                Dim Rst_Empresa_SQL As New Recordset

                With Rst_Empresa_SQL
                    .ActiveConnection = CnBanco
                    ' A client-side cursor makes RecordCount hold the real row count, which the
                    ' check below depends on.
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' The code is appended as a number literal. For example, "12" gives WHERE
                ' CD_EMPRESA = 12. Only text that passed IsNumeric reaches here.
                Sql = "SELECT CD_EMPRESA, " & _
                      "DS_EMPRESA " & _
                      "FROM DBO.TBL_EMPRESAS " & _
                      "WHERE CD_EMPRESA = " & Me.txt_Empresa.Text

                Rst_Empresa_SQL.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                Sql = String.Empty

                ' With no matching row, the error is shown and e.Cancel keeps focus on the box.
                If Rst_Empresa_SQL.RecordCount = 0 Then
                    Call Provider_Erro(ErrorProvider, Me.txt_Empresa, "Nenhuma Empresa com este Código.")

                    e.Cancel = True
                Else
                    Me.lbl_Empresa.Text = Rst_Empresa_SQL.Fields("DS_EMPRESA").Value
                    ' An empty message replaces any earlier error on the box after a successful
                    ' lookup.
                    Call Provider_Erro(ErrorProvider, Me.txt_Empresa, "")
                End If

                ' The recordset is closed and released on both branches. An exception skips this
                ' step and goes to Trata_Erros.
                Rst_Empresa_SQL.Close()
                Rst_Empresa_SQL = Nothing
            Else
                ' Blank or non-numeric input clears the label and shows the error, but does not
                ' cancel, so focus can leave.
                Me.lbl_Empresa.Text = ""

                Call Provider_Erro(ErrorProvider, Me.txt_Empresa, "Código da Empresa é Obrigatório.")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    Private Sub btn_Empresa_Click(sender As System.Object, e As System.EventArgs) Handles btn_Empresa.Click

        Try
            ' frm_Nome is set before Centra_Pesquisa is called, so it holds this form's name while
            ' the company lookup is open.
            frm_Nome = Me.Name

            Call Centra_Pesquisa(frm_PesqEmpresa, "frm_Empresa", False)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    Private Sub txt_Filial_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Filial.GotFocus

        Call ComFocus(Me.txt_Filial, "Código da Filial.", 1)

    End Sub

    Private Sub txt_Filial_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Filial.LostFocus

        Call SemFocus(Me.txt_Filial, 1)

    End Sub

    Private Sub txt_Filial_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Filial.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_Filial_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Filial.KeyDown

        Try
            ' Same search key as the company box, routed to the branch lookup.
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Filial_Click(sender, e)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    Private Sub txt_Filial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Filial.Validating

        Try
            ' Unlike the company box, an empty branch code is handled here first, clearing the
            ' label and returning without cancelling.
            If Me.txt_Filial.Text = "" Then
                Call Provider_Erro(ErrorProvider, Me.txt_Filial, "Código da Filial é Obrigatório.")
                Me.lbl_Filial.Text = ""

                Exit Sub
            End If

            If Me.txt_Filial.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(Me.txt_Filial.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Filial."
                Application.DoEvents()

                Dim Sql As String
                Dim Rst_Filial_SQL As New Recordset

                With Rst_Filial_SQL
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' The branch must belong to the company in Codigo_Empresa, not simply the one
                ' typed in txt_Empresa. For example, branch 3 under company 12 gives CD_FILIAL = 3
                ' AND CD_EMPRESA = 12.
                Sql = "SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & Me.txt_Filial.Text & " AND CD_EMPRESA = " & Codigo_Empresa

                Rst_Filial_SQL.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                Sql = String.Empty

                ' The same branch code under another company counts as not found and holds focus
                ' here.
                If Rst_Filial_SQL.RecordCount = 0 Then
                    Call Provider_Erro(ErrorProvider, Me.txt_Filial, "Nenhuma Filial com este Código")

                    e.Cancel = True
                Else
                    Me.lbl_Filial.Text = Rst_Filial_SQL.Fields("DS_FILIAL").Value
                    Call Provider_Erro(ErrorProvider, Me.txt_Filial, "")
                End If

                ' The recordset is released only on the normal path, as in the company lookup.
                Rst_Filial_SQL.Close()
                Rst_Filial_SQL = Nothing
            Else
                ' This branch is reached for non-empty text that is not numeric.
                Me.lbl_Filial.Text = ""

                Call Provider_Erro(ErrorProvider, Me.txt_Filial, "Código da Filial é Obrigatório.")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    Private Sub btn_Filial_Click(sender As System.Object, e As System.EventArgs) Handles btn_Filial.Click

        Try
            ' Sets frm_Nome the same way as the company button before opening the branch lookup.
            frm_Nome = Me.Name

            Call Centra_Pesquisa(frm_PesqFilial, "frm_Filial", False)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

End Class

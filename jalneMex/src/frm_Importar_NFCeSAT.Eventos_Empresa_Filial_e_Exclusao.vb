' Handles the events of a NFC-e/SAT import form's company, branch, date-range and printer fields,
' and of its delete-movements panel. The company, branch and printer boxes follow one pattern. A
' typed code is looked up through the shared ADODB connection in Variaveis.CnBanco, and the
' description goes to the matching label. An unknown code sets an ErrorProvider message and
' cancels validation, so focus stays in the box. The search key or the side button opens a search
' form, after the shared frm_Nome is set. The two date boxes fill each other so a range always has
' both ends, and the delete buttons hand off to Excluir_Movimentos.
Imports ADODB
Imports dalroLor_Repositorio
Imports System.Globalization
Imports nMivorio.IntegradorAccera.DAL.Models


Partial Public Class frm_Importar_NFCeSAT
    Inherits System.Windows.Forms.Form

    Private Sub txt_Empresa_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Empresa.Validating
        Try
            ' When the box holds exactly Variaveis.txt_DescCampo, nothing is searched, and the
            ' label and error indicator keep their current state.
            If txt_Empresa.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If

            ' Non-numeric text, including an empty box, takes the Else branch below: the label and
            ' the error are cleared, and focus may leave.
            If IsNumeric(txt_Empresa.Text) = True Then
                Variaveis.st_Status.Text = "Aguarde... Pesquisando Empresa."
                ' Lets the status text repaint before the query blocks the UI thread.
                Application.DoEvents()

                Dim Rst As New Recordset
                Rst.ActiveConnection = Variaveis.CnBanco
                ' A client-side cursor makes RecordCount return the real row count, which the zero
                ' test below relies on.
                Rst.CursorLocation = CursorLocationEnum.adUseClient

                ' CDec followed by InvariantCulture formatting writes the code with a period as
                ' the decimal separator whatever the machine locale. For example, "12" becomes 12,
                ' and under a comma-decimal locale "1,5" becomes 1.5.
                Dim Sql As String = ("SELECT CD_EMPRESA, DS_EMPRESA FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = " & CDec(txt_Empresa.Text).ToString(CultureInfo.InvariantCulture))

                Rst.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                Sql = String.Empty

                ' No row means an unknown code: the message is shown and e.Cancel keeps focus in
                ' the box until it is corrected.
                If Rst.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_Empresa, "Nenhuma Empresa com este Código.")
                    e.Cancel = True
                Else
                    lbl_Empresa.Text = Rst("DS_EMPRESA").Value
                    ' An empty message clears any error left by an earlier failed lookup.
                    Provider_Erro(ErrorProvider, txt_Empresa, "")
                End If

                Rst.Close()
                Rst = Nothing
            Else
                lbl_Empresa.Text = ""
                Provider_Erro(ErrorProvider, txt_Empresa, "")
            End If
        Catch ex As Exception
            ' Any exception is reported with the handler's name and swallowed; e.Cancel stays
            ' unset, so focus is free to move on.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Empresa_GotFocus(sender As Object, e As EventArgs) Handles txt_Empresa.GotFocus
        ComFocus(txt_Empresa, "Código da Empresa.", 1)
    End Sub

    Private Sub txt_Empresa_LostFocus(sender As Object, e As EventArgs) Handles txt_Empresa.LostFocus
        SemFocus(txt_Empresa, 1)
    End Sub

    Private Sub txt_Empresa_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Empresa.KeyPress
        ' Each typed character code is passed through NumerosP, and the returned code replaces the
        ' key the box receives.
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Empresa_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Empresa.KeyDown
        Try
            ' Pressing the key code held in Variaveis.Cd_Campo_Pesq opens the same search as the
            ' side button; the KeyEventArgs is passed on as plain EventArgs.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                btn_Empresa_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Empresa_Click(sender As Object, e As EventArgs) Handles btn_Empresa.Click
        Try
            ' frm_Nome is set before Centra_Pesquisa runs, so the value is in place when the
            ' search form opens; the suffix differs for each button that opens a search.
            frm_Nome = Me.Name & "_Empresa_PDV"
            ' The second argument is a fixed form name rather than frm_Nome, unlike the printer
            ' search below.
            Centra_Pesquisa(frm_PesqEmpresa, "frm_Importar_Arquivo_MFD_PDV_Cotepe", False)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Filial_GotFocus(sender As Object, e As EventArgs) Handles txt_Filial.GotFocus
        ComFocus(txt_Filial, "Código da Filial.", 1)
    End Sub

    Private Sub txt_Filial_LostFocus(sender As Object, e As EventArgs) Handles txt_Filial.LostFocus
        SemFocus(txt_Filial, 1)
    End Sub

    Private Sub txt_Filial_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Filial.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Filial_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Filial.KeyDown
        Try
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                ' Same search-key shortcut as the company box, routed to the branch search.
                btn_Filial_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Filial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Filial.Validating
        Try
            If txt_Filial.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If

            ' Mirrors the company lookup. The branch code alone filters the query; the value in
            ' the company box is not used.
            If IsNumeric(txt_Filial.Text) = True Then
                Variaveis.st_Status.Text = "Aguarde... Pesquisando Empresa."
                Application.DoEvents()

                Dim Rst As New Recordset
                Rst.ActiveConnection = Variaveis.CnBanco
                Rst.CursorLocation = CursorLocationEnum.adUseClient

                Dim Sql As String = ("SELECT CD_FILIAL, DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & CDec(txt_Filial.Text).ToString(CultureInfo.InvariantCulture))

                Rst.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                Sql = String.Empty

                ' An unknown branch code keeps focus in the box, in the same way as for the
                ' company.
                If Rst.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_Filial, "Nenhuma Filial com este Código.")
                    e.Cancel = True
                Else
                    lbl_Filial.Text = Rst("DS_FILIAL").Value
                    Provider_Erro(ErrorProvider, txt_Filial, "")
                End If

                Rst.Close()
                Rst = Nothing
            Else
                lbl_Filial.Text = ""
                Provider_Erro(ErrorProvider, txt_Filial, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Filial_Click(sender As Object, e As EventArgs) Handles btn_Filial.Click
        Try
            ' frm_Nome gets the branch suffix before the branch search form is opened.
            frm_Nome = Me.Name & "_Filial"
            Centra_Pesquisa(frm_PesqFilial, "frm_Importar_Arquivo_MFD_PDV_Cotepe", False)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_DtInicial_GotFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.GotFocus
        ComFocus(txt_DtInicial, "Data Inicial.", 0)
    End Sub

    Private Sub txt_DtInicial_LostFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.LostFocus
        SemFocus(txt_DtInicial, 1)
    End Sub

    Private Sub txt_DtInicial_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        ' Uses Numeros rather than NumerosP to filter typed keys in the date boxes.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtInicial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating
        Try
            ' An empty box only shows the required-field message; e.Cancel is not set, so focus
            ' can still leave.
            If txt_DtInicial.Text = "" Then
                Provider_Erro(ErrorProvider, txt_DtInicial, "A Data Inicial é Obrigatório.")
                Exit Sub
            End If

            ' Whitespace-only text gets past the empty check above and falls to the Else branch,
            ' which clears the final date.
            If Not Trim(txt_DtInicial.Text) = "" Then
                ' Format_Data both checks and rewrites the text; a false result cancels validation
                ' so an invalid date cannot be left behind.
                If Not Format_Data(txt_DtInicial, txt_DtInicial.Text) Then
                    e.Cancel = True
                    Exit Sub
                End If

                ' If the final date is not yet a valid date, it takes the initial date, so the
                ' range covers that single day.
                If Not IsDate(txt_DtFinal.Text) Then
                    txt_DtFinal.Text = txt_DtInicial.Text
                End If
            Else
                txt_DtFinal.Text = ""
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_DtFinal_GotFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.GotFocus
        ComFocus(txt_DtFinal, "Data Final.", 0)
    End Sub

    Private Sub txt_DtFinal_LostFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.LostFocus
        SemFocus(txt_DtFinal, 1)
    End Sub

    Private Sub txt_DtFinal_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtFinal_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating
        Try
            If txt_DtFinal.Text = "" Then
                Provider_Erro(ErrorProvider, txt_DtFinal, "A Data Final é Obrigatório.")
                Exit Sub
            End If

            ' For the final date, whitespace-only text clears this same box in the Else branch.
            If Not Trim(txt_DtFinal.Text) = "" Then
                If Not Format_Data(txt_DtFinal, txt_DtFinal.Text) Then
                    e.Cancel = True
                    Exit Sub
                End If

                ' The reverse fill: a valid final date also becomes the initial date when that box
                ' holds no valid date.
                If Not IsDate(txt_DtInicial.Text) Then
                    txt_DtInicial.Text = txt_DtFinal.Text
                End If
            Else
                txt_DtFinal.Text = ""
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Impressora_Movimento_GotFocus(sender As Object, e As EventArgs) Handles txt_Impressora_Movimento.GotFocus
        ComFocus(txt_Impressora_Movimento, "Código da Impressora.", 1)
    End Sub

    Private Sub txt_Impressora_Movimento_LostFocus(sender As Object, e As EventArgs) Handles txt_Impressora_Movimento.LostFocus
        SemFocus(txt_Impressora_Movimento, 1)
    End Sub

    Private Sub txt_Impressora_Movimento_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Impressora_Movimento.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Impressora_Movimento_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Impressora_Movimento.Validating
        Try
            ' Non-numeric text other than an empty box leaves at once, touching neither the label
            ' nor the error indicator.
            If txt_Impressora_Movimento.Text <> "" AndAlso Not IsNumeric(txt_Impressora_Movimento.Text) Then
                Exit Sub
            End If

            ' The same Variaveis.txt_DescCampo early exit as the other code boxes.
            If txt_Impressora_Movimento.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If

            ' Reached only with numeric text or an empty box, because of the early exit above.
            If IsNumeric(txt_Impressora_Movimento.Text) = True Then
                Variaveis.st_Status.Text = "Aguarde... Pesquisando Impressora."
                Application.DoEvents()

                Dim Rst As New Recordset
                Rst.ActiveConnection = Variaveis.CnBanco
                Rst.CursorLocation = CursorLocationEnum.adUseClient

                ' The view returns branch and company columns as well, but only DS_IMPRESSORA is
                ' read here.
                Dim Sql As String = ("SELECT CD_IMPRESSORA, DS_IMPRESSORA, CD_FILIAL, CD_EMPRESA, DS_FILIAL, DS_EMPRESA FROM DBO.SEL_PDV_IMPRESSORAS WHERE CD_IMPRESSORA  = " & CDec(txt_Impressora_Movimento.Text).ToString(CultureInfo.InvariantCulture))

                Rst.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                Sql = String.Empty

                ' An unknown printer code keeps focus in the box through e.Cancel.
                If Rst.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_Impressora_Movimento, "Nenhum Registro com este Código")
                    e.Cancel = True
                Else
                    lbl_Impressora_Movimento.Text = Rst("DS_IMPRESSORA").Value
                    Provider_Erro(ErrorProvider, txt_Impressora_Movimento, "")
                End If

                Rst.Close()
                Rst = Nothing
            Else
                ' Only an empty box reaches this branch. It gets the required-field message, but
                ' focus is still allowed to leave.
                lbl_Impressora_Movimento.Text = ""
                Provider_Erro(ErrorProvider, txt_Impressora_Movimento, "Código da Impressora é Obrigatório.")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Impressora_Movimento_Click(sender As Object, e As EventArgs) Handles btn_Impressora_Movimento.Click
        Try
            ' Here frm_Nome is itself passed to Centra_Pesquisa as the form name, after the
            ' delete-data suffix is added.
            frm_Nome = Me.Name & "_Exclusao_Dados"
            Centra_Pesquisa(frm_PesqPDV_Impressoras, frm_Nome, False)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_ExcluirDados_Click(sender As Object, e As EventArgs) Handles btn_ExcluirDados.Click

        ' Each click flips the delete panel between shown and hidden.
        If gb_ExcluirDados.Visible = True Then
            gb_ExcluirDados.Visible = False
        Else
            gb_ExcluirDados.Visible = True
        End If

    End Sub

    Private Sub btn_ExecutarExclusao_Click(sender As Object, e As EventArgs) Handles btn_ExecutarExclusao.Click

        ' The full-delete button passes True to Excluir_Movimentos; the partial-delete button
        ' below passes False.
        Excluir_Movimentos(True)

    End Sub

    Private Sub btn_ExecutarExclusaoParcial_Click(sender As Object, e As EventArgs) Handles btn_ExecutarExclusaoParcial.Click

        Excluir_Movimentos(False)

    End Sub

End Class

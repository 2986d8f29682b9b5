' Handles focus, keystroke and validation events for the spouse, employment, work-address,
' financial and billing text boxes of frm_Clientes, plus two report buttons. Most boxes run the
' same cycle: GotFocus passes a prompt to ComFocus, KeyPress swaps the typed character for what
' Numeros, NumerosD or Letras returns, LostFocus calls SemFocus, and Validating checks or
' reformats the text. When a date, phone number or city code is rejected, Validating sets e.Cancel
' to keep focus in the box, and problems are reported through Provider_Erro on
' frm_Principal.ErrorProvider. Several handlers return at once when the text equals txt_DescCampo.
' Each Try block passes failures to Trata_Erros, and the city box queries the database through an
' ADO recordset on CnBanco.
Imports Mivorio.Empresarial.Classes
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Entities

Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Bibliotecas.Gerais
Imports Mivorio.Empresarial.Bibliotecas.ViaCep

Imports System.ComponentModel

Imports System.Reflection

Partial Public Class frm_Clientes
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs Formata_Campos when the financing value loses focus. Formata_Campos takes no argument,
    ''' so it is not told which box raised the event.
    ''' </summary>
    Private Sub txt_VlFinanciamento_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_VlFinanciamento.Validating

        Try

            ' Text equal to txt_DescCampo ends the handler before any formatting. The other value,
            ' CEP, city, phone and CPF validators make the same check.
            If txt_VlFinanciamento.Text = txt_DescCampo Then
                Exit Sub
            End If

            Formata_Campos()

        Catch ex As Exception
            ' Each catch block builds the same report: the exception message, a line break, and
            ' the handler's name read through reflection, followed by the form's Name.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_VlAluguel_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_VlAluguel.GotFocus
        ComFocus(txt_VlAluguel, "Valor de Aluguel.")
    End Sub

    ''' <summary>
    ''' NumerosD gets the key code and the text of ActiveControl, which is the focused control
    ''' rather than sender, and its result replaces the typed character.
    ''' </summary>
    Private Sub txt_VlAluguel_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlAluguel.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub

    Private Sub txt_VlAluguel_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_VlAluguel.LostFocus
        SemFocus(txt_VlAluguel)
    End Sub

    ''' <summary>
    ''' Behaves like the financing validator: returns on txt_DescCampo, otherwise calls
    ''' Formata_Campos.
    ''' </summary>
    Private Sub txt_VlAluguel_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_VlAluguel.Validating

        Try

            If txt_VlAluguel.Text = txt_DescCampo Then
                Exit Sub
            End If

            Formata_Campos()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Emprego_Anterior_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Emprego_Anterior.GotFocus
        ComFocus(txt_Emprego_Anterior, "Emprego Anterior.")
    End Sub

    Private Sub txt_Emprego_Anterior_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Emprego_Anterior.LostFocus
        SemFocus(txt_Emprego_Anterior)
    End Sub

    Private Sub txt_DtAdmissao_Conjuge_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtAdmissao_Conjuge.GotFocus
        ComFocus(txt_DtAdmissao_Conjuge, "Data de Admissão.")
    End Sub

    Private Sub txt_DtAdmissao_Conjuge_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtAdmissao_Conjuge.LostFocus
        SemFocus(txt_DtAdmissao_Conjuge)
    End Sub

    Private Sub txt_DtAdmissao_Conjuge_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtAdmissao_Conjuge.KeyPress
        ' Numeros receives the key as an integer code, and its result replaces e.KeyChar, so any
        ' key it maps to another code never reaches the box.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Validates the spouse's admission date, and the two date validators below follow the same
    ''' steps. Text that is not blank goes to Format_Data, and a result that converts to False
    ''' cancels the event, so focus stays in the box.
    ''' </summary>
    Private Sub txt_DtAdmissao_Conjuge_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtAdmissao_Conjuge.Validating

        Try

            If Trim(txt_DtAdmissao_Conjuge.Text) <> "" Then

                ' Format_Data gets both the box and its text, and CBool turns its return value
                ' into the pass/fail test.
                If Not CBool(Format_Data(txt_DtAdmissao_Conjuge, txt_DtAdmissao_Conjuge.Text)) Then
                    e.Cancel = True
                    Exit Sub
                End If

            Else

                ' Blank text is accepted without Cancel, and Provider_Erro is called with no
                ' message, the form used on every path here that accepts the input.
                Provider_Erro(frm_Principal.ErrorProvider, txt_DtAdmissao_Conjuge)

            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Tempo_Residencia_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Tempo_Residencia.GotFocus
        ComFocus(txt_Tempo_Residencia, "Tempo de Residência.")
    End Sub

    Private Sub txt_Tempo_Residencia_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Tempo_Residencia.LostFocus
        SemFocus(txt_Tempo_Residencia)
    End Sub

    Private Sub txt_DtNascimento_Conjuge_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtNascimento_Conjuge.GotFocus
        ComFocus(txt_DtNascimento_Conjuge, "Data de Nascimento.")
    End Sub

    Private Sub txt_DtNascimento_Conjuge_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtNascimento_Conjuge.LostFocus
        SemFocus(txt_DtNascimento_Conjuge)
    End Sub

    Private Sub txt_DtNascimento_Conjuge_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtNascimento_Conjuge.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Same as the admission-date validator: non-blank text must pass Format_Data or focus is held,
    ''' and blank text is accepted.
    ''' </summary>
    Private Sub txt_DtNascimento_Conjuge_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtNascimento_Conjuge.Validating

        Try

            If Trim(txt_DtNascimento_Conjuge.Text) <> "" Then

                If Not CBool(Format_Data(txt_DtNascimento_Conjuge, txt_DtNascimento_Conjuge.Text)) Then
                    e.Cancel = True
                    Exit Sub
                End If

            Else

                Provider_Erro(frm_Principal.ErrorProvider, txt_DtNascimento_Conjuge)

            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_DtRegistro_Junta_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtRegistro_Junta.GotFocus
        ComFocus(txt_DtRegistro_Junta, "Data de Registro Junta Comercial.")
    End Sub

    Private Sub txt_DtRegistro_Junta_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtRegistro_Junta.LostFocus
        SemFocus(txt_DtRegistro_Junta)
    End Sub

    Private Sub txt_DtRegistro_Junta_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtRegistro_Junta.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Same date rule for the commercial registry date.
    ''' </summary>
    Private Sub txt_DtRegistro_Junta_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtRegistro_Junta.Validating

        Try

            If Trim(txt_DtRegistro_Junta.Text) <> "" Then

                If Not CBool(Format_Data(txt_DtRegistro_Junta, txt_DtRegistro_Junta.Text)) Then
                    e.Cancel = True
                    Exit Sub
                End If

            Else

                Provider_Erro(frm_Principal.ErrorProvider, txt_DtRegistro_Junta)

            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Profissao_Conjuge_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Profissao_Conjuge.GotFocus
        ComFocus(txt_Profissao_Conjuge, "Profissão.")
    End Sub

    Private Sub txt_Profissao_Conjuge_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Profissao_Conjuge.LostFocus
        SemFocus(txt_Profissao_Conjuge)
    End Sub

    Private Sub txt_Empresa_Conjuge_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Empresa_Conjuge.GotFocus
        ComFocus(txt_Empresa_Conjuge, "Empresa de Trabalho.")
    End Sub

    Private Sub txt_Empresa_Conjuge_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Empresa_Conjuge.LostFocus
        SemFocus(txt_Empresa_Conjuge)
    End Sub

    Private Sub txt_CEP_Trabalho_Conjuge_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_CEP_Trabalho_Conjuge.GotFocus
        ' The CEP and city boxes pass an extra 1 to ComFocus, and their LostFocus handlers pass
        ' the same 1 to SemFocus.
        ComFocus(txt_CEP_Trabalho_Conjuge, "Número do CEP de Trabalho.", 1)
    End Sub

    Private Sub txt_CEP_Trabalho_Conjuge_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_CEP_Trabalho_Conjuge.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_CEP_Trabalho_Conjuge_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_CEP_Trabalho_Conjuge.LostFocus
        SemFocus(txt_CEP_Trabalho_Conjuge, 1)
    End Sub

    ''' <summary>
    ''' A CEP counts as complete when it has 8 characters once dashes are removed. A complete CEP is
    ''' stored in CEP_Trabalho_Conjuge and passed to Get_CEP to fill the work city, label,
    ''' neighbourhood and street boxes. Other input only sets an error, and focus is never held.
    ''' </summary>
    Private Sub txt_CEP_Trabalho_Conjuge_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_CEP_Trabalho_Conjuge.Validating

        Try

            If txt_CEP_Trabalho_Conjuge.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' For example, "01310-100" becomes "01310100", which has 8 characters. Only "-" is
            ' removed, so a CEP typed with a dot fails this length test.
            If Len(Replace(txt_CEP_Trabalho_Conjuge.Text, "-", "")) = 8 Then

                ' The value is saved exactly as typed, dash included, before Get_CEP runs.
                CEP_Trabalho_Conjuge = txt_CEP_Trabalho_Conjuge.Text

                ' Get_CEP gets the CEP box, the city code box, the city label, the neighbourhood
                ' and street boxes, Ds_UF and two False flags.
                Call Get_CEP(txt_CEP_Trabalho_Conjuge,
                             txt_Cidade_Trabalho_Conjuge,
                             lbl_Cidade_Trabalho_Conjuge,
                             txt_Bairro_Trabalho_Conjuge,
                             txt_Endereco_Trabalho_Conjuge, Ds_UF, False, False)

            Else

                ' Blank input gets the no-message call and any other wrong length gets an explicit
                ' message. Neither sets e.Cancel.
                If Trim(txt_CEP_Trabalho_Conjuge.Text) = "" Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_CEP_Trabalho_Conjuge)
                Else
                    Provider_Erro(frm_Principal.ErrorProvider, txt_CEP_Trabalho_Conjuge, "Número do CEP Informado é Inválido.")
                End If

            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Cidade_Trabalho_Conjuge_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cidade_Trabalho_Conjuge.GotFocus
        ComFocus(txt_Cidade_Trabalho_Conjuge, "Código da Cidade de Trabalho.", 1)
    End Sub

    ''' <summary>
    ''' A key whose code equals Cd_Campo_Pesq opens the city search by calling the button's Click
    ''' handler directly. The KeyEventArgs passes as the EventArgs that handler expects.
    ''' </summary>
    Private Sub txt_Cidade_Trabalho_Conjuge_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Cidade_Trabalho_Conjuge.KeyDown

        Try

            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Cidade_Trabalho_Conjuge_Click(sender, e)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Cidade_Trabalho_Conjuge_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Cidade_Trabalho_Conjuge.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Cidade_Trabalho_Conjuge_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cidade_Trabalho_Conjuge.LostFocus
        SemFocus(txt_Cidade_Trabalho_Conjuge, 1)
    End Sub

    ''' <summary>
    ''' Looks up the typed city code in SEL_ENDERECO_CIDADES and shows the matching city and state
    ''' in lbl_Cidade_Trabalho_Conjuge. A code with no matching row holds focus. Text that is not
    ''' numeric, blank included, clears the label and leaves without a query.
    ''' </summary>
    Private Sub txt_Cidade_Trabalho_Conjuge_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Cidade_Trabalho_Conjuge.Validating

        Try

            If txt_Cidade_Trabalho_Conjuge.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Cidade_Trabalho_Conjuge.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Cidade."
                ' DoEvents lets the status bar repaint with the wait message before the query
                ' blocks the UI thread.
                System.Windows.Forms.Application.DoEvents()

                Dim MTV_Recordset As New ADODB.Recordset
                Dim MTV_Comando As String

                With MTV_Recordset
                    .ActiveConnection = CnBanco
                    ' A client-side cursor makes ADO fill RecordCount with the real row count,
                    ' which the zero test below depends on.
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    MTV_Comando = "SELECT CD_CIDADE, DS_CIDADE, DS_UF FROM DBO.SEL_ENDERECO_CIDADES " &
                                  "WHERE CD_CIDADE = " & txt_Cidade_Trabalho_Conjuge.Text

                    Call Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, MTV_Recordset, MTV_Comando)

                    ' The command string is cleared once the recordset has been opened.
                    MTV_Comando = String.Empty

                    ' No matching row: an error is set and e.Cancel keeps focus in the city box
                    ' until a valid code is typed or the text is changed.
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade_Trabalho_Conjuge, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        ' The first row supplies the label, for example DS_CIDADE "Campinas" and
                        ' DS_UF "SP" give "Campinas/SP".
                        lbl_Cidade_Trabalho_Conjuge.Text = .Fields("DS_CIDADE").Value & "/" & .Fields("DS_UF").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade_Trabalho_Conjuge)
                        ' A found city also makes the no-message Provider_Erro call for the CEP
                        ' box, as well as for the city box.
                        Provider_Erro(frm_Principal.ErrorProvider, txt_CEP_Trabalho_Conjuge)
                    End If

                    .Close()
                End With

                ' The recordset is closed above, and the variable is then set to Nothing.
                MTV_Recordset = Nothing

            Else
                lbl_Cidade_Trabalho_Conjuge.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade_Trabalho_Conjuge)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_Cidade_Trabalho_Conjuge_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Cidade_Trabalho_Conjuge.Click

        Try

            ' frm_Nome is set before Centra_Pesquisa, so it holds this box's key while the city
            ' search is open.
            frm_Nome = Me.Name & "_Trabalho_Conjuge"
            ' Opens frm_PesqCidade through Centra_Pesquisa with the key "frm_Cidade". The city
            ' code is not read here.
            Centra_Pesquisa(frm_PesqCidade, "frm_Cidade")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Endereco_Trabalho_Conjuge_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Endereco_Trabalho_Conjuge.GotFocus
        ComFocus(txt_Endereco_Trabalho_Conjuge, "Endereço de Trabalho do Cônjuge.")
    End Sub

    Private Sub txt_Endereco_Trabalho_Conjuge_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Endereco_Trabalho_Conjuge.KeyPress
        ' Letras takes and returns a Char directly, so no integer conversion is needed here,
        ' unlike the Numeros filters.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Endereco_Trabalho_Conjuge_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Endereco_Trabalho_Conjuge.LostFocus
        SemFocus(txt_Endereco_Trabalho_Conjuge)
    End Sub

    Private Sub txt_Complemento_Trabalho_Conjuge_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Complemento_Trabalho_Conjuge.GotFocus
        ComFocus(txt_Complemento_Trabalho_Conjuge, "Complemento do Endereço de Trabalho.")
    End Sub

    Private Sub txt_Complemento_Trabalho_Conjuge_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Complemento_Trabalho_Conjuge.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Complemento_Trabalho_Conjuge_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Complemento_Trabalho_Conjuge.LostFocus
        SemFocus(txt_Complemento_Trabalho_Conjuge)
    End Sub

    Private Sub txt_Bairro_Trabalho_Conjuge_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Bairro_Trabalho_Conjuge.GotFocus
        ComFocus(txt_Bairro_Trabalho_Conjuge, "Bairro de Trabalho.")
    End Sub

    Private Sub txt_Bairro_Trabalho_Conjuge_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Bairro_Trabalho_Conjuge.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Bairro_Trabalho_Conjuge_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Bairro_Trabalho_Conjuge.LostFocus
        SemFocus(txt_Bairro_Trabalho_Conjuge)
    End Sub

    Private Sub txt_NrDDD_Trabalho_Conjuge_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrDDD_Trabalho_Conjuge.GotFocus
        ComFocus(txt_NrDDD_Trabalho_Conjuge, "Número do DDD Trabalho.")
    End Sub

    ''' <summary>
    ''' One handler serves both txt_NrDDD_Trabalho_Conjuge and txt_DDD, so changing the filter
    ''' changes it for both boxes.
    ''' </summary>
    Private Sub txt_NrDDD_Trabalho_Conjuge_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrDDD_Trabalho_Conjuge.KeyPress, txt_DDD.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_NrDDD_Trabalho_Conjuge_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrDDD_Trabalho_Conjuge.LostFocus
        SemFocus(txt_NrDDD_Trabalho_Conjuge)
    End Sub

    Private Sub txt_Telefone_Trabalho_Conjuge_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Telefone_Trabalho_Conjuge.GotFocus
        ComFocus(txt_Telefone_Trabalho_Conjuge, "Número do Telefone de Trabalho.")
    End Sub

    Private Sub txt_Telefone_Trabalho_Conjuge_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Telefone_Trabalho_Conjuge.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Telefone_Trabalho_Conjuge_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Telefone_Trabalho_Conjuge.LostFocus
        SemFocus(txt_Telefone_Trabalho_Conjuge)
    End Sub

    ''' <summary>
    ''' Formats the work phone by digit count once dashes are removed. Blank text is accepted, fewer
    ''' than 8 characters holds focus, and lengths 8, 9 and 11 get a dash inserted. The text is
    ''' written back to the box.
    ''' </summary>
    Private Sub txt_Telefone_Trabalho_Conjuge_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Telefone_Trabalho_Conjuge.Validating

        Try

            If txt_Telefone_Trabalho_Conjuge.Text = txt_DescCampo Then
                Exit Sub
            End If

            If Len(txt_Telefone_Trabalho_Conjuge.Text) <= 0 Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Telefone_Trabalho_Conjuge)
                Exit Sub
            Else

                ' Dashes are removed from the box's text first, so a number already formatted on
                ' an earlier pass is counted by its digits alone.
                txt_Telefone_Trabalho_Conjuge.Text = Replace(txt_Telefone_Trabalho_Conjuge.Text, "-", "")

                ' For example "1234567" has 7 characters: the error is shown and e.Cancel keeps
                ' focus in the box.
                If Len(txt_Telefone_Trabalho_Conjuge.Text) < 8 Then

                    Provider_Erro(frm_Principal.ErrorProvider, txt_Telefone_Trabalho_Conjuge, "Nr. de Telefone Informado é Inválido.")

                    e.Cancel = True

                Else

                    ' 8 digits: "12345678" becomes "1234-5678".
                    If Len(txt_Telefone_Trabalho_Conjuge.Text) = 8 Then
                        txt_Telefone_Trabalho_Conjuge.Text = Mid(txt_Telefone_Trabalho_Conjuge.Text, 1, 4) & "-" & Mid(txt_Telefone_Trabalho_Conjuge.Text, 5, 8)
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Telefone_Trabalho_Conjuge)
                    ElseIf Len(txt_Telefone_Trabalho_Conjuge.Text) = 11 Then
                        txt_Telefone_Trabalho_Conjuge.Text = Mid(txt_Telefone_Trabalho_Conjuge.Text, 1, 4) & "-" & Mid(txt_Telefone_Trabalho_Conjuge.Text, 5, 11)
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Telefone_Trabalho_Conjuge)
                    ElseIf Len(txt_Telefone_Trabalho_Conjuge.Text) = 9 Then
                        txt_Telefone_Trabalho_Conjuge.Text = Mid(txt_Telefone_Trabalho_Conjuge.Text, 1, 5) & "-" & Mid(txt_Telefone_Trabalho_Conjuge.Text, 6, 4)
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Telefone_Trabalho_Conjuge)
                    Else
                        ' 10 digits or more than 11 are accepted with no dash, and focus is not
                        ' held.
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Telefone_Trabalho_Conjuge)
                    End If

                End If

            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Email_Conjuge_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Email_Conjuge.GotFocus
        ComFocus(txt_Email_Conjuge, "Email do Cônjuge.")
    End Sub

    Private Sub txt_Email_Conjuge_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Email_Conjuge.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Email_Conjuge_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Email_Conjuge.LostFocus
        SemFocus(txt_Email_Conjuge)
    End Sub

    Private Sub txt_VlSalario_Conjuge_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_VlSalario_Conjuge.GotFocus
        ComFocus(txt_VlSalario_Conjuge, "Valor do Sálario.")
    End Sub

    Private Sub txt_VlSalario_Conjuge_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlSalario_Conjuge.KeyPress
        ' Uses the same NumerosD filter as the rent box, also fed from ActiveControl.Text.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub

    Private Sub txt_VlSalario_Conjuge_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_VlSalario_Conjuge.LostFocus
        SemFocus(txt_VlSalario_Conjuge)
    End Sub

    ''' <summary>
    ''' Same early return and Formata_Campos call as the other value boxes.
    ''' </summary>
    Private Sub txt_VlSalario_Conjuge_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_VlSalario_Conjuge.Validating

        Try

            If txt_VlSalario_Conjuge.Text = txt_DescCampo Then
                Exit Sub
            End If

            Formata_Campos()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_RG_Conjuge_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_RG_Conjuge.GotFocus
        ComFocus(txt_RG_Conjuge, "Número do Documento de Identidade - RG.")
    End Sub

    Private Sub txt_RG_Conjuge_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_RG_Conjuge.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_RG_Conjuge_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_RG_Conjuge.LostFocus
        SemFocus(txt_RG_Conjuge)
    End Sub

    Private Sub txt_CPF_Conjuge_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_CPF_Conjuge.GotFocus
        ComFocus(txt_CPF_Conjuge, "Número do CNPJ/CPF.")
    End Sub

    Private Sub txt_CPF_Conjuge_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_CPF_Conjuge.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_CPF_Conjuge_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_CPF_Conjuge.LostFocus
        SemFocus(txt_CPF_Conjuge)
    End Sub

    ''' <summary>
    ''' Checks the spouse's CPF. The text is reduced to digits, which must number 11 and pass
    ''' CPF_VALIDO, and then it is rewritten in the 000.000.000-00 layout. No path sets e.Cancel, so
    ''' a rejected CPF shows the error but focus can still leave the box.
    ''' </summary>
    Private Sub txt_CPF_Conjuge_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_CPF_Conjuge.Validating

        Try

            ' Blank text is handled before the txt_DescCampo check, so an empty box always gets
            ' the no-message Provider_Erro call.
            If Trim(txt_CPF_Conjuge.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_CPF_Conjuge)
                Exit Sub
            End If

            If txt_CPF_Conjuge.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' Removing ".", "/" and "-" turns "123.456.789-09" back into "12345678909", so a CPF
            ' formatted on an earlier pass is checked again as 11 digits.
            txt_CPF_Conjuge.Text = Replace(txt_CPF_Conjuge.Text, ".", "")
            txt_CPF_Conjuge.Text = Replace(txt_CPF_Conjuge.Text, "/", "")
            txt_CPF_Conjuge.Text = Replace(txt_CPF_Conjuge.Text, "-", "")

            ' Any length other than 11 after stripping, such as a 14-digit CNPJ, gets the error
            ' and leaves the digits unformatted.
            If Len(txt_CPF_Conjuge.Text) <> 11 Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_CPF_Conjuge, "Informe um CPF Válido..")
                Exit Sub
            Else

                If Len(txt_CPF_Conjuge.Text) = 11 Then

                    ' A valid "12345678909" is written back as "123.456.789-09" using the 3-3-3-2
                    ' slices below.
                    If CPF_VALIDO(txt_CPF_Conjuge.Text) Then
                        txt_CPF_Conjuge.Text = Mid(txt_CPF_Conjuge.Text, 1, 3) & "." &
                                               Mid(txt_CPF_Conjuge.Text, 4, 3) & "." &
                                               Mid(txt_CPF_Conjuge.Text, 7, 3) & "-" &
                                               Mid(txt_CPF_Conjuge.Text, 10, 2)
                        Provider_Erro(frm_Principal.ErrorProvider, txt_CPF_Conjuge)
                    Else
                        ' The message shows the stripped digits, because the text was rewritten
                        ' before this point.
                        Provider_Erro(frm_Principal.ErrorProvider, txt_CPF_Conjuge, "O Número " & txt_CPF_Conjuge.Text & " é um CPF Informado é Inválido.")
                        Exit Sub
                    End If

                End If

            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_CadastroDoCliente_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_CadastroDoCliente.Click
        Relatorio()
    End Sub

    Private Sub btn_FichaCadastral_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_FichaCadastral.Click

        ' Exactly 14 characters picks Relatorio_PF, and any other length, empty included, picks
        ' Relatorio_PJ. A CPF in the 000.000.000-00 layout is 14 characters long, which is the
        ' case this test matches.
        If Len(txt_NrCNPJ.Text) = 14 Then
            Call Relatorio_PF()
        Else
            Call Relatorio_PJ()
        End If

    End Sub

    Private Sub txt_NrProtesto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrProtesto.GotFocus
        ComFocus(txt_NrProtesto, "Número de Dias para Protesto.")
    End Sub

    Private Sub txt_NrProtesto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrProtesto.LostFocus
        SemFocus(txt_NrProtesto)
    End Sub

    Private Sub txt_NrProtesto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrProtesto.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_NrDias_Desconto_Boleto_GotFocus(sender As Object, e As EventArgs) Handles txt_NrDias_Desconto_Boleto.GotFocus
        ' Passes the boleto discount-days prompt to ComFocus, in the same way as the other
        ' GotFocus handlers.
        ComFocus(txt_NrDias_Desconto_Boleto, "Número de Dias para Desconto nos Boletos.")
    End Sub

End Class

' Handles the input events of the customer form's billing-block, boleto-rate, income and work and
' home contact fields. Each text box follows the same cycle: GotFocus passes the box and a
' description to Procedures.ComFocus, KeyPress sends every typed key through a Funcoes helper that
' returns the character to keep, LostFocus calls Procedures.SemFocus, and Validating checks or
' reformats the text before focus leaves. Validation results are shown through the ErrorProvider
' owned by frm_Principal, and setting e.Cancel keeps focus in the box. Shared values come from
' Variaveis (txt_DescCampo, Cd_Campo_Pesq, frm_Nome), and exceptions are passed to
' Procedures.Trata_Erros together with the handler name.
Imports ADODB
Imports System.ComponentModel
Imports Mivorio.Empresarial.Entidades
Imports Mivorio.Empresaria.DBO

Partial Public Class frm_Clientes
    Inherits Form

#Region "Methods"

    ''' <summary>
    ''' Runs on any change of the billing-block combo's value, whether the user picks an item or
    ''' code sets the value.
    ''' </summary>
    Private Sub cmb_FaturamentoBloqueado_SelectedValueChanged(sender As Object, e As EventArgs) _
        Handles cmb_FaturamentoBloqueado.SelectedValueChanged

        ' The hint is suppressed while the form flag X_Localizou is True, so a value change made
        ' while that flag is set shows no message box.
        If Not X_Localizou Then

            ' Compares the displayed text, so only the exact item text "Sim" shows the hint and
            ' any other choice does nothing.
            If cmb_FaturamentoBloqueado.Text = "Sim" Then
                MsgBox("Você pode Informar no Campo Observações Localizado mais Abaixo o Motivo do Bloqueio Desse Cliente.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information,
                       My.Application.Info.Title
                )
            End If
        End If
    End Sub

    Private Sub txt_PrDesconto_Boleto_GotFocus(sender As Object, e As EventArgs) Handles txt_PrDesconto_Boleto.GotFocus
        ' The box, a description text and a numeric flag go to Procedures.ComFocus; the matching
        ' LostFocus handler calls Procedures.SemFocus on the same box, so the two calls bracket
        ' the time the box has focus.
        Call Procedures.ComFocus(Me.txt_PrDesconto_Boleto, "Percentual de Desconto Boleto.", 0)
    End Sub

    Private Sub txt_PrDesconto_Boleto_KeyPress(sender As Object, e As KeyPressEventArgs) _
        Handles txt_PrDesconto_Boleto.KeyPress
        ' The typed key code and the current text go to Funcoes.NumerosD, and the code it returns
        ' replaces the key, so the helper decides which character reaches the box. The text is
        ' read through Me.ActiveControl, not through the box itself.
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_PrDesconto_Boleto_LostFocus(sender As Object, e As EventArgs) Handles txt_PrDesconto_Boleto.LostFocus
        Call Procedures.SemFocus(Me.txt_PrDesconto_Boleto, 1)
    End Sub

    ''' <summary>
    ''' Every decimal value box in this file follows this Validating pattern.
    ''' </summary>
    Private Sub txt_PrDesconto_Boleto_Validating(sender As Object, e As CancelEventArgs) Handles txt_PrDesconto_Boleto.Validating
        Try
            ' When the text equals Variaveis.txt_DescCampo, formatting is skipped. In every other
            ' case Formata_Campos runs with no argument, so it is not told which box triggered it.
            ' e.Cancel is never set, so focus can always leave.
            If Me.txt_PrDesconto_Boleto.Text <> Variaveis.txt_DescCampo Then
                Me.Formata_Campos()
            End If

        Catch Ex As Exception
            ' Errors are reported and not rethrown. The message is joined with the handler name
            ' from reflection, for example "Natureza do Evento: txt_PrDesconto_Boleto_Validating",
            ' and passed with the form name to Procedures.Trata_Erros.
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine &
                                     "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_PrMulta_GotFocus(sender As Object, e As EventArgs) Handles txt_PrMulta.GotFocus
        ' The penalty-rate box uses the same focus pair and NumerosD key filter as the discount
        ' box.
        Call Procedures.ComFocus(Me.txt_PrMulta, "Percentual de Multa Boleto.", 0)
    End Sub

    Private Sub txt_PrMulta_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_PrMulta.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_PrMulta_LostFocus(sender As Object, e As EventArgs) Handles txt_PrMulta.LostFocus
        Call Procedures.SemFocus(Me.txt_PrMulta, 1)
    End Sub

    Private Sub txt_PrMulta_Validating(sender As Object, e As CancelEventArgs) Handles txt_PrMulta.Validating
        Try
            ' Same rule as the discount box: skipped while the text equals
            ' Variaveis.txt_DescCampo, otherwise Formata_Campos runs and focus is never held.
            If Me.txt_PrMulta.Text <> Variaveis.txt_DescCampo Then
                Me.Formata_Campos()
            End If

        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine &
                                     "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_PrJuros_GotFocus(sender As Object, e As EventArgs) Handles txt_PrJuros.GotFocus
        ' The interest-rate box repeats the discount box's focus, key and validation handlers.
        Call Procedures.ComFocus(Me.txt_PrJuros, "Percentual de Juros Boleto.", 0)
    End Sub

    Private Sub txt_PrJuros_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_PrJuros.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_PrJuros_LostFocus(sender As Object, e As EventArgs) Handles txt_PrJuros.LostFocus
        Call Procedures.SemFocus(Me.txt_PrJuros, 1)
    End Sub

    Private Sub txt_PrJuros_Validating(sender As Object, e As CancelEventArgs) Handles txt_PrJuros.Validating
        Try
            If Me.txt_PrJuros.Text <> Variaveis.txt_DescCampo Then
                Me.Formata_Campos()
            End If

        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine &
                                     "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Adiantamentos_Click(sender As Object, e As EventArgs) Handles btn_Adiantamentos.Click
        ' Opens the advances search only when lbl_Cod shows a numeric code; with empty or
        ' non-numeric text the click does nothing.
        If IsNumeric(Me.lbl_Cod.Text) Then
            ' frm_Nome is written before Centra_Pesquisa, so the shared value already names this
            ' form while the search form runs. Unlike the work-city button, no suffix is added
            ' here.
            Variaveis.frm_Nome = Me.Name
            Call Procedures.Centra_Pesquisa(frm_PesqAdiantamentos_Entidade, Me.Name)
        End If
    End Sub

    Private Sub txt_VlRenda_Familiar_GotFocus(sender As Object, e As EventArgs) Handles txt_VlRenda_Familiar.GotFocus
        ' The family-income box has the same four-handler cycle as the other decimal value boxes.
        Call Procedures.ComFocus(Me.txt_VlRenda_Familiar, "Valor da Renda Familiar.", 0)
    End Sub

    Private Sub txt_VlRenda_Familiar_KeyPress(sender As Object, e As KeyPressEventArgs) _
        Handles txt_VlRenda_Familiar.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlRenda_Familiar_LostFocus(sender As Object, e As EventArgs) Handles txt_VlRenda_Familiar.LostFocus
        Call Procedures.SemFocus(Me.txt_VlRenda_Familiar, 1)
    End Sub

    Private Sub txt_VlRenda_Familiar_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlRenda_Familiar.Validating
        Try
            ' Skipped while the text equals Variaveis.txt_DescCampo; otherwise the form-wide
            ' Formata_Campos runs.
            If Me.txt_VlRenda_Familiar.Text <> Variaveis.txt_DescCampo Then
                Me.Formata_Campos()
            End If

        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine &
                                     "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlSalario_GotFocus(sender As Object, e As EventArgs) Handles txt_VlSalario.GotFocus
        ' The salary box follows the same cycle as the family-income box.
        Call Procedures.ComFocus(Me.txt_VlSalario, "Valor do Sálario.", 0)
    End Sub

    Private Sub txt_VlSalario_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlSalario.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlSalario_LostFocus(sender As Object, e As EventArgs) Handles txt_VlSalario.LostFocus
        Call Procedures.SemFocus(Me.txt_VlSalario, 1)
    End Sub

    Private Sub txt_VlSalario_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlSalario.Validating
        Try
            If Me.txt_VlSalario.Text <> Variaveis.txt_DescCampo Then
                Me.Formata_Campos()
            End If

        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine &
                                     "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Cidade_Trabalho_GotFocus(sender As Object, e As EventArgs) Handles txt_Cidade_Trabalho.GotFocus
        ' This box passes the flag 1 to ComFocus, where most boxes in this file pass 0.
        Call Procedures.ComFocus(Me.txt_Cidade_Trabalho, "Código da Cidade de Trabalho.", 1)
    End Sub

    Private Sub txt_Cidade_Trabalho_KeyDown(sender As Object, e As KeyEventArgs) _
        Handles txt_Cidade_Trabalho.KeyDown
        Try
            ' Pressing the key stored in Variaveis.Cd_Campo_Pesq opens the city search just as the
            ' button does. The KeyEventArgs is passed on as the click handler's EventArgs
            ' argument.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                Call btn_Cidade_Trabalho_Click(sender, e)
            End If

        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine &
                                     "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Cidade_Trabalho_KeyPress(sender As Object, e As KeyPressEventArgs) _
        Handles txt_Cidade_Trabalho.KeyPress
        ' Uses Funcoes.Numeros, which, unlike NumerosD, receives only the key code and not the box
        ' text.
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Cidade_Trabalho_LostFocus(sender As Object, e As EventArgs) _
        Handles txt_Cidade_Trabalho.LostFocus
        Call Procedures.SemFocus(Me.txt_Cidade_Trabalho, 1)
    End Sub

    Private Sub txt_Cidade_Trabalho_Validating(sender As Object, e As CancelEventArgs) _
        Handles txt_Cidade_Trabalho.Validating
        Try
            If Me.txt_Cidade_Trabalho.Text <> Variaveis.txt_DescCampo Then

                ' The lookup runs only for numeric text, because the text is concatenated straight
                ' into the WHERE clause as a number.
                If IsNumeric(Me.txt_Cidade_Trabalho.Text) Then
                    ' Setting the status text and then calling DoEvents lets the message paint
                    ' before the query occupies the UI thread; this handler does not reset the
                    ' status text afterwards.
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Cidade de Trabalho."
                    System.Windows.Forms.Application.DoEvents()
                    ' A new Recordset is created for each validation and released after Close.
                    Dim X_Recordset As New ADODB.Recordset
                    Dim X_Sql As String

                    With X_Recordset
                        .ActiveConnection = ConexaoBd.CnBanco
                        ' A client-side cursor makes ADO fetch the rows locally, so the
                        ' RecordCount checked below is a real count and not -1.
                        .CursorLocation = CursorLocationEnum.adUseClient

                        X_Sql = "SELECT CD_CIDADE, DS_CIDADE, DS_UF " &
                                "FROM DBO.TBL_ENDERECO_CIDADES " &
                                "WHERE CD_CIDADE = " & Me.txt_Cidade_Trabalho.Text

                        ' Procedures.Abrir_RecordSet opens the recordset with this SQL; the
                        ' handler name and form name are passed alongside it.
                        Call Procedures.Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, X_Recordset, X_Sql)
                        X_Sql = ""

                        ' An unknown city code shows an error on the box, and e.Cancel keeps focus
                        ' there until a known code or non-numeric text is entered.
                        If .RecordCount = 0 Then
                            Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Cidade_Trabalho, "Nenhum Registro com este Código.")
                            e.Cancel = True
                        Else
                            ' The label joins city and state with a slash; for example, DS_CIDADE
                            ' "Campinas" and DS_UF "SP" give "Campinas/SP".
                            Me.lbl_Cidade_Trabalho.Text = .Fields.Item("DS_CIDADE").Value & "/" & .Fields.Item("DS_UF").Value
                            Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Cidade_Trabalho, "")
                        End If
                        ' The recordset is closed on both branches; an exception before this line
                        ' skips Close and goes straight to the Catch.
                        .Close()
                    End With

                    X_Recordset = Nothing
                Else
                    ' Non-numeric text, including an empty box, clears the city label and any
                    ' error, so an empty code is accepted.
                    Me.lbl_Cidade_Trabalho.Text = ""
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Cidade_Trabalho, "")
                End If
            End If

        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine &
                                     "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cidade_Trabalho_Click(sender As Object, e As EventArgs) Handles btn_Cidade_Trabalho.Click
        Try
            ' The suffix makes frm_Nome differ from the plain form name set by
            ' btn_Adiantamentos_Click; for example, "frm_Clientes" becomes "frm_Clientes_Trabalho"
            ' when the form keeps that name.
            Variaveis.frm_Nome = Me.Name & "_Trabalho"
            ' The search form is opened with the fixed name "frm_Cidade" instead of Me.Name;
            ' frm_Nome, set just above, tells which caller is involved.
            Call Procedures.Centra_Pesquisa(frm_PesqCidade, "frm_Cidade")

        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine &
                                     "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtAdmissao_GotFocus(sender As Object, e As EventArgs) Handles txt_DtAdmissao.GotFocus
        ' The date boxes filter keys with Funcoes.Numeros, the same helper used for codes and
        ' telephone numbers.
        Call Procedures.ComFocus(Me.txt_DtAdmissao, "Data de Admissão.", 0)
    End Sub

    Private Sub txt_DtAdmissao_LostFocus(sender As Object, e As EventArgs) Handles txt_DtAdmissao.LostFocus
        Call Procedures.SemFocus(Me.txt_DtAdmissao, 1)
    End Sub

    Private Sub txt_DtAdmissao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtAdmissao.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtAdmissao_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtAdmissao.Validating
        Try
            ' Date boxes test only for blank text and never compare against
            ' Variaveis.txt_DescCampo; whitespace-only text counts as blank.
            If Trim(Me.txt_DtAdmissao.Text) <> "" Then
                ' Funcoes.Format_Data receives the box and its text, and its result must convert
                ' to True through CBool for the date to be accepted. False sets e.Cancel and keeps
                ' focus in the box.
                If Not CBool(Funcoes.Format_Data(Me.txt_DtAdmissao, Me.txt_DtAdmissao.Text)) Then
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                ' A blank date is accepted, and any earlier error on the box is cleared.
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_DtAdmissao, "")
            End If

        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine &
                                     "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_RG_DtEmissao_GotFocus(sender As Object, e As EventArgs) Handles txt_RG_DtEmissao.GotFocus
        Call Procedures.ComFocus(Me.txt_RG_DtEmissao, "Data de Emissão - RG.", 0)
    End Sub

    Private Sub txt_RG_DtEmissao_LostFocus(sender As Object, e As EventArgs) Handles txt_RG_DtEmissao.LostFocus
        Call Procedures.SemFocus(Me.txt_RG_DtEmissao, 1)
    End Sub

    Private Sub txt_RG_DtEmissao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_RG_DtEmissao.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_RG_DtEmissao_Validating(sender As Object, e As CancelEventArgs) Handles txt_RG_DtEmissao.Validating
        Try
            If Trim(Me.txt_RG_DtEmissao.Text) <> "" Then
                ' Same rule as the admission date: a False result from Format_Data holds focus in
                ' the RG issue-date box.
                If Not CBool(Funcoes.Format_Data(Me.txt_RG_DtEmissao, Me.txt_RG_DtEmissao.Text)) Then
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_RG_DtEmissao, "")
            End If

        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine &
                                     "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Endereco_Trabalho_GotFocus(sender As Object, e As EventArgs) Handles txt_Endereco_Trabalho.GotFocus
        Call Procedures.ComFocus(Me.txt_Endereco_Trabalho, "Endereço do Trabalho.", 0)
    End Sub

    Private Sub txt_Endereco_Trabalho_KeyPress(sender As Object, e As KeyPressEventArgs) _
        Handles txt_Endereco_Trabalho.KeyPress
        ' Funcoes.Letras takes and returns the Char directly, without the Int32 round trip used by
        ' Numeros and NumerosD.
        e.KeyChar = Funcoes.Letras(e.KeyChar)
    End Sub

    Private Sub txt_Endereco_Trabalho_LostFocus(sender As Object, e As EventArgs) _
        Handles txt_Endereco_Trabalho.LostFocus
        Call Procedures.SemFocus(Me.txt_Endereco_Trabalho, 1)
    End Sub

    Private Sub txt_Complemento_Trabalho_GotFocus(sender As Object, e As EventArgs) _
        Handles txt_Complemento_Trabalho.GotFocus
        Call Procedures.ComFocus(Me.txt_Complemento_Trabalho, "Complemento do Endereço de Trabalho.", 0)
    End Sub

    Private Sub txt_Complemento_Trabalho_KeyPress(sender As Object, e As KeyPressEventArgs) _
        Handles txt_Complemento_Trabalho.KeyPress
        ' The complement and district boxes use the same Letras key filter as the work address
        ' box.
        e.KeyChar = Funcoes.Letras(e.KeyChar)
    End Sub

    Private Sub txt_Complemento_Trabalho_LostFocus(sender As Object, e As EventArgs) _
        Handles txt_Complemento_Trabalho.LostFocus
        Call Procedures.SemFocus(Me.txt_Complemento_Trabalho, 1)
    End Sub

    Private Sub txt_Bairro_Trabalho_GotFocus(sender As Object, e As EventArgs) Handles txt_Bairro_Trabalho.GotFocus
        Call Procedures.ComFocus(Me.txt_Bairro_Trabalho, "Bairro de Trabalho.", 0)
    End Sub

    Private Sub txt_Bairro_Trabalho_KeyPress(sender As Object, e As KeyPressEventArgs) _
        Handles txt_Bairro_Trabalho.KeyPress
        e.KeyChar = Funcoes.Letras(e.KeyChar)
    End Sub

    Private Sub txt_Bairro_Trabalho_LostFocus(sender As Object, e As EventArgs) Handles txt_Bairro_Trabalho.LostFocus
        Call Procedures.SemFocus(Me.txt_Bairro_Trabalho, 1)
    End Sub

    Private Sub txt_CEP_Trabalho_GotFocus(sender As Object, e As EventArgs) Handles txt_CEP_Trabalho.GotFocus
        ' Like the city code box, the CEP box passes the flag 1 to ComFocus.
        Call Procedures.ComFocus(Me.txt_CEP_Trabalho, "Número do CEP de Trabalho.", 1)
    End Sub

    Private Sub txt_CEP_Trabalho_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_CEP_Trabalho.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_CEP_Trabalho_LostFocus(sender As Object, e As EventArgs) Handles txt_CEP_Trabalho.LostFocus
        Call Procedures.SemFocus(Me.txt_CEP_Trabalho, 1)
    End Sub

    Private Sub txt_CEP_Trabalho_Validating(sender As Object, e As CancelEventArgs) Handles txt_CEP_Trabalho.Validating
        Try
            If Me.txt_CEP_Trabalho.Text <> Variaveis.txt_DescCampo Then

                ' Hyphens are removed only for counting, so both "12345678" and "12345-678" count
                ' 8 characters and start the lookup; the text that is stored and passed on keeps
                ' any hyphen.
                If Len(Replace(Me.txt_CEP_Trabalho.Text, "-", "")) = 8 Then
                    ' The form field CEP_Trabalho is set before Get_CEP runs, so it already holds
                    ' the code being looked up during the call.
                    CEP_Trabalho = Me.txt_CEP_Trabalho.Text
                    ' Get_CEP receives the CEP box together with the work city code box, city
                    ' label, district box and address box, plus Ds_UF_Trabalho and two False
                    ' arguments.
                    Call Funcoes.Get_CEP(Me.txt_CEP_Trabalho, Me.txt_Cidade_Trabalho, Me.lbl_Cidade_Trabalho, Me.txt_Bairro_Trabalho,
                                         Me.txt_Endereco_Trabalho, Ds_UF_Trabalho, False, False)
                ElseIf Trim(Me.txt_CEP_Trabalho.Text) = "" Then
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_CEP_Trabalho, "")
                Else
                    ' Any other length shows an error but leaves e.Cancel unset, so the box can
                    ' still lose focus.
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_CEP_Trabalho,
                                                  "Número do CEP Informado é Inválido."
                    )
                End If
            End If

        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine &
                                     "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DDD_Trabalho_GotFocus(sender As Object, e As EventArgs) Handles txt_DDD_Trabalho.GotFocus
        Call Procedures.ComFocus(Me.txt_DDD_Trabalho, "Número do DDD de Trabalho.", 0)
    End Sub

    ''' <summary>
    ''' Also handles txt_DDD; because txt_NrDDD_Residencia_KeyPress lists txt_DDD as well, a key
    ''' typed in that box passes through both handlers.
    ''' </summary>
    Private Sub txt_DDD_Trabalho_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DDD_Trabalho.KeyPress, txt_DDD.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DDD_Trabalho_LostFocus(sender As Object, e As EventArgs) Handles txt_DDD_Trabalho.LostFocus
        Call Procedures.SemFocus(Me.txt_DDD_Trabalho, 1)
    End Sub

    Private Sub txt_Telefone_Trabalho_GotFocus(sender As Object, e As EventArgs) Handles txt_Telefone_Trabalho.GotFocus
        Call Procedures.ComFocus(Me.txt_Telefone_Trabalho, "Número do Telefone de Trabalho.", 0)
    End Sub

    Private Sub txt_Telefone_Trabalho_KeyPress(sender As Object, e As KeyPressEventArgs) _
        Handles txt_Telefone_Trabalho.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Telefone_Trabalho_LostFocus(sender As Object, e As EventArgs) _
        Handles txt_Telefone_Trabalho.LostFocus
        Call Procedures.SemFocus(Me.txt_Telefone_Trabalho, 1)
    End Sub

    Private Sub txt_Telefone_Trabalho_Validating(sender As Object, e As CancelEventArgs) _
        Handles txt_Telefone_Trabalho.Validating
        Try
            If Me.txt_Telefone_Trabalho.Text <> Variaveis.txt_DescCampo Then
                ' An empty box skips all length checks and only clears the error.
                If Len(Me.txt_Telefone_Trabalho.Text) > 0 Then
                    ' Hyphens are stripped and written back before the length test, so validating
                    ' an already formatted number starts again from its digits.
                    Me.txt_Telefone_Trabalho.Text = Replace(Me.txt_Telefone_Trabalho.Text, "-", "")

                    ' Fewer than 8 digits is the only case that blocks focus; for example,
                    ' "123-45" becomes "12345", shows the error and sets e.Cancel.
                    If Len(Me.txt_Telefone_Trabalho.Text) < 8 Then
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Telefone_Trabalho,
                                                      "Nr. de Telefone Informado é Inválido."
                        )
                        e.Cancel = True
                    ElseIf Len(Me.txt_Telefone_Trabalho.Text) = 8 Then
                        ' Eight digits are split 4 and 4, so "12345678" becomes "1234-5678"; a Mid
                        ' length past the end just returns the rest of the string.
                        Me.txt_Telefone_Trabalho.Text = Mid(Me.txt_Telefone_Trabalho.Text, 1, 4) & "-" &
                                                        Mid(Me.txt_Telefone_Trabalho.Text, 5, 8)
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Telefone_Trabalho, "")
                    ElseIf Len(Me.txt_Telefone_Trabalho.Text) = 11 Then
                        ' Eleven digits keep the first 4, then a hyphen and the remaining 7, so
                        ' "12345678901" becomes "1234-5678901".
                        Me.txt_Telefone_Trabalho.Text = Mid(Me.txt_Telefone_Trabalho.Text, 1, 4) & "-" &
                                                        Mid(Me.txt_Telefone_Trabalho.Text, 5, 11)
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Telefone_Trabalho, "")
                    ElseIf Len(Me.txt_Telefone_Trabalho.Text) = 9 Then
                        ' Nine digits are split 5 and 4, so "912345678" becomes "91234-5678".
                        Me.txt_Telefone_Trabalho.Text = Mid(Me.txt_Telefone_Trabalho.Text, 1, 5) & "-" & Mid(Me.txt_Telefone_Trabalho.Text, 6, 4)
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Telefone_Trabalho, "")
                    Else
                        ' Ten digits, or more than eleven, are accepted unchanged apart from the
                        ' removed hyphens.
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Telefone_Trabalho, "")
                    End If
                Else
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Telefone_Trabalho, "")
                End If
            End If

        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine &
                                     "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_NrDDD_Residencia_GotFocus(sender As Object, e As EventArgs) _
        Handles txt_NrDDD_Residencia.GotFocus
        Call Procedures.ComFocus(Me.txt_NrDDD_Residencia, "Número do DDD Residêncial.", 0)
    End Sub

    Private Sub txt_NrDDD_Residencia_KeyPress(sender As Object, e As KeyPressEventArgs) _
        Handles txt_NrDDD_Residencia.KeyPress, txt_DDD.KeyPress
        ' Also bound to txt_DDD, alongside txt_DDD_Trabalho_KeyPress.
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_NrDDD_Residencia_LostFocus(sender As Object, e As EventArgs) _
        Handles txt_NrDDD_Residencia.LostFocus
        Call Procedures.SemFocus(Me.txt_NrDDD_Residencia, 1)
    End Sub

    Private Sub txt_Telefone_Residencia_GotFocus(sender As Object, e As EventArgs) _
        Handles txt_Telefone_Residencia.GotFocus
        Call Procedures.ComFocus(Me.txt_Telefone_Residencia, "Número do Telefone Residêncial.", 0)
    End Sub

    Private Sub txt_Telefone_Residencia_KeyPress(sender As Object, e As KeyPressEventArgs) _
        Handles txt_Telefone_Residencia.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Telefone_Residencia_LostFocus(sender As Object, e As EventArgs) _
        Handles txt_Telefone_Residencia.LostFocus
        Call Procedures.SemFocus(Me.txt_Telefone_Residencia, 1)
    End Sub

    Private Sub txt_Telefone_Residencia_Validating(sender As Object, e As CancelEventArgs) _
        Handles txt_Telefone_Residencia.Validating
        Try
            If Me.txt_Telefone_Residencia.Text <> Variaveis.txt_DescCampo Then
                If Len(Me.txt_Telefone_Residencia.Text) > 0 Then
                    ' The home number follows the same rules as the work telephone. Under 8 digits
                    ' blocks focus, 8, 9 and 11 digits get a hyphen, and any other length is kept
                    ' with its hyphens removed.
                    Me.txt_Telefone_Residencia.Text = Replace(Me.txt_Telefone_Residencia.Text, "-", "")

                    If Len(Me.txt_Telefone_Residencia.Text) < 8 Then
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Telefone_Residencia,
                                                      "Nr. de Telefone Informado é Inválido."
                        )
                        ' As with the work telephone, this is the only branch that keeps focus in
                        ' the box.
                        e.Cancel = True
                    ElseIf Len(Me.txt_Telefone_Residencia.Text) = 8 Then
                        Me.txt_Telefone_Residencia.Text = Mid(Me.txt_Telefone_Residencia.Text, 1, 4) & "-" &
                                                          Mid(Me.txt_Telefone_Residencia.Text, 5, 8)
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Telefone_Residencia, "")
                    ElseIf Len(Me.txt_Telefone_Residencia.Text) = 11 Then
                        Me.txt_Telefone_Residencia.Text = Mid(Me.txt_Telefone_Residencia.Text, 1, 4) & "-" &
                                                          Mid(Me.txt_Telefone_Residencia.Text, 5, 11)
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Telefone_Residencia, "")
                    ElseIf Len(Me.txt_Telefone_Residencia.Text) = 9 Then
                        ' Nine digits become five, a hyphen and four; for example, "987654321"
                        ' becomes "98765-4321".
                        Me.txt_Telefone_Residencia.Text = Mid(Me.txt_Telefone_Residencia.Text, 1, 5) & "-" & Mid(Me.txt_Telefone_Residencia.Text, 6, 4)
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Telefone_Residencia, "")
                    Else
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Telefone_Residencia, "")
                    End If
                Else
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Telefone_Residencia, "")
                End If
            End If

        Catch Ex As Exception
            ' Errors go to Trata_Erros with this handler's name, as in the other handlers.
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine &
                                     "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Pessoa_Contato_GotFocus(sender As Object, e As EventArgs) Handles txt_Pessoa_Contato.GotFocus
        Call Procedures.ComFocus(Me.txt_Pessoa_Contato, "Pessoa para Contato.", 0)
    End Sub

    Private Sub txt_Pessoa_Contato_LostFocus(sender As Object, e As EventArgs) Handles txt_Pessoa_Contato.LostFocus
        Call Procedures.SemFocus(Me.txt_Pessoa_Contato, 1)
    End Sub

    Private Sub txt_VlOutras_Rendas_GotFocus(sender As Object, e As EventArgs) Handles txt_VlOutras_Rendas.GotFocus
        Call Procedures.ComFocus(Me.txt_VlOutras_Rendas, "Valor de Outras Rendas.", 0)
    End Sub

    Private Sub txt_VlOutras_Rendas_KeyPress(sender As Object, e As KeyPressEventArgs) _
        Handles txt_VlOutras_Rendas.KeyPress
        ' The other-income box uses the same NumerosD key filter as the other value boxes.
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlOutras_Rendas_LostFocus(sender As Object, e As EventArgs) Handles txt_VlOutras_Rendas.LostFocus
        Call Procedures.SemFocus(Me.txt_VlOutras_Rendas, 1)
    End Sub

    Private Sub txt_VlOutras_Rendas_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlOutras_Rendas.Validating
        Try
            ' Same Formata_Campos rule as the other value boxes: skipped while the text equals
            ' Variaveis.txt_DescCampo.
            If Me.txt_VlOutras_Rendas.Text <> Variaveis.txt_DescCampo Then
                Me.Formata_Campos()
            End If

        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine &
                                     "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlFinanciamento_GotFocus(sender As Object, e As EventArgs) Handles txt_VlFinanciamento.GotFocus
        Call Procedures.ComFocus(Me.txt_VlFinanciamento, "Valores de Financiamentos.", 0)
    End Sub

    Private Sub txt_VlFinanciamento_KeyPress(sender As Object, e As KeyPressEventArgs) _
        Handles txt_VlFinanciamento.KeyPress
        ' Financing values pass through the same NumerosD key filter, with the box text read
        ' through Me.ActiveControl.
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlFinanciamento_LostFocus(sender As Object, e As EventArgs) Handles txt_VlFinanciamento.LostFocus
        Call Procedures.SemFocus(Me.txt_VlFinanciamento, 1)
    End Sub

#End Region

End Class

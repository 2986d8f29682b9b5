' Event handlers of a partial form class for its department, sub-department, Horimetro,
' price-motive and service-date fields. Department and sub-department codes are looked up on
' Validating through a client-side ADODB recordset on CnBanco. A match fills the description
' labels; a miss flags the field through frm_Principal.ErrorProvider and cancels validation so
' focus stays put. A search key or button opens a lookup form instead. Get_Valor_Minimo_Venda
' checks the net unit price with Verifica_Valor_Minimo and, when that check fails, asks
' frm_Autoriza_Credito for authorization and requires a motive. Most handlers report exceptions to
' Trata_Erros with the handler's name.
Imports ADODB
Partial Public Class frm_Ordem_Servico_Servicos
    Inherits System.Windows.Forms.Form

    Private Sub txt_Departamento_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Departamento.KeyDown
        Try
            ' Pressing the key held in Cd_Campo_Pesq runs the same code as clicking the search
            ' button, so both paths open the same lookup.
            If e.KeyCode = Cd_Campo_Pesq Then btn_Departamento_Click(sender, e)

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Departamento_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Departamento.KeyPress
        ' Each typed character is replaced by what Numeros returns for its character code, so
        ' filtering happens before the text changes.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Departamento_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Departamento.LostFocus
        Call SemFocus(txt_Departamento, 1)
    End Sub

    Private Sub txt_Departamento_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Departamento.Validating
        Try
            ' When the text equals txt_DescCampo, validation is skipped and no query runs.
            If txt_Departamento.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' Only numeric text is concatenated into the SQL below; anything else, including an
            ' empty box, goes to the Else branch.
            If IsNumeric(txt_Departamento.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Departamento."
                ' DoEvents lets the status bar repaint before the query blocks the UI thread.
                Application.DoEvents()
                Dim X_Rst As New ADODB.Recordset
                Dim X_SQL As String = ""
                With X_Rst
                    .ActiveConnection = CnBanco
                    ' The client-side cursor is what makes RecordCount reliable for the zero check
                    ' below.
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    X_SQL = "SELECT DS_DEPARTAMENTO FROM DBO.TBL_DEPARTAMENTOS WHERE CD_DEPARTAMENTO = " & txt_Departamento.Text
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, X_Rst, X_SQL)
                    X_SQL = String.Empty
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Departamento, "Nenhum Registro Encontrado com este Código.")
                        ' Cancelling Validating keeps focus in the field until a valid code is
                        ' entered or the text is cleared.
                        e.Cancel = True
                    Else
                        lbl_Departamento.Text = .Fields("DS_DEPARTAMENTO").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Departamento, "")
                    End If
                    .Close()
                End With
                ' The recordset is closed above and released here, so each validation opens a
                ' fresh one.
                X_Rst = Nothing
            Else
                ' A non-numeric entry clears the description and any previous error without
                ' cancelling, so the field may be left empty.
                lbl_Departamento.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Departamento, "")
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Departamento_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Departamento.Click
        Try
            ' frm_Nome is assigned before the search opens, so code that reads it during the
            ' search sees this form's name with the _Departamento suffix.
            frm_Nome = Me.Name & "_Departamento"
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Departamentos")

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_SubDepartamento_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SubDepartamento.GotFocus
        Call ComFocus(txt_SubDepartamento, "Código do Sub-Departamento.", 0)
    End Sub

    Private Sub txt_SubDepartamento_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_SubDepartamento.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_SubDepartamento_Click(sender, e)

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_SubDepartamento_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_SubDepartamento.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_SubDepartamento_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SubDepartamento.LostFocus
        Call SemFocus(txt_SubDepartamento, 1)
    End Sub

    Private Sub txt_SubDepartamento_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_SubDepartamento.Validating
        Try
            ' Skips validation when the text equals txt_DescCampo, as in the department handler.
            If txt_SubDepartamento.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_SubDepartamento.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Sub-Departamento."
                Application.DoEvents()
                Dim X_Rst As New ADODB.Recordset
                Dim X_SQL As String = ""
                With X_Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' The lookup reads SEL_SUBDEPARTAMENTOS, which also returns the parent
                    ' department, so a single query fills both groups of fields.
                    X_SQL = "SELECT CD_DEPARTAMENTO, DS_DEPARTAMENTO, DS_SUBDEPARTAMENTO FROM DBO.SEL_SUBDEPARTAMENTOS WHERE CD_SUBDEPARTAMENTO = " & txt_SubDepartamento.Text
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, X_Rst, X_SQL)
                    X_SQL = String.Empty
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_SubDepartamento, "Nenhum Registro Encontrado com este Código.")
                        e.Cancel = True
                    Else
                        ' Setting txt_Departamento.Text from code does not raise its Validating
                        ' event; the department label is filled here directly instead.
                        txt_Departamento.Text = .Fields("CD_DEPARTAMENTO").Value
                        lbl_Departamento.Text = .Fields("DS_DEPARTAMENTO").Value
                        lbl_SubDepartamento.Text = .Fields("DS_SUBDEPARTAMENTO").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_SubDepartamento, "")
                    End If
                    .Close()
                End With
                X_Rst = Nothing
            Else
                ' Only the sub-department label is cleared; the department fields keep whatever
                ' they held.
                lbl_SubDepartamento.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_SubDepartamento, "")
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_SubDepartamento_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_SubDepartamento.Click
        Try
            ' Uses the _SubDepartamento suffix and the dedicated frm_PesqSubDepartamentos search,
            ' which is opened without a second argument.
            frm_Nome = Me.Name + "_SubDepartamento"
            Call Centra_Pesquisa(frm_PesqSubDepartamentos, "")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Excluir_Item_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Sends a keystroke built from Busca_Descricao_Tecla(Cd_Excluir), wrapped in braces as
            ' SendKeys expects for named keys, so deletion follows the same path as pressing that
            ' key.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Excluir_Multiplos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub txt_Horimetro_Inicial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Horimetro_Inicial.GotFocus
        Call ComFocus(txt_Horimetro_Inicial, "Horimetro Inicial.", 0)
    End Sub

    Private Sub txt_Horimetro_Inicial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Horimetro_Inicial.KeyPress
        ' NumerosD receives the current text of the active control together with the key code, so
        ' it can judge the character against what is already typed.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_Horimetro_Inicial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Horimetro_Inicial.LostFocus
        Call SemFocus(txt_Horimetro_Inicial, 1)
    End Sub

    Private Sub txt_Horimetro_Inicial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Horimetro_Inicial.Validating
        Try
            If txt_Horimetro_Inicial.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' Clears X_Calculou_Horimetro before Formata_Campos runs, so any change to the initial
            ' reading leaves the flag False.
            X_Calculou_Horimetro = False
            Call Formata_Campos()

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Horimetro_Final_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Horimetro_Final.GotFocus
        Call ComFocus(txt_Horimetro_Final, "Horimetro Final.", 0)
    End Sub

    Private Sub txt_Horimetro_Final_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Horimetro_Final.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_Horimetro_Final_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Horimetro_Final.LostFocus
        Call SemFocus(txt_Horimetro_Final, 1)
    End Sub

    Private Sub txt_Horimetro_Final_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Horimetro_Final.Validating
        Try
            If txt_Horimetro_Final.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' Same reset as for the initial reading: a change to either value leaves
            ' X_Calculou_Horimetro False.
            X_Calculou_Horimetro = False
            Call Formata_Campos()

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Motivo_VlUnitario_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Motivo_VlUnitario.GotFocus
        Call ComFocus(txt_Motivo_VlUnitario, "Motivo Valor Unitário Abaixo Valor Mínimo Permitido", 0)
    End Sub

    Private Sub txt_Motivo_VlUnitario_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Motivo_VlUnitario.LostFocus
        Call SemFocus(txt_Motivo_VlUnitario, 1)
    End Sub

    ''' <summary>
    ''' This handler has no Try block and never sets e.Cancel, so a blank motive shows an error icon
    ''' but focus can still leave the field.
    ''' </summary>
    Private Sub txt_Motivo_VlUnitario_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Motivo_VlUnitario.Validating
        If txt_Motivo_VlUnitario.Text = txt_DescCampo Then
            Exit Sub
        End If

        If Trim(txt_Motivo_VlUnitario.Text) = "" Then
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "Motivo Valor Unitário é Obrigatório.")
        Else
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "")
        End If
    End Sub

    ''' <summary>
    ''' Returns False when the price is below the minimum and either authorization was refused or
    ''' the motive is blank. It returns True when the service code is not numeric or the price
    ''' passes. An exception goes to Trata_Erros, and the function then ends without a Return, so it
    ''' yields False.
    ''' </summary>
    Private Function Get_Valor_Minimo_Venda(Optional X_Credito As Boolean = True) As Boolean
        Try
            ' Formata_Campos runs first so the text fields are formatted before CDbl reads them; a
            ' blank numeric field still makes CDbl throw.
            Call Formata_Campos()

            If IsNumeric(txt_Servico.Text) Then
                ' By operator precedence only the discount is divided by quantity: unit 100,
                ' discount 20, quantity 4 gives 100 - 5 = 95. A zero quantity divides a Double by
                ' zero, so no exception is raised here.
                If Verifica_Valor_Minimo(txt_Servico.Text, (CDbl(txt_VlUnitario.Text) - CDbl(txt_VlDesconto.Text) / CDbl(txt_NrQuantidade.Text)), lbl_Tabela_Preco.Text, frm_Ordem_Servico.txt_Carteira.Text, frm_Ordem_Servico.txt_FrPagto.Text, False, CStr(0)) = False Then
                    frm_Chamou = Me.Name & "_Valor_Minimo_Venda"
                    ' X_Autorizou_Credito is read right after this call, so the authorization
                    ' form's result must be in that flag by the time the call returns.
                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

                    If X_Autorizou_Credito = False Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "Valor de Venda Informado Menor que o Minimo Permitido.")
                    Else
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "")
                    End If

                    ' The motive field and its label are shown whenever the minimum check fails,
                    ' even if authorization was granted.
                    txt_Motivo_VlUnitario.Visible = True
                    lab_Motivo_VlUnitario.Visible = True
                    If Trim(txt_Motivo_VlUnitario.Text) = "" Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "Informe o Motivo do Valor ser Abaixo do Mínimo Permitido.")
                    Else
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "")
                    End If
                    If txt_Motivo_VlUnitario.Visible = True Then
                        txt_Motivo_VlUnitario.Focus()
                    End If
                    If X_Autorizou_Credito = False Or Trim(txt_Motivo_VlUnitario.Text) = "" Then
                        Return False
                    End If
                Else
                    ' When the price passes, the motive is cleared and hidden, so an old motive is
                    ' not kept for a valid price.
                    txt_Motivo_VlUnitario.Text = ""
                    txt_Motivo_VlUnitario.Visible = False
                    lab_Motivo_VlUnitario.Visible = False
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "")
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "")
                End If
            Else
                Return True
            End If
            ' The authorization flag is reset after a successful path, so a later check starts
            ' from False and must be authorized again.
            X_Autorizou_Credito = False
            Return True
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function

    Private Sub txt_Data_Servico_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Dt_Servico.GotFocus
        Call ComFocus(txt_Dt_Servico, "Data do Serviço.", 0)
    End Sub

    Private Sub txt_Data_Servico_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Dt_Servico.LostFocus
        Call SemFocus(txt_Dt_Servico, 1)
    End Sub

    Private Sub txt_Data_Servico_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Dt_Servico.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Data_Servico_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Dt_Servico.Validating
        Try
            ' An empty date is accepted; only non-blank text is passed to Format_Data.
            If Trim(txt_Dt_Servico.Text) <> "" Then
                ' Format_Data's result is converted with CBool; False cancels validation and keeps
                ' focus on the date field.
                If Not CBool(Format_Data(txt_Dt_Servico, txt_Dt_Servico.Text)) Then
                    e.Cancel = True
                End If
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
End Class

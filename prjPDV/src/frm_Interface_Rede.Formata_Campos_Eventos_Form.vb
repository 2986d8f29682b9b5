' Handles the events of the network interface configuration form. Load fills the permissions
' recordset and sets up the form, and toolbar clicks are turned into shortcut keystrokes. A single
' KeyDown handler sends those keys on to Novo, Gravar, Localizar, Alterar, Excluir and the other
' actions. Field handlers filter typed characters, show focus hints and check codes against the
' database with client-side ADODB recordsets, reporting problems through the main form's shared
' ErrorProvider. The shared variables frm_Nome and Codigo_Pesquisado link this form with its
' search forms and with the Shown handler, and FormClosed closes TbConfiguracoes and TbPermissoes,
' which Load prepares.
Imports ADODB

Partial Public Class frm_Interface_Rede
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only posts a waiting message and then "Pronto." on the main form's status bar;
    ''' Application.DoEvents lets the first message paint before the second one replaces it.
    ''' </summary>
    Private Sub Formata_Campos()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Formatando Campos."
            Application.DoEvents()

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Each recordset is closed only when its State is adStateOpen, because ADODB raises an error
    ''' when Close is called on a recordset that is already closed; setting the variable to Nothing
    ''' afterwards drops the form's reference in either case, and Libera_Form runs last.
    ''' </summary>
    Private Sub frm_Interface_Rede_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            If TbConfiguracoes.State = ADODB.ObjectStateEnum.adStateOpen Then
                TbConfiguracoes.Close()
            End If
            TbConfiguracoes = Nothing

            If TbPermissoes.State = ADODB.ObjectStateEnum.adStateOpen Then
                TbPermissoes.Close()
            End If
            TbPermissoes = Nothing

            Call Libera_Form(Me)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Each branch matches one configured shortcut code (Cd_Novo, Cd_Salvar and the others) pressed
    ''' without Shift, and the toolbar buttons below feed their clicks into this same handler
    ''' through SendKeys. A key that matches no branch passes through with no effect.
    ''' </summary>
    Private Sub frm_Interface_Rede_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Cd_Novo And e.Shift = 0 Then
                e.Handled = False
                Call Novo(0)
                If txt_Empresa.Enabled Then txt_Empresa.Focus()
            ElseIf e.KeyCode = Cd_Salvar And e.Shift = 0 Then
                e.Handled = False
                Call Gravar(0)
            ElseIf e.KeyCode = Cd_Pesquisar And e.Shift = 0 Then
                e.Handled = False

                ' Before searching, the user is offered a chance to save, but only when their
                ' X_ALTERAR permission is true, btn_Editar is disabled and Verifica_Localizar
                ' accepts lbl_Cod.Text for TBL_SAT_CONFIGURACOES_REDE; answering No clears the
                ' shared ErrorProvider instead of saving.
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        If Verifica_Localizar(lbl_Cod.Text, "TBL_SAT_CONFIGURACOES_REDE", "CD_ID", 0) Then
                            ' DefaultButton2 makes No the default answer, so pressing Enter does
                            ' not save.
                            If MsgBox("Salvar Registro?", vbQuestion + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = vbYes Then
                                Call Gravar(0)
                            Else
                                Call frm_Principal.ErrorProvider.Clear()
                            End If
                        End If
                    End If
                End If

                ' When Verifica_ErrorProvider returns true for this form, the handler leaves
                ' before frm_Nome is set and before the search form opens.
                If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then Exit Sub

                ' frm_Nome is shared state: it is set to this form's name just before the search
                ' form opens, and the Shown handler reads the same variable.
                frm_Nome = Me.Name
                Call Centra_Pesquisa(frm_PesqInterfaceRedeSAT, "frm_Interface_Rede")

                ' Localizar and then Loading_Fim run after Centra_Pesquisa returns, the same pair
                ' used in Load, Shown and txt_Codigo_Validating.
                Call Localizar()
                Call Loading_Fim()
            ElseIf e.KeyCode = Cd_Imprimir And e.Shift = 0 Then
                e.Handled = False
                Call Relatorio()
            ElseIf e.KeyCode = Cd_Editar And e.Shift = 0 Then
                e.Handled = False
                Call Alterar()
            ElseIf e.KeyCode = Cd_Excluir And e.Shift = 0 Then
                e.Handled = False
                Call Excluir()
            ElseIf e.KeyCode = Cd_Cancelar And e.Shift = 0 Then
                e.Handled = False
                If txt_Empresa.Enabled Then txt_Empresa.Focus()
                Cancelar()
            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = 0 Then
                e.Handled = False
                Call Informacao_Tabelas(Me, "TBL_SAT_CONFIGURACOES_REDE", "SEL_SAT_CONFIGURACOES_REDE")
            ElseIf e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False
                ' Closing from here still goes through FormClosing, which can ask to save and can
                ' cancel the close.
                Me.Close()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Every key press on the form is handed to Enter_Tab together with its event args.
    ''' </summary>
    Private Sub frm_Interface_Rede_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Call Enter_Tab(Me, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' No toolbar button does the work itself. Each one looks up the description of its shortcut
    ''' code with Busca_Descricao_Tecla and wraps it in braces as SendKeys syntax expects (a code
    ''' described as F2 becomes "{F2}"). It then sends that keystroke, so the action runs through
    ''' the KeyDown dispatcher above.
    ''' </summary>
    Private Sub btn_Novo_Click(sender As Object, e As EventArgs) Handles btn_Novo.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Editar_Click(sender As Object, e As EventArgs) Handles btn_Editar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Excluir_Click(sender As Object, e As EventArgs) Handles btn_Excluir.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other buttons, this one also stores the form's name in frm_Chamou before sending
    ''' the search key.
    ''' </summary>
    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            frm_Chamou = Me.Name
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Salvar_Click(sender As Object, e As EventArgs) Handles btn_Salvar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs once, when the form is first shown. Only when the shared frm_Nome holds
    ''' "CHAMOU_CADASTRO" and Codigo_Pesquisado is above zero does it call Localizar and
    ''' Loading_Fim. Any other frm_Nome value, or a code of zero or less, leaves the form as Load
    ''' set it.
    ''' </summary>
    Private Sub frm_Interface_Rede_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Select Case frm_Nome
                Case "CHAMOU_CADASTRO"
                    If Codigo_Pesquisado > 0 Then Call Localizar() : Call Loading_Fim()
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' TbPermissoes is filled first because KeyDown and FormClosing read its X_ALTERAR field; the
    ''' menu hints, images, saved form settings and focus helpers follow.
    ''' </summary>
    Private Sub frm_Interface_Rede_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Call Get_Permissao_Usuario(TbPermissoes, Me)
            Call Dicas_BarraMenu(Me, bar_Menu)
            Call Carrega_Imagens()
            Call Carrega_Configuracoes_Formulario(Me)
            Call Cria_TxtFoco(Me)

            ' TbConfiguracoes gets the shared connection and a client-side cursor before Novo and
            ' Localizar run; FormClosed closes it later.
            With TbConfiguracoes
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' Novo(0) runs before Localizar and Loading_Fim, and only after those does focus go to
            ' txt_Empresa, if it is enabled.
            Call Novo(0)
            Call Localizar()
            Call Loading_Fim()

            If txt_Empresa.Enabled Then txt_Empresa.Focus()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The unsaved-changes check applies only to users whose X_Alterar value is true. While
    ''' btn_Editar is disabled, the user is asked to save, with Cancel as the default button
    ''' (vbDefaultButton3). Cancel keeps the form open, and Yes calls Gravar(0). No clears the
    ''' shared ErrorProvider and, when the MDI parent is closing, disposes the form.
    ''' </summary>
    Private Sub frm_Interface_Rede_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If TbPermissoes("X_Alterar").Value = True Then
                If btn_Editar.Enabled = False Then
                    Select Case MsgBox(Me.Text & " não salvo." & vbCr & "Salvar Registro?", _
                                             vbDefaultButton3 + vbQuestion + vbYesNoCancel, _
                                             My.Application.Info.Title)
                        Case vbCancel
                            e.Cancel = True
                            Exit Sub
                        Case vbYes
                            Call Gravar(0)
                        Case vbNo
                            Call frm_Principal.ErrorProvider.Clear()
                            If e.CloseReason = CloseReason.MdiFormClosing Then MyBase.Dispose()
                    End Select
                End If

                ' Runs after a Yes or No answer, and also when btn_Editar is enabled: the value
                ' returned by Verifica_ErrorProvider decides whether the close is cancelled,
                ' including right after Gravar(0).
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' ComFocus receives the hint for the focused field; its last argument is 0 here and 1 only for
    ''' txt_Empresa, while every LostFocus handler in the form calls SemFocus with 1.
    ''' </summary>
    Private Sub txt_Filial_GotFocus(sender As Object, e As EventArgs) Handles txt_Filial.GotFocus
        Call ComFocus(txt_Filial, "Código da Filial.", 0)
    End Sub

    Private Sub txt_Filial_LostFocus(sender As Object, e As EventArgs) Handles txt_Filial.LostFocus
        Call SemFocus(txt_Filial, 1)
    End Sub

    Private Sub txt_Filial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Filial.KeyPress
        ' Numeros receives the typed character's code, and its return value, turned back into a
        ' Char, replaces the character the TextBox will insert; txt_Codigo uses the same filter.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Filial_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Filial.KeyDown
        Try
            ' Pressing the Cd_Campo_Pesq key in the field opens the filial search just as clicking
            ' btn_Filial does; the KeyEventArgs is passed on where the click handler expects
            ' EventArgs.
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Filial_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Empty text sets a required-field error and clears lbl_Filial but does not cancel, so focus
    ''' can leave. Text equal to txt_DescCampo skips validation. A number is looked up for the
    ''' current txt_Empresa. Any other text clears the label and sets the required error, again
    ''' without cancelling.
    ''' </summary>
    Private Sub txt_Filial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Filial.Validating
        Try
            If txt_Filial.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")
                lbl_Filial.Text = ""
            ElseIf txt_Filial.Text = txt_DescCampo Then
                Exit Sub
            ElseIf IsNumeric(txt_Filial.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Filial."
                Application.DoEvents()

                Dim RS As New Recordset
                Dim SQL As String

                ' The client-side cursor makes RecordCount return the real row count after
                ' opening; a server-side forward-only cursor can report -1, which is not 0 and
                ' would take the found branch.
                With RS
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' Val and Str turn the text into a number and back, so only digits reach the SQL.
                ' For example, txt_Filial "007" with txt_Empresa "3" gives "CD_FILIAL =  7 AND
                ' CD_EMPRESA =  3", where the extra space is Str's sign position; an empty
                ' txt_Empresa becomes 0.
                SQL = "SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & Str(Val(txt_Filial.Text)) & " AND CD_EMPRESA = " & Str(Val(txt_Empresa.Text))
                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, RS, SQL)

                SQL = ""
                ' No row means no filial with that code under that empresa, and e.Cancel keeps
                ' focus in txt_Filial; a match copies DS_FILIAL into lbl_Filial and passes
                ' Provider_Erro an empty message.
                If RS.RecordCount = 0 Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Filial, "Nenhuma Filial com este Código.")
                    e.Cancel = True
                Else
                    lbl_Filial.Text = RS.Fields("DS_FILIAL").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Filial, "")
                End If

                RS.Close()
                RS = Nothing
                frm_Principal.st_Status.Text = "Pronto."
            Else
                lbl_Filial.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sets frm_Nome to this form's name before opening frm_PesqFilial through Centra_Pesquisa; the
    ''' empresa search button does the same.
    ''' </summary>
    Private Sub btn_Filial_Click(sender As Object, e As EventArgs) Handles btn_Filial.Click
        Try
            frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqFilial, "frm_Interface_Rede")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Empresa_GotFocus(sender As Object, e As EventArgs) Handles txt_Empresa.GotFocus
        Call ComFocus(txt_Empresa, "Código da Empresa.", 1)
    End Sub

    Private Sub txt_Empresa_LostFocus(sender As Object, e As EventArgs) Handles txt_Empresa.LostFocus
        Call SemFocus(txt_Empresa, 1)
    End Sub

    Private Sub txt_Empresa_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Empresa.KeyPress
        ' The character itself, not its code, is passed to Letras, and the result replaces the
        ' typed character.
        e.KeyChar = CChar(Letras(e.KeyChar))
    End Sub

    Private Sub txt_Empresa_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Empresa.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Empresa_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Numeric text is looked up in SEL_EMPRESAS, and non-numeric text opens the frm_PesqEntidades
    ''' search and is checked again afterwards. Empty text only sets the required-field error
    ''' without cancelling, and text equal to txt_DescCampo is left alone.
    ''' </summary>
    Private Sub txt_Empresa_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Empresa.Validating
        Try
            If txt_Empresa.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Empresa, "Código da Empresa é Obrigatório.")
            ElseIf txt_Empresa.Text = txt_DescCampo Then
                Exit Sub
            ElseIf IsNumeric(txt_Empresa.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Empresa."
                Application.DoEvents()

                Dim RS As New Recordset
                Dim SQL As String

                With RS
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' Uses the same Val/Str conversion as the filial query: text "12" is sent as
                ' "CD_EMPRESA =  12".
                SQL = "SELECT DS_EMPRESA FROM DBO.SEL_EMPRESAS WHERE CD_EMPRESA = " & Str(Val(txt_Empresa.Text))
                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, RS, SQL)

                SQL = ""
                ' Zero rows cancels validation so focus stays in txt_Empresa; a match shows
                ' DS_EMPRESA in lbl_Empresa.
                If RS.RecordCount = 0 Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Empresa, "Nenhum Registro com este Código")
                    e.Cancel = True
                Else
                    lbl_Empresa.Text = RS.Fields("DS_EMPRESA").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Empresa, "")
                End If

                RS.Close()
                RS = Nothing
                frm_Principal.st_Status.Text = "Pronto."
            ElseIf txt_Empresa.Text <> "" Then
                ' When the search form returns, txt_Empresa is checked again. Text that is still
                ' non-numeric is wiped, along with its label, and flagged as required. A numeric
                ' code gets the text from Get_Limite_Credito_Extenso appended to whatever
                ' lbl_Empresa already holds.
                frm_Nome = Me.Name
                Call Centra_Pesquisa(frm_PesqEntidades, "frm_Empresa")

                If Not IsNumeric(txt_Empresa.Text) Then
                    txt_Empresa.Text = ""
                    lbl_Empresa.Text = ""
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Empresa, "Código da Empresa é Obrigatório.")
                Else
                    lbl_Empresa.Text = lbl_Empresa.Text & Get_Limite_Credito_Extenso(txt_Empresa.Text)
                End If
            Else
                lbl_Empresa.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Empresa, "Código da Empresa é Obrigatório.")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Empresa_Click(sender As Object, e As EventArgs) Handles btn_Empresa.Click
        Try
            frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqEmpresa, "frm_Interface_Rede")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Imprimir_Click(sender As Object, e As EventArgs) Handles btn_Imprimir.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Imprimir) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Codigo_GotFocus(sender As Object, e As EventArgs) Handles txt_Codigo.GotFocus
        Call ComFocus(txt_Codigo, "Código para Pesquisar.", 0)
    End Sub

    Private Sub txt_Codigo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Codigo.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Codigo_LostFocus(sender As Object, e As EventArgs) Handles txt_Codigo.LostFocus
        Call SemFocus(txt_Codigo, 1)
    End Sub

    ''' <summary>
    ''' A numeric code that exists in TBL_SAT_CONFIGURACOES_REDE becomes Codigo_Pesquisado and is
    ''' passed to Localizar. A missing code shows a message, clears the field and calls Novo(0).
    ''' Non-numeric text only resets the status text.
    ''' </summary>
    Private Sub txt_Codigo_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Codigo.Validating
        Try
            If txt_Codigo.Text = txt_DescCampo Then
                Exit Sub
            ElseIf IsNumeric(txt_Codigo.Text) Then
                Dim RS As New Recordset

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."
                Application.DoEvents()

                Dim SQL As String

                With RS
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' For text "25" the query reads "WHERE (CD_ID =  25)"; only CD_ID is selected,
                ' since this step just tests whether the code exists.
                SQL = "SELECT CD_ID FROM DBO.TBL_SAT_CONFIGURACOES_REDE WHERE (CD_ID = " & Str(Val(txt_Codigo.Text)) & ")"
                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, RS, SQL)

                SQL = ""
                If RS.RecordCount > 0 Then
                    Codigo_Pesquisado = RS.Fields("CD_ID").Value
                    Call Localizar()
                    Call Loading_Fim()
                Else
                    MsgBox("Nenhum Registro Localizado!" & vbNewLine &
                           "O Código Digitado é Utilizado Apenas para Pesquisa.", vbExclamation, My.Application.Info.Title)

                    If txt_Codigo.Enabled Then txt_Codigo.Focus()
                    txt_Codigo.Text = ""

                    Call Novo(0)
                End If

                RS.Close()
                RS = Nothing
            End If

            ' Reached on every path except the txt_DescCampo early exit, including for non-numeric
            ' text.
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The interface type, wireless network name and security type controls only exchange focus
    ''' hints through ComFocus and SemFocus, with the same 0 and 1 arguments as txt_Filial.
    ''' </summary>
    Private Sub cmb_TipoInterface_GotFocus(sender As Object, e As EventArgs) Handles cmb_TipoInterface.GotFocus
        Call ComFocus(cmb_TipoInterface, "Tipo de Interface.", 0)
    End Sub

    Private Sub cmb_TipoInterface_LostFocus(sender As Object, e As EventArgs) Handles cmb_TipoInterface.LostFocus
        Call SemFocus(cmb_TipoInterface, 1)
    End Sub

    Private Sub txt_NomeRedeSemFio_GotFocus(sender As Object, e As EventArgs) Handles txt_NomeRedeSemFio.GotFocus
        Call ComFocus(txt_NomeRedeSemFio, "Nome da Rede Sem Fio.", 0)
    End Sub

    Private Sub txt_NomeRedeSemFio_LostFocus(sender As Object, e As EventArgs) Handles txt_NomeRedeSemFio.LostFocus
        Call SemFocus(txt_NomeRedeSemFio, 1)
    End Sub

    Private Sub cmb_TipoSeguranca_GotFocus(sender As Object, e As EventArgs) Handles cmb_TipoSeguranca.GotFocus
        Call ComFocus(cmb_TipoSeguranca, "Tipo de Segurança WiFi.", 0)
    End Sub

    Private Sub cmb_TipoSeguranca_LostFocus(sender As Object, e As EventArgs) Handles cmb_TipoSeguranca.LostFocus
        Call SemFocus(cmb_TipoSeguranca, 1)
    End Sub

End Class

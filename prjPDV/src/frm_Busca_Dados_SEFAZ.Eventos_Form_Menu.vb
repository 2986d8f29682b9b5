' Code-behind for a form that uses an embedded web browser: it takes a number from the clipboard,
' lets the user pick a state code, generates a captcha, and offers back and forward navigation.
' Load fills the state list and records the calling form in frm_Chamou. Shown uses frm_Chamou to
' copy the caller's Tag. FormClosed clears frm_Chamou and frm_Nome and releases the form. Every
' handler catches its own exceptions and reports them to Trata_Erros with the current method name,
' so a failure never escapes the event.
Imports ADODB

Imports System.Drawing.Imaging

Imports System.Drawing.Drawing2D

Partial Public Class frm_Busca_Dados_SEFAZ
    Inherits System.Windows.Forms.Form

#Region "Procedimentos Internos"
    ''' <summary>
    ''' Takes every button image from the shared ImageList on frm_Principal, so the indices must
    ''' match that list's order. A missing index raises an exception that is reported, and any
    ''' images assigned before it stay in place.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            btn_Avancar.Image = frm_Principal.img_Menus.Images(25)
            btn_Voltar.Image = frm_Principal.img_Menus.Images(26)
            bar_Menu.ImageList = frm_Principal.img_Menus
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)

            btn_Importar_Dados.Image = frm_Principal.img_Menus.Images(60)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Procedimentos de Formulário"
    ''' <summary>
    ''' Clears the shared frm_Chamou and frm_Nome so the next form opened does not inherit this
    ''' caller. Libera_Form runs last, after the permissions object has been dropped.
    ''' </summary>
    Private Sub frm_Consulta_NFE_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' State 1 is ADODB's open state; closing only then avoids calling Close on an object
            ' that is already closed.
            If TbPermissoes.State = 1 Then TbPermissoes.Close()
            TbPermissoes = Nothing

            frm_Chamou = String.Empty

            frm_Nome = String.Empty

            Call Libera_Form(Me)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the info-table and exit shortcuts only when Shift is not held, so Shift plus the
    ''' same key falls through untouched. The key is not marked handled, so it still propagates.
    ''' </summary>
    Private Sub frm_Consulta_NFE_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Cd_InfoTab And e.Shift = 0 Then
                e.Handled = 0
                Call Informacao_Tabelas(Me, "", "")
            Else
                If e.KeyCode = Cd_Sair And e.Shift = 0 Then
                    e.Handled = 0
                    Me.Close()
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Consulta_NFE_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Passes every key press to Enter_Tab, which receives the event args as well as the
            ' form.
            Call Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The setup order matters: the state list is filled before the default is chosen, and
    ''' frm_Chamou is read from frm_Nome here so that Shown can use it.
    ''' </summary>
    Private Sub frm_Consulta_NFE_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            cmb_UF.Items.Clear()

            ' Only these eight codes are offered. Setting Text to "SC" afterwards selects the
            ' matching entry.
            cmb_UF.Items.Add("BA")
            cmb_UF.Items.Add("MG")
            cmb_UF.Items.Add("MT")
            cmb_UF.Items.Add("PA")
            cmb_UF.Items.Add("PR")
            cmb_UF.Items.Add("RS")
            cmb_UF.Items.Add("SC")
            cmb_UF.Items.Add("SP")

            Call Dicas_BarraMenu(Me, bar_Menu)

            Call Carrega_Imagens()

            Call Carrega_Configuracoes_Formulario(Me)

            Call Cria_TxtFoco(Me)

            cmb_UF.Text = "SC"

            frm_Chamou = frm_Nome
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Evento dos Botões do Menu"
    Private Sub btn_Ajuda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ajuda.Click
        Try
            ' Turns the click into the equivalent keystroke by wrapping the key's description in
            ' braces for SendKeys. The action then runs through the form's key handling, just as a
            ' real key press would.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Informacao.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            Call Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs after Load, so frm_Chamou is already set.
    ''' </summary>
    Private Sub frm_Consulta_NFE_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            Nr_Inscricao = Clipboard.GetText

            ' Strips separators so only digits remain, for example "12.345.678/0001-90" becomes
            ' "12345678000190". Other characters in the clipboard text are kept.
            Nr_Inscricao = Replace(Nr_Inscricao, ".", "")
            Nr_Inscricao = Replace(Nr_Inscricao, "/", "")
            Nr_Inscricao = Replace(Nr_Inscricao, "-", "")

            ' Only these two callers supply a Tag. For any other caller, the Tag keeps its current
            ' value.
            Select Case frm_Chamou
                Case "frm_Clientes"
                    Me.Tag = frm_Clientes.Tag
                Case "frm_Clientes_Simplificado"
                    Me.Tag = frm_Clientes_Simplificado.Tag
            End Select

            ' The captcha is generated only after the number and Tag are in place.
            Call Gerar_Captcha()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


#End Region

#Region "Procedimento Referente a barra de menu do navegador web"
    ''' <summary>
    ''' Both navigation buttons pass straight to the browser's history. An error raised there is
    ''' caught and reported.
    ''' </summary>
    Private Sub btn_Voltar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Voltar.Click
        Try
            Call navegador.GoBack()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Avancar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Avancar.Click
        Try
            Call navegador.GoForward()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


#End Region

End Class

' Holds the keyboard, button and field-validation handlers of a simplified customer form. Every
' toolbar button sends its shortcut key with SendKeys, so all commands go through the form's
' KeyDown handler, which dispatches to Novo, Gravar, Localizar, Relatorio, Alterar, Excluir,
' Cancelar and Informacao_Tabelas. Field handlers clean and check their input and report problems
' through the shared frm_Principal.ErrorProvider, which the search shortcut checks before it runs.
' The handlers also share state: the city lookup writes lbl_Cidade as "city/UF", and the
' state-registration check splits that text to get the UF, so the city must be validated before
' the registration number.
Partial Public Class frm_Clientes_Simplificado
    Inherits System.Windows.Forms.Form

#Region "TECLAS DE ATALHO DO MENU"
    ''' <summary>
    ''' Each branch compares the key with one of the configurable shortcut codes and runs only when
    ''' Shift is not held, since e.Shift = 0 is False for the Boolean. Each branch ends with Exit
    ''' Sub, so one key press runs at most one command.
    ''' </summary>
    Private Sub frm_Clientes_Simplificado_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            '-----------------------------------------------------------
            'NOVO
            If e.KeyCode = Cd_Novo And e.Shift = 0 Then
                e.Handled = False
                ' Novo runs before the focus move, so txt_Codigo only gets focus if it is enabled
                ' after Novo has run.
                Novo(0)
                If txt_Codigo.Enabled = True Then
                    txt_Codigo.Focus()
                End If
                Exit Sub
            End If
            '-----------------------------------------------------------
            'SALVAR
            If e.KeyCode = Cd_Salvar And e.Shift = 0 Then
                e.Handled = False
                Gravar(0)
                Exit Sub
            End If
            '---------------------------------------------------------
            'LOCALIZAR
            If e.KeyCode = Cd_Pesquisar And e.Shift = 0 Then
                e.Handled = False

                '-----------------------------------------------------------------------------
                'PERGUNTA SALVAR ANTES DE PESQUISAR
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If Verifica_Localizar(lbl_Cod.Text, "TBL_ENTIDADES", "CD_ENTIDADE", 0) = True Then
                        If btn_Editar.Enabled = False Then
                            If MsgBox("Salvar Registro?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbYes Then
                                Gravar(0)
                            Else
                                frm_Principal.ErrorProvider.Clear()
                            End If
                        End If
                    End If
                End If
                '-----------------------------------------------------------------------------

                If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then Exit Sub
                ' frm_Nome and the search form's caption are set before Localizar is called, so
                ' the shared search form knows which form asked for it.
                frm_Nome = Me.Name
                frm_PesqEntidades.Text = "Pesquisa Clientes"
                Call Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes_Simplificado")
                Localizar()
                Exit Sub
            End If
            '--------------------------------------------------------
            'Relatorio
            If e.KeyCode = Cd_Imprimir And e.Shift = 0 Then
                e.Handled = False
                Relatorio()
                Exit Sub
            End If
            '---------------------------------------------------------
            'ALTERAR
            If e.KeyCode = Cd_Editar And e.Shift = 0 Then
                e.Handled = False
                Alterar()
                Exit Sub
            End If
            '-----------------------------------------------------------
            'EXCLUIR
            If e.KeyCode = Cd_Excluir And e.Shift = 0 Then
                e.Handled = False
                Excluir()
                Exit Sub
            End If
            '-----------------------------------------------------------
            'CANCELAR
            If e.KeyCode = Cd_Cancelar And e.Shift = 0 Then
                e.Handled = False
                ' Focus moves to txt_Codigo before Cancelar runs, which is the reverse of the
                ' order used for Novo.
                If txt_Codigo.Enabled = True Then
                    txt_Codigo.Focus()
                End If
                Cancelar()
                Exit Sub
            End If
            '-----------------------------------------------------------
            'INFORMACOES DA TABELA
            If e.KeyCode = Cd_InfoTab And e.Shift = 0 Then
                e.Handled = False
                Informacao_Tabelas(Me, "TBL_ENTIDADES", "SEL_CLIENTES")
                Exit Sub
            End If
            '----------------------------------------------------------
            'SAIR
            If e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False
                Me.Close()
                Exit Sub
            End If
        Catch ex As Exception
            ' Every handler in this file catches its own exceptions and passes the message, plus
            ' the running method's name taken by reflection, to Trata_Erros, so an error is
            ' reported instead of escaping the event.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub frm_Clientes_Simplificado_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Each key press that reaches the form is passed to Enter_Tab together with the form
            ' itself.
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "FORM E BOTÕES"
    Private Sub frm_Clientes_Simplificado_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ' Permissions are loaded first, into TbPermissoes, because the search shortcut later
            ' reads X_ALTERAR from it.
            Call Get_Permissao_Usuario(TbPermissoes, Me)
            Call Dicas_BarraMenu(Me, bar_Menu)
            Carrega_Imagens()
            Call Carrega_Configuracoes_Formulario(Me)
            Call Cria_TxtFoco(Me)
            ' TbClientes gets the shared connection and a client-side cursor before anything else
            ' uses it. A client-side ADO cursor makes RecordCount available.
            TbClientes.ActiveConnection = CnBanco
            TbClientes.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            Carrega_Configuracoes_Empresa()

            'Caregar configuraçoes padrão do sistema 
            Dim DSConfiguracoes As New DataSet
            DSConfiguracoes = Get_Configuracoes_Padrao_Sistema()
            ' The two required-field flags are read from the first row of the first table only. If
            ' the DataSet has no tables or no rows, both flags keep whatever values they already
            ' had.
            If DSConfiguracoes.Tables.Count > 0 Then
                If DSConfiguracoes.Tables(0).Rows.Count > 0 Then
                    Me.X_Classificacao_Obrigatorio = DSConfiguracoes.Tables(0).Rows(0)("X_CLASSIFICACAO_CLIENTE_OBRIGATORIO").ToString
                    Me.X_Grupo_Obrigatorio = DSConfiguracoes.Tables(0).Rows(0)("X_GRUPO_CLIENTE_OBRIGATORIO").ToString
                End If
            End If

            ' Novo(0) runs last, after the connection and settings are ready. It is the same call
            ' that the new-record shortcut makes.
            Novo(0)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_IE_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_IE.GotFocus
        Call ComFocus(txt_IE, "Inscrição Estadual.", 0)
    End Sub
    Private Sub txt_IE_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_IE.KeyPress
        ' The typed character is replaced by whatever Letras returns for it.
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    Private Sub txt_IE_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_IE.LostFocus
        Call SemFocus(txt_IE, 1)
    End Sub
    Private Sub txt_IE_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_IE.Validating
        Try

            ' Without a city there is no UF to check the number against, so an error is set and
            ' the check stops here.
            If lbl_Cidade.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_IE, "Cidade não informada impossível válidar Inscrição Estadual.")
                Exit Sub
            End If


            ' lbl_Cidade holds "city/UF" as written by txt_Cidade_Validating, so element 1 is the
            ' UF. For example, "Curitiba/PR" gives "PR". If the label contained no slash, reading
            ' element 1 would throw and end up in the Catch.
            Dim Utilizada() As String = Split(lbl_Cidade.Text, "/")

            If Trim(txt_IE.Text) = "" Then
                ' A blank field is turned into the word ISENTO before it is checked, so CheckIE
                ' always receives some text.
                txt_IE.Text = "ISENTO"
            End If

            ' CheckIE returns an error message, and an empty string when the number is valid for
            ' that UF. Its result is stored directly as the control's error.
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_IE, CheckIE(txt_IE.Text, Trim(Utilizada(1))))

            If frm_Principal.ErrorProvider.GetError(txt_IE) <> "" Then
                ' On failure, CheckIE is called again and the entered text is appended to its
                ' message. On success, the error is cleared and Mascara_IE reformats the text for
                ' the UF.
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_IE, CheckIE(txt_IE.Text, Trim(Utilizada(1))) & " - " & txt_IE.Text)
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_IE, "")
                txt_IE.Text = Mascara_IE(Trim(Utilizada(1)), txt_IE.Text)

            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Novo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Novo.Click
        Try
            ' Each button sends its own shortcut key, wrapped in braces as SendKeys requires for
            ' named keys. The click therefore follows the same path in the KeyDown handler as
            ' pressing the key.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Editar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Editar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Excluir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Excluir.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Pesquisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Pesquisar.Click
        Try
            ' frm_Chamou is set to this form's name before the search key is sent. It is a shared
            ' value that the Shown handler also reads.
            frm_Chamou = Me.Name
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Salvar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Salvar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Ajuda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ajuda.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Informacao_Click(sender As System.Object, e As System.EventArgs) Handles btn_Informacao.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

    Private Sub txt_Regiao_TextChanged(sender As System.Object, e As System.EventArgs) Handles txt_IE.TextChanged

    End Sub

#Region "AO ENTRAR NO FORMULARIO"

    Private Sub frm_Clientes_Simplificado_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try

            Dim Trb_Chamou As String
            Trb_Chamou = frm_Chamou

            ' Only the "CHAMOU_CADASTRO" caller triggers anything. In that case frm_Detalhamento
            ' takes frm_Nome, and Localizar runs only if a positive Codigo_Pesquisado is waiting.
            ' Any other value of frm_Chamou does nothing.
            Select Case Trb_Chamou
                Case "CHAMOU_CADASTRO"
                    frm_Detalhamento = frm_Nome
                    If Codigo_Pesquisado > 0 Then
                        Localizar()
                    End If
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

#Region "FRAME CLIENTE"

#Region "TEXTBOX N°CNPJ"
    Private Sub txt_NrCNPJ_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrCNPJ.GotFocus
        Call ComFocus(txt_NrCNPJ, "Número do CNPJ/CPF.", 0)
    End Sub
    Private Sub txt_NrCNPJ_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrCNPJ.LostFocus
        Call SemFocus(txt_NrCNPJ, 1)
    End Sub
    Private Sub txt_NrCNPJ_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_NrCNPJ.Validating
        Try

            ' An empty field is reported as required and nothing else is checked.
            If Trim(txt_NrCNPJ.Text) = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_NrCNPJ, "Número do CNPJ / CPF é Obrigatório.")
                Exit Sub
            End If

            ' When the text equals txt_DescCampo, the field is left untouched and no error is set
            ' or cleared.
            If txt_NrCNPJ.Text = txt_DescCampo Then
                Exit Sub
            End If

            'VERIFICAR SE E CGC OU CPF
            '-----------------------------------------------------------------------------------------------
            txt_NrCNPJ.Text = Replace(txt_NrCNPJ.Text, ".", "")
            txt_NrCNPJ.Text = Replace(txt_NrCNPJ.Text, "/", "")
            txt_NrCNPJ.Text = Replace(txt_NrCNPJ.Text, "-", "")

            ' Only 11 characters (CPF) or 14 characters (CNPJ) are accepted. Any other length is
            ' rejected before a checksum is tried.
            If Len(txt_NrCNPJ.Text) <> 14 And Len(txt_NrCNPJ.Text) <> 11 Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_NrCNPJ, "Informe um CNPJ ou CPF Válido..")
                Exit Sub
            End If

            'CPF
            If Len(txt_NrCNPJ.Text) = 11 Then
                If CPF_VALIDO(txt_NrCNPJ.Text) = True Then
                    ' A valid CPF is reformatted as 3.3.3-2. For example, 12345678901 becomes
                    ' 123.456.789-01.
                    txt_NrCNPJ.Text = Mid(txt_NrCNPJ.Text, 1, 3) & "." & Mid(txt_NrCNPJ.Text, 4, 3) & "." & Mid(txt_NrCNPJ.Text, 7, 3) & "-" & Mid(txt_NrCNPJ.Text, 10, 2)

                    'VERIFICA SE JA EXISTE CGC OU CPF
                    Call Verifica_CNPJ_CPF_Duplicado()
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_NrCNPJ, "")
                Else
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_NrCNPJ, "O Número " & txt_NrCNPJ.Text & " é um CPF Informado é Inválido.")
                End If
            ElseIf Len(txt_NrCNPJ.Text) = 14 Then
                ' CNPJ digits are checked with the Mivorio utility's CnpjValido, whereas the CPF
                ' is checked with the form's CPF_VALIDO.
                If Mivorio.Empresarial.Utilitarios.UtilitarioTexto.CnpjValido(txt_NrCNPJ.Text) = True Then

                    ' A valid CNPJ is reformatted as 2.3.3/4-2. For example, 12345678000195
                    ' becomes 12.345.678/0001-95.
                    txt_NrCNPJ.Text = Mid(txt_NrCNPJ.Text, 1, 2) & "." & Mid(txt_NrCNPJ.Text, 3, 3) & "." & Mid(txt_NrCNPJ.Text, 6, 3) & "/" & Mid(txt_NrCNPJ.Text, 9, 4) & "-" & Mid(txt_NrCNPJ.Text, 13, 2)

                    'VERIFICA SE JA EXISTE CGC OU CPF
                    Call Verifica_CNPJ_CPF_Duplicado()

                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_NrCNPJ, "")
                Else
                    ' When the checksum fails, the digits are left stripped and unformatted, and
                    ' the message includes them.
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_NrCNPJ, "O Número " & txt_NrCNPJ.Text & " é um CNPJ Informado é Inválido.")
                End If
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "TEXTBOX CLIENTE"
    Private Sub txt_Entidade_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Entidade.GotFocus
        Try
            Call ComFocus(txt_Entidade, "Razão Social do Cliente.", 0)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Entidade_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Entidade.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    Private Sub txt_Entidade_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Entidade.LostFocus
        Try
            Call SemFocus(txt_Entidade, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Entidade_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Entidade.Validating
        Try
            If Trim(txt_Entidade.Text) = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Nome do Cliente é Obrigatório.")
                Exit Sub
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "")
                If txt_Fantasia.Text = "" Then
                    ' Nome Fantasia is filled from the company name only while it is empty, so a
                    ' value the user typed is never overwritten.
                    txt_Fantasia.Text = txt_Entidade.Text
                End If
            End If
            Exit Sub
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "TEXTBOX FANTASIA"
    Private Sub txt_Fantasia_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Fantasia.GotFocus
        Call ComFocus(txt_Fantasia, "Nome Fantasia do Cliente.", 0)
    End Sub
    Private Sub txt_Fantasia_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Fantasia.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    Private Sub txt_Fantasia_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Fantasia.LostFocus
        Call SemFocus(txt_Fantasia, 1)
    End Sub

#End Region

#Region "TEXTBOX CEP"
    Private Sub txt_CEP_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_CEP.GotFocus
        Call ComFocus(txt_CEP, "Número do CEP.", 1)
    End Sub
    Private Sub txt_CEP_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_CEP.KeyPress
        ' The character is converted to its code for Numeros, and the returned code is converted
        ' back to the character that actually gets typed.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_CEP_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_CEP.LostFocus
        Call SemFocus(txt_CEP, 1)
    End Sub
    Private Sub txt_CEP_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_CEP.Validating

        Try
            ' Hyphens are removed before the emptiness test, so a field holding only the mask
            ' separator counts as empty.
            If Trim(Replace(txt_CEP.Text, "-", "")) = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_CEP, "Número do CEP é Obrigatório.")
                Exit Sub
            End If

            If txt_CEP.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' Only exactly 8 characters once the hyphen is removed start a lookup. For example,
            ' 12345-678 gives 8. The text is stored in the shared CEP value that CEP_WebService
            ' reads.
            If Len(Replace(txt_CEP.Text, "-", "")) = 8 Then
                CEP = txt_CEP.Text
                ' A successful lookup does not clear txt_CEP's error here. That error is cleared
                ' by txt_Cidade_Validating when a city is found.
                CEP_WebService()
            Else
                If Trim(txt_CEP.Text) = "" Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_CEP, "Número do CEP é Obrigatório.")
                Else
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_CEP, "Número do CEP Informado é Inválido.")
                End If

            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

#Region "TEXTBOX CIDADE"
    Private Sub txt_Cidade_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cidade.GotFocus
        Call ComFocus(txt_Cidade, "Código da Cidade do Cliente.", 1)
    End Sub
    Private Sub txt_Cidade_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Cidade.KeyDown
        Try
            '-----------------------------------------------------------
            'PESQUISAR
            If e.KeyCode = Cd_Campo_Pesq Then
                ' The search key in the city field runs the same handler as the city search
                ' button.
                btn_Cidade_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    Private Sub txt_Cidade_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Cidade.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_Cidade_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cidade.LostFocus
        Call SemFocus(txt_Cidade, 1)
    End Sub
    Private Sub txt_Cidade_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Cidade.Validating
        Try

            ' An empty code is reported as required before the txt_DescCampo comparison and the
            ' numeric test.
            If txt_Cidade.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade, "Código da Cidade é Obrigatório.")
                Exit Sub
            End If

            If txt_Cidade.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' The query runs only when IsNumeric accepts the text, because the text is
            ' concatenated directly into the WHERE clause as a number. Non-numeric text clears the
            ' city label and X_ESTRANGEIRA and reports the field as required.
            If IsNumeric(txt_Cidade.Text) = True Then
                Dim TbCidades As ADODB.Recordset
                Dim Sql As String

                ' The status bar message and DoEvents let the message paint before the query
                ' blocks the UI thread.
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Cidade."
                Application.DoEvents()
                TbCidades = New ADODB.Recordset
                With TbCidades
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    Sql = "SELECT " & _
                          "CD_CIDADE, " & _
                          "DS_CIDADE, " & _
                          "DS_UF, " & _
                          "X_ESTRANGEIRA " & _
                          "FROM DBO.SEL_ENDERECO_CIDADES " & _
                          "WHERE CD_CIDADE = " & txt_Cidade.Text
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbCidades, Sql)
                    Sql = String.Empty
                    ' RecordCount is meaningful here because of the client-side cursor. When no
                    ' row is found, e.Cancel keeps focus in the field, and this is the only
                    ' validator in the file that cancels.
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade, "Nenhuma Cidade com este Código.")
                        e.Cancel = True
                    Else
                        ' The "city/UF" format written here is what txt_IE_Validating splits on
                        ' the slash.
                        lbl_Cidade.Text = .Fields("DS_CIDADE").Value & "/" & .Fields("DS_UF").Value
                        Me.X_ESTRANGEIRA = .Fields("X_ESTRANGEIRA").Value

                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade, "")
                        ' Finding the city also clears any error pending on the CEP field.
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_CEP, "")


                    End If
                    ' The recordset is closed and released on both the found and not-found paths.
                    .Close()
                End With
                TbCidades = Nothing
            Else

                lbl_Cidade.Text = ""
                Me.X_ESTRANGEIRA = False
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade, "Código da Cidade é Obrigatório.")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#End Region

End Class

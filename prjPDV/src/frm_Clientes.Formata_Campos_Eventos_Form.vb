' Customer registration form: it formats its numeric fields, runs the form's lifecycle (load,
' shown, closing, closed), turns keyboard shortcuts into record actions, and checks the state
' registration fields against the state taken from the city label. The toolbar buttons do not call
' the actions directly. Each one sends its configured shortcut key with SendKeys, so
' frm_Clientes_KeyDown is the one dispatcher for both mouse and keyboard. The handlers share the
' TbClientes and TbPermissoes recordsets, frm_Principal.ErrorProvider and the Variaveis globals
' (frm_Nome, frm_Chamou, Codigo_Pesquisado). Load must fetch permissions before KeyDown or
' FormClosing read TbPermissoes.
Partial Public Class frm_Clientes
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' PROCEDIMENTO RESPONSÁVEL POR GERENCIAR AS MÁSCARAS DOS CAMPOS
    ''' </summary>
    Private Sub Formata_Campos()
        ' Works in two passes over the same fields. The first pass puts 0 into any box whose text
        ' IsNumeric rejects, so the Format calls in the second pass never get non-numeric text.
        ' The second pass rewrites each box with the named "Standard" format, which adds thousand
        ' separators and two decimals in the current culture.
        Try
            ' Application.DoEvents lets the status bar repaint this message before the formatting
            ' work starts; without it the text would not show until the handler returns.
            frm_Principal.st_Status.Text = "Aguarde... Formatando Campos."
            Application.DoEvents()
            '==============================================================================
            If IsNumeric(txt_PrJuros.Text) = False Then txt_PrJuros.Text = 0
            ' The zero is written as text into the box, so the Format pass below reads "0" and
            ' shows it as 0.00.
            If IsNumeric(txt_PrMulta.Text) = False Then txt_PrMulta.Text = 0
            If IsNumeric(txt_VlRenda_Familiar.Text) = False Then txt_VlRenda_Familiar.Text = 0
            If IsNumeric(txt_VlSalario.Text) = False Then txt_VlSalario.Text = 0
            If IsNumeric(txt_VlSalario_Conjuge.Text) = False Then txt_VlSalario_Conjuge.Text = 0
            If IsNumeric(txt_PrDesconto_Financeiro.Text) = False Then txt_PrDesconto_Financeiro.Text = 0
            If IsNumeric(txt_VlAluguel.Text) = False Then txt_VlAluguel.Text = 0
            If IsNumeric(txt_VlFinanciamento.Text) = False Then txt_VlFinanciamento.Text = 0
            If IsNumeric(txt_VlOutras_Rendas.Text) = False Then txt_VlOutras_Rendas.Text = 0
            If IsNumeric(txt_PrDesconto_Boleto.Text) = False Then txt_PrDesconto_Boleto.Text = 0
            If IsNumeric(txt_PrCota_Capital_Funrural.Text) = False Then txt_PrCota_Capital_Funrural.Text = 0
            If IsNumeric(txt_VlLimite_Credito.Text) = False Then txt_VlLimite_Credito.Text = 0
            If IsNumeric(txt_PrComissaoVendedor.Text) = False Then txt_PrComissaoVendedor.Text = 0
            '==============================================================================
            txt_PrJuros.Text = Format(txt_PrJuros.Text, "Standard")
            txt_PrMulta.Text = Format(txt_PrMulta.Text, "Standard")
            txt_VlRenda_Familiar.Text = Format(txt_VlRenda_Familiar.Text, "Standard")
            txt_VlSalario.Text = Format(txt_VlSalario.Text, "Standard")
            txt_VlSalario_Conjuge.Text = Format(txt_VlSalario_Conjuge.Text, "Standard")
            txt_PrDesconto_Financeiro.Text = Format(txt_PrDesconto_Financeiro.Text, "Standard")
            txt_VlAluguel.Text = Format(txt_VlAluguel.Text, "Standard")
            txt_VlFinanciamento.Text = Format(txt_VlFinanciamento.Text, "Standard")
            txt_VlOutras_Rendas.Text = Format(txt_VlOutras_Rendas.Text, "Standard")
            txt_PrDesconto_Boleto.Text = Format(txt_PrDesconto_Boleto.Text, "Standard")
            ' This is the only field converted with CDbl and given a custom pattern with five
            ' decimals. For example 1234.5 becomes "1,234.50000" under en-US and "1.234,50000"
            ' under pt-BR, because the comma and point in the pattern are replaced by the
            ' culture's separators.
            txt_PrCota_Capital_Funrural.Text = Format(CDbl(txt_PrCota_Capital_Funrural.Text), "#,#####0.00000")
            txt_VlLimite_Credito.Text = Format(txt_VlLimite_Credito.Text, "Standard")
            txt_PrComissaoVendedor.Text = Format(txt_PrComissaoVendedor.Text, "Standard")
            '==============================================================================
            frm_Principal.st_Status.Text = "Pronto."
        Catch Ex As Exception
            ' Every handler here reports errors the same way: the exception message plus the name
            ' of the running method (taken through reflection) and the form name go to
            ' Trata_Erros, and the handler then returns without rethrowing.
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    '===================================================================================================================================
    Private Sub frm_Clientes_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' State 1 is the ADODB open state. Close is called only on an open recordset, and the
            ' reference is cleared afterwards in either case, before Libera_Form receives the
            ' form.
            If TbClientes.State = 1 Then TbClientes.Close()
            TbClientes = Nothing
            If TbPermissoes.State = 1 Then TbPermissoes.Close()
            TbPermissoes = Nothing
            Call Procedures.Libera_Form(Me)
        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Clientes_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' The unsaved-record prompt and the ErrorProvider check run only for users whose
            ' permission row allows changes. A disabled Editar button is read as the sign that a
            ' record is being edited.
            If TbPermissoes.Fields("X_Alterar").Value = True Then
                If btn_Editar.Enabled = False Then
                    ' The style flags add up: AbortRetryIgnore (2) plus OkCancel (1) gives 3,
                    ' which is YesNoCancel. That is why the cases test Yes, No and Cancel.
                    ' DefaultButton3 makes Cancel the default answer.
                    Select Case MsgBox(Me.Text & " não salvo." & vbCr & "Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel + MsgBoxStyle.DefaultButton3, My.Application.Info.Title)
                        '-------------------------------------------------------------------------------------------------------
                        Case MsgBoxResult.Cancel
                            ' Cancelling keeps the form open, and Exit Sub skips the ErrorProvider
                            ' check below so it cannot change e.Cancel.
                            e.Cancel = True
                            Exit Sub
                        '-------------------------------------------------------------------------------------------------------
                        Case MsgBoxResult.Yes
                            ' Saving does not decide on its own whether the form closes. The
                            ' ErrorProvider check after this Select still runs and can keep the
                            ' form open.
                            Call Gravar(0)
                        '-------------------------------------------------------------------------------------------------------
                        Case MsgBoxResult.No
                            ' Discarding clears every pending field error, so the check below lets
                            ' the close go ahead. When the close comes from the MDI parent
                            ' closing, the form is also disposed here.
                            frm_Principal.ErrorProvider.Clear()
                            If e.CloseReason = CloseReason.MdiFormClosing Then Me.Dispose()
                        '-------------------------------------------------------------------------------------------------------
                    End Select
                End If
                ' This runs after any answer except Cancel, and also when no record is being
                ' edited. It keeps the form open while the shared ErrorProvider still reports an
                ' error for this form.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If
        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Clientes_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Each shortcut is a configurable key code held in Variaveis and matches only when
            ' Shift is not held. e.Handled stays False, so the key still reaches the other
            ' handlers, including KeyPress.
            If e.KeyCode = Variaveis.Cd_Novo And e.Shift = False Then
                e.Handled = False
                Call Novo(0)
                ' The focus moves to the code box only when Novo has left it enabled.
                If txt_Codigo.Enabled = True Then txt_Codigo.Focus()
            ElseIf e.KeyCode = Variaveis.Cd_Salvar And e.Shift = False Then
                e.Handled = False
                Call Gravar(0)
            ElseIf e.KeyCode = Variaveis.Cd_Pesquisar And e.Shift = False Then
                e.Handled = False
                ' Before a search replaces the current record, a user with change permission is
                ' asked to save. This happens only when the code in lbl_Cod exists in
                ' TBL_ENTIDADES and the form is in edit mode; answering No drops the pending field
                ' errors instead.
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If Verifica_Localizar(lbl_Cod.Text, "TBL_ENTIDADES", "CD_ENTIDADE", 0) = True AndAlso btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            Call Gravar(0)
                        Else
                            frm_Principal.ErrorProvider.Clear()
                        End If
                    End If
                End If
                ' The search is not opened while any field error remains, for example after a save
                ' that failed validation.
                If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then Exit Sub
                ' The search form gets its title and is centred from this form's name before
                ' Localizar loads the chosen record.
                frm_Nome = Me.Name
                frm_PesqEntidades.Text = "Pesquisa Clientes"
                Call Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")
                Call Localizar()
            ElseIf e.KeyCode = Variaveis.Cd_Imprimir And e.Shift = False Then
                e.Handled = False
                Call Relatorio()
            ElseIf e.KeyCode = Variaveis.Cd_Editar And e.Shift = False Then
                e.Handled = False
                Call Alterar()
            ElseIf e.KeyCode = Variaveis.Cd_Excluir And e.Shift = False Then
                e.Handled = False
                Call Excluir()
            ElseIf e.KeyCode = Variaveis.Cd_Cancelar And e.Shift = False Then
                e.Handled = False
                ' Focus is moved to the code box before Cancelar runs, so it leaves the field
                ' being edited first.
                If txt_Codigo.Enabled = True Then txt_Codigo.Focus()
                Call Cancelar()
            ElseIf e.KeyCode = Variaveis.Cd_InfoTab And e.Shift = False Then
                e.Handled = False
                ' Shows information for TBL_ENTIDADES together with SEL_CLIENTES.
                Call Procedures.Informacao_Tabelas(Me, "TBL_ENTIDADES", "SEL_CLIENTES")
            ElseIf e.KeyCode = Variaveis.Cd_Sair And e.Shift = False Then
                e.Handled = False
                Me.Close()
            End If
        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Clientes_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Every key press on the form passes through Enter_Tab along with the form.
            Procedures.Enter_Tab(Me, e)
        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Clientes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The permission row must be loaded first, because FormClosing and KeyDown read
            ' X_Alterar from TbPermissoes.
            Call Procedures.Get_Permissao_Usuario(TbPermissoes, Me)
            Call Procedures.Dicas_BarraMenu(Me, bar_Menu)
            Call Carrega_Imagens()
            Call Procedures.Carrega_Configuracoes_Formulario(Me)
            Call Procedures.Cria_TxtFoco(Me)
            '===========================================================================
            TbClientes.ActiveConnection = ConexaoBd.CnBanco
            TbClientes.CursorLocation = adodb.CursorLocationEnum.adUseClient
            Call Carrega_Configuracoes_Empresa()
            '===========================================================================
            Dim Ds As New DataSet
            Ds = Funcoes.Get_Configuracoes_Padrao_Sistema()
            ' The two "obrigatório" flags are read from the first row of the system defaults as
            ' strings. When no table or row comes back, they keep whatever values they had.
            If Ds.Tables.Count > 0 Then
                If Ds.Tables(0).Rows.Count > 0 Then
                    '----------------------------------------------------
                    Me.X_Classificacao_Obrigatorio = Ds.Tables(0).Rows(0)("X_CLASSIFICACAO_CLIENTE_OBRIGATORIO").ToString
                    Me.X_Grupo_Obrigatorio = Ds.Tables(0).Rows(0)("X_GRUPO_CLIENTE_OBRIGATORIO").ToString
                    '----------------------------------------------------
                End If
            End If
            '===========================================================================
            Call Novo(0)
            ' When an initial document is supplied, it is placed in the CNPJ/CPF box after Novo
            ' has cleared the form. The Validating handler is then called directly, because
            ' setting Text in code does not raise Validating.
            If Not String.IsNullOrWhiteSpace(Me.DocumentoInicial) Then
                Me.txt_NrCNPJ.Text = Me.DocumentoInicial
                Me.txt_NrCNPJ_Validating(Me.txt_NrCNPJ, New System.ComponentModel.CancelEventArgs)
            End If
        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_IE_GotFocus(sender As Object, e As EventArgs) Handles txt_IE.GotFocus
        ' ComFocus and SemFocus are used as a pair on focus enter and leave; the text given here
        ' is the hint for the field.
        Call Procedures.ComFocus(txt_IE, "Inscrição Estadual.", 0)
    End Sub

    Private Sub txt_IE_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_IE.KeyPress
        ' Each typed character is replaced by whatever Letras returns for it, so the filtering
        ' rule lives in Letras.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_IE_LostFocus(sender As Object, e As EventArgs) Handles txt_IE.LostFocus
        Call Procedures.SemFocus(txt_IE, 1)
    End Sub

    Private Sub txt_IE_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_IE.Validating
        Try
            ' The state is needed to check the registration and comes only from the city label.
            ' With no city, the field is flagged and left unchecked.
            If lbl_Cidade.Text = "" Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_IE, "Cidade não informada impossível válidar Inscrição Estadual.")
                Exit Sub
            End If
            ' Expects the label as "city/state". For example "Cidade/SP" gives Uf(1) = "SP". A
            ' label without a slash has no Uf(1), so the index raises an error that the Catch
            ' handles.
            Dim Uf() As String = Split(lbl_Cidade.Text, "/")
            ' A blank registration is turned into "ISENTO" before the check, so it goes through
            ' CheckIE like any other value.
            If Trim(txt_IE.Text) = "" Then txt_IE.Text = "ISENTO"
            ' CheckIE's return value is used as the error text. An empty string clears the error,
            ' and any other text marks the field invalid.
            Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_IE, Funcoes.CheckIE(txt_IE.Text, Trim(Uf(1))))
            If Not frm_Principal.ErrorProvider.GetError(txt_IE) = "" Then
                ' On failure the same check runs again and the entered value is appended to the
                ' message, so the tooltip shows what was rejected.
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_IE, Funcoes.CheckIE(txt_IE.Text, Trim(Uf(1))) & " - " & txt_IE.Text)
            Else
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_IE, "")
                ' The mask for the state is applied only after the value passed, so an invalid
                ' entry stays as typed.
                txt_IE.Text = Funcoes.Mascara_IE(Trim(Uf(1)), txt_IE.Text)
            End If
        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_IEProdutor_Rural_GotFocus(sender As Object, e As EventArgs) Handles txt_IEProdutor_Rural.GotFocus
        Call Procedures.ComFocus(txt_IEProdutor_Rural, "Inscrição Estadual.", 0)
    End Sub

    Private Sub txt_IEProdutor_Rural_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_IEProdutor_Rural.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_IEProdutor_Rural_LostFocus(sender As Object, e As EventArgs) Handles txt_IEProdutor_Rural.LostFocus
        Call Procedures.SemFocus(txt_IEProdutor_Rural, 1)
    End Sub

    Private Sub txt_IEProdutor_Rural_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_IEProdutor_Rural.Validating
        Try
            If lbl_Cidade.Text = "" Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_IEProdutor_Rural, "Cidade não Informada Impossível válidar Inscrição Estadual.")
                Exit Sub
            End If
            Dim Uf() As String = Split(lbl_Cidade.Text, "/")
            If Trim(txt_IEProdutor_Rural.Text) = "" Then txt_IEProdutor_Rural.Text = "ISENTO"
            ' Same rules as txt_IE_Validating: the state comes from the city label, a blank value
            ' becomes "ISENTO", the error text comes from CheckIE, and masking happens only on
            ' success.
            Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_IEProdutor_Rural, Funcoes.CheckIE(txt_IEProdutor_Rural.Text, Trim(Uf(1))))
            If Not frm_Principal.ErrorProvider.GetError(txt_IEProdutor_Rural) = "" Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_IEProdutor_Rural, Funcoes.CheckIE(txt_IEProdutor_Rural.Text, Trim(Uf(1))) & " - " & txt_IEProdutor_Rural.Text)
            Else
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_IEProdutor_Rural, "")
                txt_IEProdutor_Rural.Text = Funcoes.Mascara_IE(Trim(Uf(1)), txt_IEProdutor_Rural.Text)
            End If
        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Novo_Click(sender As Object, e As EventArgs) Handles btn_Novo.Click
        Try
            ' The key's description is wrapped in braces, which is SendKeys' notation for a named
            ' key. The queued key then reaches frm_Clientes_KeyDown, which runs Novo with the same
            ' checks as the keyboard shortcut.
            SendKeys.Send("{" & Funcoes.Busca_Descricao_Tecla(Variaveis.Cd_Novo) & "}")
        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Editar_Click(sender As Object, e As EventArgs) Handles btn_Editar.Click
        Try
            SendKeys.Send("{" & Funcoes.Busca_Descricao_Tecla(Variaveis.Cd_Editar) & "}")
        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Excluir_Click(sender As Object, e As EventArgs) Handles btn_Excluir.Click
        Try
            SendKeys.Send("{" & Funcoes.Busca_Descricao_Tecla(Variaveis.Cd_Excluir) & "}")
        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            ' Unlike the other buttons, Pesquisar also records this form in Variaveis.frm_Chamou
            ' before sending its key.
            Variaveis.frm_Chamou = Me.Name
            SendKeys.Send("{" & Funcoes.Busca_Descricao_Tecla(Variaveis.Cd_Pesquisar) & "}")
        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Salvar_Click(sender As Object, e As EventArgs) Handles btn_Salvar.Click
        Try
            SendKeys.Send("{" & Funcoes.Busca_Descricao_Tecla(Variaveis.Cd_Salvar) & "}")
        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Try
            SendKeys.Send("{" & Funcoes.Busca_Descricao_Tecla(Variaveis.Cd_Cancelar) & "}")
        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click
        Try
            SendKeys.Send("{" & Funcoes.Busca_Descricao_Tecla(Variaveis.Cd_Ajuda) & "}")
        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try
            SendKeys.Send("{" & Funcoes.Busca_Descricao_Tecla(Variaveis.Cd_InfoTab) & "}")
        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            SendKeys.Send("{" & Funcoes.Busca_Descricao_Tecla(Variaveis.Cd_Sair) & "}")
        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


    Private Sub txt_Regiao_TextChanged(sender As Object, e As EventArgs) Handles txt_IE.TextChanged

    End Sub

    Private Sub frm_Clientes_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            ' What happens after the form is first shown depends on the global frm_Nome. Any value
            ' other than the two cases leaves the form as Load set it.
            Select Case Variaveis.frm_Nome
                '===========================================================================
                Case "CHAMOU_CADASTRO"
                    ' When opened from another registration screen, the calling form's name is
                    ' kept in frm_Detalhamento. The searched code is loaded only when it is
                    ' greater than zero.
                    Me.frm_Detalhamento = Variaveis.frm_Chamou
                    If Variaveis.Codigo_Pesquisado > 0 Then
                        Call Localizar()
                    End If
                    '===========================================================================
                Case "frm_CTE"
                    ' When opened from frm_CTE, the buttons for accounts, history, account
                    ' generation, IE mask, document import, detail and agenda are disabled, so
                    ' only the basic record actions remain.
                    Me.btn_Contas.Enabled = False
                    Me.btn_Historico.Enabled = False
                    Me.btn_Gerar_Contas_Clientes.Enabled = False
                    Me.btn_Mascara_IE.Enabled = False
                    Me.btn_Importar_Doc.Enabled = False
                    Me.btn_Detalhamento.Enabled = False
                    Me.btn_Agenda.Enabled = False
                    '===========================================================================
            End Select
        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_NrCNPJ_GotFocus(sender As Object, e As EventArgs) Handles txt_NrCNPJ.GotFocus
        ' Shows the CNPJ/CPF hint on entry. SemFocus on leave undoes the focus styling with the
        ' same argument of 1 used by the IE fields.
        Call Procedures.ComFocus(txt_NrCNPJ, "Número do CNPJ/CPF.", 0)
    End Sub

    Private Sub txt_NrCNPJ_LostFocus(sender As Object, e As EventArgs) Handles txt_NrCNPJ.LostFocus
        Call Procedures.SemFocus(txt_NrCNPJ, 1)
    End Sub

End Class

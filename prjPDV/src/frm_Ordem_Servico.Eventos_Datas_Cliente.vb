' Service-order form events for opening the services and products detail windows, loading the
' form's setup, prompting on close, and filtering and checking the date, hour, status and client
' fields. Load ties both ADODB recordsets to CnBanco with client cursors, copies the first row of
' five configuration datasets into form-level fields, sets button visibility and finally calls
' Novo(0). The detail buttons require a numeric code in lbl_Cod, saving through Gravar(0) when
' needed, then hand the code to Localizar through Codigo_Pesquisado. Field Validating handlers
' report through frm_Principal.ErrorProvider, and FormClosing checks that same provider before
' letting the form close.
Imports System.ComponentModel
Imports nMivorio.TabOrder

Partial Public Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

#Region "Variaveis..."

#End Region

#Region "Botões Menu Detalhes e Funções"

    ''' <summary>
    ''' Opens the services detail window for the current order, which first needs a saved record
    ''' with a numeric code in lbl_Cod.
    ''' </summary>
    Private Sub btn_Detalhamento_Itens_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Itens.Click

        Try

            ' When the lock check returns True, the handler stops before any save or window is
            ' opened.
            If Set_Registro_Bloqueado(True, 1, TbOrdem_Servico, Me) = True Then
                Exit Sub
            End If

            ' A non-numeric code means the record is new, so it is saved first; if the code is
            ' still not numeric afterwards, the save did not produce a record and nothing is
            ' opened.
            If Not IsNumeric(lbl_Cod.Text) Then
                Call Gravar(0)
                If Not IsNumeric(lbl_Cod.Text) Then
                    Exit Sub
                End If
            Else
                ' An existing record still being edited (btn_Editar disabled) is offered a save
                ' only to users with alter permission; answering No opens the details without
                ' saving the form's changes.
                If TbPermissoes!X_ALTERAR = True Then
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                            Call Gravar(0)
                        End If
                    End If
                End If
            End If

            ' The caller's name and instance are placed in shared variables, and the client
            ' currency is copied to the detail form, before Centra_Detalhamento is called with it.
            frm_Chamou = Me.Name
            FormularioDeOrigem = Me
            frm_Ordem_Servico_Servicos.MoedaCliente = Me.MoedaCliente
            Call Centra_Detalhamento(frm_Ordem_Servico_Servicos, 1)
            ' The code is set in Codigo_Pesquisado immediately before Localizar, so the order is
            ' located again by its own code after the detail step.
            Codigo_Pesquisado = lbl_Cod.Text
            Call Localizar()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Same sequence as the services button but for the products detail window; changes to one
    ''' handler usually belong in the other.
    ''' </summary>
    Private Sub btn_Detalhamento_Produtos_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Produtos.Click

        Try

            If Set_Registro_Bloqueado(True, 1, TbOrdem_Servico, Me) = True Then
                Exit Sub
            End If
            If Not IsNumeric(lbl_Cod.Text) Then
                Call Gravar(0)
                If Not IsNumeric(lbl_Cod.Text) Then
                    Exit Sub
                End If
            Else
                If TbPermissoes!X_ALTERAR = True Then
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                            Call Gravar(0)
                        End If
                    End If
                End If
            End If

            frm_Chamou = Me.Name
            FormularioDeOrigem = Me
            frm_Ordem_Servico_Produtos.MoedaCliente = Me.MoedaCliente
            Call Centra_Detalhamento(frm_Ordem_Servico_Produtos, 1)
            Codigo_Pesquisado = lbl_Cod.Text
            Call Localizar()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

#Region "Frm_Load and Frm_UnLoad.."

    Private Sub frm_Ordem_Servico_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Created outside the Try, so a failure while building the TabOrderManager is not routed
        ' to Trata_Erros.
        Dim objTabOrder = New TabOrderManager(Me)

        Try

            objTabOrder.SetTabOrder(TabOrderManager.TabScheme.TopDown)

            ' Fills TbPermissoes, whose X_ALTERAR flag is read later by the detail buttons and by
            ' FormClosing.
            Call Get_Permissao_Usuario(TbPermissoes, Me)

            Call Dicas_BarraMenu(Me, bar_Menu)

            'configura componentes
            Call Configura_Campos(Me)

            Carrega_Imagens()

            'carrega conf. Janela
            Call Carrega_Configuracoes_Formulario(Me)

            Call Cria_TxtFoco(Me)

            'seta a conexao do banco
            TbOrdem_Servico.ActiveConnection = CnBanco
            ' Client-side cursors on both recordsets.
            TbOrdem_Servico.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            TbOrdem_Servico_Total.ActiveConnection = CnBanco
            TbOrdem_Servico_Total.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            ' Dt_Servidor comes from the server clock rather than the workstation clock.
            Dt_Servidor = Busca_DataHora_Servidor(1)

            Dim Ds_Original As DataSet
            Ds_Original = New DataSet

            Ds_Original = Get_Configuracoes_OS()

            ' Both checks must pass before any column is read; with no table or no row, every
            ' field below keeps its previous value. Each column goes through ToString, so a DBNull
            ' arrives as an empty string.
            If Ds_Original.Tables.Count > 0 Then
                If Ds_Original.Tables(0).Rows.Count > 0 Then
                    Cd_Carteira_Padrao = Ds_Original.Tables(0).Rows(0).Item("CD_CARTEIRA").ToString
                    Cd_FrPagto_Padrao = Ds_Original.Tables(0).Rows(0).Item("CD_FORMA_PAGAMENTO").ToString
                    X_Valida_Pendencia_Financeira_NF = Ds_Original.Tables(0).Rows(0).Item("X_VALIDAR_PENDENCIA_FINANCEIRA").ToString
                    Cd_Situacao = Ds_Original.Tables(0).Rows(0).Item("CD_STATUS_SITUACAO").ToString()
                    Ds_Situacao = Ds_Original.Tables(0).Rows(0).Item("DS_STATUS_SITUACAO").ToString()
                    Cod_Status_Padrao = Ds_Original.Tables(0).Rows(0).Item("CD_STATUS_PADRAO").ToString()
                    Ds_Status_Padrao = Ds_Original.Tables(0).Rows(0).Item("DS_STATUS_PADRAO").ToString()
                    X_OBS_Transporte = Ds_Original.Tables(0).Rows(0).Item("X_PERMITIR_ALTERAR_OBS_TRANSPORTE_OS_FATURADA").ToString()
                    Cod_Tipo_Doc_Entrada = Ds_Original.Tables(0).Rows(0).Item("CD_TIPO_DOCUMENTO_ENTRADA").ToString
                    Cod_Tipo_Doc_Devolucao = Ds_Original.Tables(0).Rows(0).Item("CD_TIPO_DOCUMENTO_DEVOLUCAO").ToString
                    X_Cliente_Obrigatorio = Ds_Original.Tables(0).Rows(0).Item("X_CLIENTE_OBRIGATORIO").ToString
                    X_Finalizar_OS_Gerar_Orcamento = Ds_Original.Tables(0).Rows(0).Item("X_FINALIZAR_ORDEM_SERVICO_GERAR_ORCAMENTO").ToString
                    X_Valida_Estoque_Materia_Prima = Ds_Original.Tables(0).Rows(0).Item("X_VALIDA_ESTOQUE_MATERIA_PRIMA").ToString
                    X_Tecnico_Vendedor = Ds_Original.Tables(0).Rows(0).Item("X_TECNICO_VENDEDOR").ToString
                    X_Regra_OBS_Gerar_NF = Ds_Original.Tables(0).Rows(0).Item("X_ATUALIZA_REGRA_OBS_GERAR_NF").ToString
                    X_Grava_Obs_Cadastro_Cliente_na_Obs_da_OS = Ds_Original.Tables(0).Rows(0).Item("X_GRAVA_OBS_CADASTRO_CLIENTE_NA_OBS_DA_OS").ToString
                    X_Gerar_Ordem_Producao_Somente_Produtos = Ds_Original.Tables(0).Rows(0).Item("X_GERAR_ORDEM_PRODUCAO_SOMENTE_PRODUTOS").ToString
                End If
            End If

            Dim Ds_Original_Config_Faturamento As DataSet
            Ds_Original_Config_Faturamento = New DataSet

            Ds_Original_Config_Faturamento = Get_Configuracoes_Faturamento()

            If Ds_Original_Config_Faturamento.Tables.Count > 0 Then
                If Ds_Original_Config_Faturamento.Tables(0).Rows.Count > 0 Then
                    ' Billing configuration supplies the IRRF reprocessing flag, the
                    ' financial-discount deduction flag and the day count for the last-sale
                    ' warning.
                    X_Reprocessar_IRRF_NF = Ds_Original_Config_Faturamento.Tables(0).Rows(0).Item("X_REPROCESSAR_IRRF_NF").ToString()
                    X_Deduzir_Desconto_Financeiro = Ds_Original_Config_Faturamento.Tables(0).Rows(0).Item("X_DEDUZIR_PR_DESCONTO_FINANCEIRO").ToString()
                    Nr_Dias_Verificar_Ultima_Venda = Ds_Original_Config_Faturamento.Tables(0).Rows(0).Item("NR_DIAS_AVISO_ULTIMA_VENDA").ToString
                End If
            End If

            Dim Ds_Original_Config_Filial As DataSet
            Ds_Original_Config_Filial = New DataSet

            Ds_Original_Config_Filial = Get_Configuracoes_Filial()

            If Ds_Original_Config_Filial.Tables.Count > 0 Then
                If Ds_Original_Config_Filial.Tables(0).Rows.Count > 0 Then
                    ' The branch's cost regime is kept as text and tested further down to enable
                    ' or disable btn_Custos.
                    Nr_Regime_Apuracao_Custo = Ds_Original_Config_Filial.Tables(0).Rows(0).Item("NR_REGIME_APURACAO_CUSTOS").ToString()
                End If
            End If

            'configurações de usuario
            Dim Ds_Original_User As DataSet
            Ds_Original_User = New DataSet

            Ds_Original_User = Get_Configuracoes_Usuario()

            If Ds_Original_User.Tables.Count > 0 Then
                If Ds_Original_User.Tables(0).Rows.Count > 0 Then
                    'visualizar totais
                    If Ds_Original_User.Tables(0).Rows(0).Item("X_VISUALIZAR_TOTAL_ORDEM_SERVICO").ToString = False Then
                        ' The totals group box is hidden only when the user's setting is false;
                        ' otherwise it keeps its designer visibility.
                        gb_Totais.Visible = False
                    End If
                    ' Per-user settings: whether financial pendencies are shown and the default
                    ' attendance type for new orders.
                    X_Exibir_Pendecia_Financeira = Ds_Original_User.Tables(0).Rows(0).Item("X_EXIBIR_PENDENCIAS_FINANCEIRAS_LANCAMENTO").ToString()
                    Cod_Tipo_Atendimento = Ds_Original_User.Tables(0).Rows(0).Item("CD_TIPO_ATENDIMENTO_OS_PADRAO").ToString
                End If
            End If

            Dim Ds_Original_Config_Sistema As DataSet
            Ds_Original_Config_Sistema = New DataSet
            Ds_Original_Config_Sistema = Get_Configuracoes_Padrao_Sistema()
            If Ds_Original_Config_Sistema.Tables.Count > 0 Then
                If Ds_Original_Config_Sistema.Tables(0).Rows.Count > 0 Then
                    ' System-wide settings for linked identification-code lookup and blocking
                    ' entries when sale days have expired.
                    X_Pesquisa_Cod_Identificacao_Vinculado = Ds_Original_Config_Sistema.Tables(0).Rows(0).Item("X_PESQUISA_CODIGO_IDENTIFICACAO_VINCULADOS").ToString()
                    X_Bloquear_Lcto_Dias_Venda_Vencido = Ds_Original_Config_Sistema.Tables(0).Rows(0).Item("X_BLOQUEAR_LCTO_DIAS_VENDA_VENCIDO").ToString()
                End If
            End If

            'regime apuracao de custos
            If Nr_Regime_Apuracao_Custo = 0 Or Nr_Regime_Apuracao_Custo = 2 Then
                ' Cost regimes 0 and 2 disable the costs button; any other value leaves it as
                ' designed.
                btn_Custos.Enabled = False
            End If

            ' Reset so the form starts with no pending value changes recorded.
            X_Alterou_Valores = False

            'Verifica a regra dos itens da Perfil Ultra - Requisitos PAD-ECF.
            frm_Principal.st_Status.Text = "Aguarde... Validando Perfil Requisitos PAF-ECF."
            frm_Principal.lbl_Produto.Text = "Aguarde... Validando Perfil Requisitos PAF-ECF."
            ' DoEvents lets the main window repaint the waiting messages before the work that
            ' follows.
            Application.DoEvents()

            ' The DAV print button is hidden when the main window's state is ES or PB and shown
            ' for every other state.
            Select Case frm_Principal.st_UF.Text
                Case "ES", "PB"
                    btn_Imprimir_DAV.Visible = False
                Case Else
                    btn_Imprimir_DAV.Visible = True
            End Select

            ' Runs last, after every configuration field above has been read, to put the form into
            ' a new-record state.
            Call Novo(0)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub frm_Ordem_Servico_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        Dim Mensagem As String

        Try

            ' Only users with alter permission get the save prompt and the hidden-error check; for
            ' others the close goes ahead untouched. After the prompt, e.Cancel is overwritten by
            ' Verifica_ErrorProvider, so a Yes or No answer can still be blocked, and the check
            ' also runs when no edit is in progress.
            If TbPermissoes!X_Alterar = True Then
                'caso seja a alteração
                If btn_Editar.Enabled = False Then
                    Mensagem = Me.Text & " não salvo." & vbCr & "Salvar Registro?"
                    ' vbOKCancel (1) plus vbAbortRetryIgnore (2) gives 3, the Yes/No/Cancel button
                    ' set, and vbDefaultButton3 makes Cancel the default button.
                    Select Case MsgBox(Mensagem, vbQuestion + vbOKCancel + vbDefaultButton3 + vbAbortRetryIgnore, My.Application.Info.Title)
                        Case vbCancel
                            ' Cancel keeps the form open and skips the error check below.
                            e.Cancel = True
                            Exit Sub
                        Case vbYes
                            ' Yes saves the record and lets the close continue to the error check.
                            Call Gravar(0)
                        Case vbNo
                            ' No discards the edit; provider errors are cleared first so leftover
                            ' field errors do not block the close, and the form is disposed when
                            ' the MDI parent itself is closing.
                            frm_Principal.ErrorProvider.Clear()
                            If e.CloseReason = CloseReason.MdiFormClosing Then
                                MyBase.Dispose()
                            End If
                        Case Else

                    End Select
                End If
                'verifica se existe erro oculto
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

#Region "LostFocus GotFocus KeyPress SetData..."

    ''' <summary>
    ''' Each field's GotFocus passes its hint text to ComFocus with mode 0, and each LostFocus calls
    ''' SemFocus with mode 1.
    ''' </summary>
    Private Sub txt_OBS_GotFocus(sender As Object, e As EventArgs) Handles txt_OBS.GotFocus
        Call ComFocus(txt_OBS, "Observações Gerais.", 0)
    End Sub

    Private Sub txt_OBS_LostFocus(sender As Object, e As EventArgs) Handles txt_OBS.LostFocus
        Call SemFocus(txt_OBS, 1)
    End Sub

    Private Sub txt_DtEmissao_GotFocus(sender As Object, e As EventArgs) Handles txt_DtEmissao.GotFocus
        Call ComFocus(txt_DtEmissao, "Data de Emissão.", 0)
    End Sub

    Private Sub txt_DtEmissao_LostFocus(sender As Object, e As EventArgs) Handles txt_DtEmissao.LostFocus
        Call SemFocus(txt_DtEmissao, 1)
    End Sub

    Private Sub txt_DtEmissao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtEmissao.KeyPress
        ' The typed character's code passes through Numeros and the returned code replaces the
        ' key, so the field accepts whatever Numeros allows.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtEmissao_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtEmissao.Validating

        Try

            ' An empty emission date only sets a provider error without cancelling, so focus may
            ' leave; FormClosing's provider check is what later stops the close.
            If txt_DtEmissao.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao, "A Data de Emissão é Obrigatório.")
            Else

                ' Text made only of spaces is not "", so it skips the required message and the
                ' formatting yet still reaches Get_Cotacao_Moeda. A date Format_Data rejects
                ' cancels validation and keeps focus in the field.
                If Trim(txt_DtEmissao.Text) <> "" Then If Not CBool(Format_Data(txt_DtEmissao, txt_DtEmissao.Text)) Then e.Cancel = True : Exit Sub

                ' The currency quotation is fetched again each time a valid emission date is
                ' confirmed.
                Call Get_Cotacao_Moeda()
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_HrEntrega_GotFocus(sender As Object, e As EventArgs) Handles txt_HrEntrega.GotFocus
        Call ComFocus(txt_HrEntrega, "Hora para Entrega.", 0)
    End Sub

    Private Sub txt_HrEntrega_LostFocus(sender As Object, e As EventArgs) Handles txt_HrEntrega.LostFocus
        Call SemFocus(txt_HrEntrega, 1)
    End Sub

    Private Sub txt_HrEntrega_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_HrEntrega.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_HrEntrega_Validating(sender As Object, e As CancelEventArgs) Handles txt_HrEntrega.Validating

        Try

            ' The delivery hour is optional: empty text passes, and only text that Format_Hora
            ' rejects keeps focus in the field.
            If Trim(txt_HrEntrega.Text) <> "" Then If Not Format_Hora(txt_HrEntrega, txt_HrEntrega.Text) Then e.Cancel = True

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_DtEntrega_GotFocus(sender As Object, e As EventArgs) Handles txt_DtEntrega.GotFocus
        Call ComFocus(txt_DtEntrega, "Data de Entrega.", 0)
    End Sub

    Private Sub txt_DtEntrega_LostFocus(sender As Object, e As EventArgs) Handles txt_DtEntrega.LostFocus
        Call SemFocus(txt_DtEntrega, 1)
    End Sub

    Private Sub txt_DtEntrega_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtEntrega.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtEntrega_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtEntrega.Validating

        Try

            ' Like the emission date, an empty delivery date is flagged but not cancelled; a
            ' non-empty date that fails formatting is cancelled.
            If txt_DtEntrega.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtEntrega, "A Data de Entrega é Obrigatório.")
            Else
                If Trim(txt_DtEntrega.Text) <> "" Then If Not CBool(Format_Data(txt_DtEntrega, txt_DtEntrega.Text)) Then e.Cancel = True
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_DtGarantia_GotFocus(sender As Object, e As EventArgs) Handles txt_DtGarantia.GotFocus
        Call ComFocus(txt_DtGarantia, "Data de Garantia.", 0)
    End Sub

    Private Sub txt_DtGarantia_LostFocus(sender As Object, e As EventArgs) Handles txt_DtGarantia.LostFocus
        Call SemFocus(txt_DtGarantia, 1)
    End Sub

    Private Sub txt_DtGarantia_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtGarantia.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtGarantia_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtGarantia.Validating

        Try

            ' The warranty date is optional and is checked only when it has non-blank text.
            If Trim(txt_DtGarantia.Text) <> "" Then If Not CBool(Format_Data(txt_DtGarantia, txt_DtGarantia.Text)) Then e.Cancel = True

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub ed_Status_GotFocus(sender As Object, e As EventArgs) Handles ed_Status.GotFocus
        Call ComFocus(ed_Status, "Código do Status.", 0)
    End Sub

    Private Sub ed_Status_LostFocus(sender As Object, e As EventArgs) Handles ed_Status.LostFocus
        Call SemFocus(ed_Status, 1)
    End Sub

    Private Sub ed_Status_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ed_Status.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub ed_Status_Validating(sender As Object, e As CancelEventArgs) Handles ed_Status.Validating

        Dim TbTmp As ADODB.Recordset
        Dim Sql As String

        Try

            ' An empty status clears the description label and flags the field, without
            ' cancelling.
            If ed_Status.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, ed_Status, "Código do Status é Obrigatório.")
                lbl_Status.Text = ""
            Else
                ' When the text equals txt_DescCampo, the lookup is skipped and the label and
                ' provider error stay as they were.
                If ed_Status.Text = txt_DescCampo Then
                    Exit Sub
                End If
                ' Non-numeric text gets the same message as empty text and likewise does not
                ' cancel, so the lookup below only ever sees numeric text.
                If Not IsNumeric(ed_Status.Text) Then
                    lbl_Status.Text = ""
                    Call Provider_Erro(frm_Principal.ErrorProvider, ed_Status, "Código do Status é Obrigatório.")
                    Exit Sub
                End If
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Status."
                Application.DoEvents()
                'limpa e cria as bases
                TbTmp = New ADODB.Recordset
                With TbTmp
                    'seta a conexao do banco
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' The status code is concatenated directly into the query text after the
                    ' numeric check above.
                    Sql = "SELECT DS_STATUS FROM DBO.TBL_STATUS WHERE CD_STATUS = " & ed_Status.Text
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbTmp, Sql)
                    Sql = ""
                    ' An unknown code cancels validation, holding focus until a code that exists
                    ' is typed.
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, ed_Status, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        ' A found code fills the description and clears the field's provider error
                        ' by passing an empty message.
                        lbl_Status.Text = !DS_STATUS
                        Call Provider_Erro(frm_Principal.ErrorProvider, ed_Status, "")
                    End If
                    ' The temporary recordset is closed and released on each validation that
                    ' reaches this point.
                    .Close()
                    TbTmp = Nothing
                End With
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Cliente_GotFocus(sender As Object, e As EventArgs) Handles txt_Cliente.GotFocus
        ' Unlike the other fields, the client field calls ComFocus with mode 1.
        Call ComFocus(txt_Cliente, "Código do Cliente.", 1)
    End Sub

    Private Sub txt_Cliente_LostFocus(sender As Object, e As EventArgs) Handles txt_Cliente.LostFocus
        Call SemFocus(txt_Cliente, 1)
    End Sub

    Private Sub txt_Cliente_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Cliente.KeyPress

        ' Every typed character is replaced by the result of Letras.
        e.KeyChar = Letras(e.KeyChar)

    End Sub

    Private Sub txt_Cliente_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Cliente.KeyDown

        Try

            ' Pressing the key held in Cd_Campo_Pesq runs the client button's click handler,
            ' passing this KeyEventArgs as its event argument.
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Cliente_Click(sender, e)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

End Class

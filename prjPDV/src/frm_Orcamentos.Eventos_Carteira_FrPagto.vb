' Handles input events for the header fields of the quote form: wallet, payment method, branch,
' issue and delivery dates, freight value and the attention field, plus closing and the detail
' windows. The code fields follow one pattern: the Validating handler looks the typed code up in
' the database through an ADO recordset on CnBanco, fills the matching label or sets an error on
' frm_Principal.ErrorProvider, and cancels validation only when the code is not found. Choosing a
' payment method also resets the discount fields and may rebuild the shared FormaPagamento object
' and reprice items. The detail buttons make sure the quote has a saved code in lbl_Cod before
' opening a child window. Closing asks to save while an edit is in progress.
Imports System.ComponentModel
Imports Mivorio.Empresarial.Bibliotecas
Partial Public Class frm_Orcamentos
    Inherits System.Windows.Forms.Form

    Private Sub txt_Carteira_Validating(sender As Object, e As CancelEventArgs) Handles txt_Carteira.Validating

        Try

            ' Both tests run because this is And, not AndAlso. When neither Cd_Carteira nor the
            ' client code is numeric, the wallet is cleared and the handler exits without setting
            ' e.Cancel, so focus can still move on.
            If Not IsNumeric(Cd_Carteira) And Not IsNumeric(txt_Cliente.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
                txt_Carteira.Text = ""
                Exit Sub
            End If

            ' An empty wallet shows the error but does not cancel, so the user can leave the field
            ' blank and fix it later.
            If txt_Carteira.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")
                lbl_Carteira.Text = ""
                Exit Sub
            End If

            If IsNumeric(txt_Carteira.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Carteira."
                ' DoEvents lets the status bar repaint before the query blocks the UI thread.
                Application.DoEvents()
                Dim TbCarteira As New ADODB.Recordset
                With TbCarteira
                    .ActiveConnection = CnBanco
                    ' 3 is the ADO client-side cursor, which gives RecordCount a real value for
                    ' the zero-row test below.
                    .CursorLocation = 3
                End With
                ' Only active wallets flagged for sales match, so an inactive or non-sales wallet
                ' is reported as not found, the same as a code that does not exist.
                Dim Sql As String = "SELECT DS_CARTEIRA FROM DBO.TBL_FINANCEIRO_CARTEIRA WHERE CD_CARTEIRA = " & txt_Carteira.Text & " AND (X_SOMENTE_VENDA = 1) AND (X_ATIVO = 1)"
                Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbCarteira, Sql)
                Sql = String.Empty
                If TbCarteira.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Nenhuma Carteira com este Código.")
                    ' Cancelling keeps focus in the wallet field until a code that passes the
                    ' filter is typed.
                    e.Cancel = True
                Else
                    lbl_Carteira.Text = TbCarteira.Fields("DS_CARTEIRA").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "")
                    ' With a numeric client, the description is replaced by whatever
                    ' Get_Carteira_Autorizada returns for this wallet and client.
                    If IsNumeric(txt_Cliente.Text) Then lbl_Carteira.Text = Funcoes.Get_Carteira_Autorizada(txt_Carteira, lbl_Carteira.Text, txt_Cliente.Text)
                End If
                TbCarteira.Close()
                TbCarteira = Nothing
                ' Runs after the recordset is closed, whether or not the wallet was found.
                Verificar_Itens_Autorizados_Carteira()
            Else
                lbl_Carteira.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Carteira_Click(sender As Object, e As EventArgs) Handles btn_Carteira.Click

        Try

            If Not IsNumeric(txt_Cliente.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
                Exit Sub
            End If

            ' The "_Carteira" suffix tells this call apart from the payment-method search, which
            ' opens the same frm_PesqPadrao with "_FrPagto".
            frm_Nome = Me.Name & "_Carteira"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Carteira")
            ' Runs after the search window returns and uses whatever txt_Carteira then holds,
            ' without repeating the database lookup done in Validating.
            lbl_Carteira.Text = Funcoes.Get_Carteira_Autorizada(txt_Carteira, lbl_Carteira.Text, txt_Cliente.Text)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_FrPagto_GotFocus(sender As Object, e As EventArgs) Handles txt_FrPagto.GotFocus
        ComFocus(txt_FrPagto, "Código da Forma de Pagamento.", 1)
    End Sub

    Private Sub txt_FrPagto_LostFocus(sender As Object, e As EventArgs) Handles txt_FrPagto.LostFocus
        SemFocus(txt_FrPagto, 1)
    End Sub

    Private Sub txt_FrPagto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_FrPagto.KeyPress
        ' The typed character goes to Numeros by its code and is replaced by the character whose
        ' code Numeros returns, so the filtering rule lives in Numeros.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_FrPagto_Validating(sender As Object, e As CancelEventArgs) Handles txt_FrPagto.Validating

        Try

            ' Mirrors the wallet check. With no numeric Cd_FrPagamento and no numeric client, the
            ' field is cleared and the handler exits without cancelling.
            If Not IsNumeric(Cd_FrPagamento) And Not IsNumeric(txt_Cliente.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
                txt_FrPagto.Text = ""
                Exit Sub
            End If

            If txt_FrPagto.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Código da Forma de Pagamento é Obrigatório.")
                lbl_FrPagto.Text = ""
                Exit Sub
            End If

            If IsNumeric(txt_FrPagto.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Forma de Pagamento."
                Application.DoEvents()
                Dim TbFrPagto As New ADODB.Recordset
                Dim Sql As String = ""
                With TbFrPagto
                    .ActiveConnection = CnBanco
                    .CursorLocation = 3
                End With
                ' As with the wallet, only active payment methods flagged for sales are found.
                Sql = "SELECT DS_FORMA_PAGAMENTO FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = " & txt_FrPagto.Text & " AND (X_SOMENTE_VENDA = 1) AND (X_ATIVO = 1)"
                Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbFrPagto, Sql)
                Sql = String.Empty
                If TbFrPagto.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Nenhuma Forma de Pagamento com este Código")
                    e.Cancel = True
                Else
                    lbl_FrPagto.Text = TbFrPagto.Fields("DS_FORMA_PAGAMENTO").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "")
                    If IsNumeric(txt_Cliente.Text) Then lbl_FrPagto.Text = Funcoes.Get_Forma_Pagamento_Autorizada(txt_FrPagto, lbl_FrPagto.Text, txt_Cliente.Text)
                    ' Runs only on a successful lookup, after the label holds the authorized
                    ' description.
                    Get_Verifica_Percentual_Desconto_FrPagto(False, False)
                    ' The client's receivables with a balance above zero are shown only when the
                    ' form-level flag is on and a numeric client is present.
                    If X_Exibir_Pendecia_Financeira_Orcamentos And IsNumeric(txt_Cliente.Text) Then Funcoes.Get_Pendencias_Cliente(txt_FrPagto.Text, "DT_VENCIMENTO", "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", txt_Cliente.Text, "CD_CLIENTE = " & txt_Cliente.Text & " AND VL_SALDO > 0", True, True)
                    ' Both branches reset the value and percentage discounts to "0,00". Only
                    ' X_Usa_Desconto_Valor depends on whether discount rows exist for this payment
                    ' method.
                    If Busca_Count("TBL_FINANCEIRO_FORMAS_PAGAMENTO_DESCONTOS", "CD_FORMA_PAGAMENTO = " & txt_FrPagto.Text) > 0 Then
                        X_Usa_Desconto_Valor = True
                        txt_VlDesconto.Text = "0,00"
                        txt_PrDesconto.Text = "0,00"
                    Else
                        X_Usa_Desconto_Valor = False
                        txt_VlDesconto.Text = "0,00"
                        txt_PrDesconto.Text = "0,00"
                    End If
                    ' The object is rebuilt on the first selection (code 0), or on a change of
                    ' code while the repricing setting is on. Example: current 5, typed 7, setting
                    ' off, so FormaPagamento keeps code 5. Same change with the setting on, so the
                    ' object is rebuilt with 7 and repricing is attempted. OrElse skips the
                    ' conversion when the code is 0.
                    If (FormaPagamento.Cd_Forma_Pagamento = 0) OrElse (FormaPagamento.Cd_Forma_Pagamento <> Convert.ToInt32(txt_FrPagto.Text) AndAlso Variaveis.ConfiguracoesDoOrcamento.X_Atualizar_Valores_Tabela_Preco_Alterar_Fr_Pagto = True) Then
                        ' Starts as the setting's value and is overwritten with the repricing
                        ' result only when the repricing below actually runs. With code 0 and the
                        ' setting off, it ends False.
                        Retorno_Atualizacao_Forma_Pagamento = Variaveis.ConfiguracoesDoOrcamento.X_Atualizar_Valores_Tabela_Preco_Alterar_Fr_Pagto
                        FormaPagamento = New FormaDePagamento(Convert.ToInt32(txt_FrPagto.Text))
                        ' A locked record skips this step, so no prices are recalculated for it.
                        If Not Set_Registro_Bloqueado(True, 1, TbOrcamentos, Me) AndAlso Variaveis.ConfiguracoesDoOrcamento.X_Atualizar_Valores_Tabela_Preco_Alterar_Fr_Pagto = True Then
                            Retorno_Atualizacao_Forma_Pagamento = Atualizar_Valor_Unitario_Com_Base_Valor_Unitario_Venda_Cad_Produto(True, False)
                        End If
                    End If
                End If
                TbFrPagto.Close()
                TbFrPagto = Nothing
                ' Like the wallet check, this runs for both found and not-found codes.
                Verificar_Itens_Autorizados_Fr_Pgto()
            Else
                lbl_FrPagto.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Código da Forma de Pagamento é Obrigatório.")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_FrPagto_Click(sender As Object, e As EventArgs) Handles btn_FrPagto.Click

        Try

            If Not IsNumeric(txt_Cliente.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
                Exit Sub
            End If

            ' Read by the shared search window. This suffix separates it from the wallet search.
            frm_Nome = Me.Name & "_FrPagto"
            ' After the search closes, the label, discount percentage and discount reset are
            ' refreshed. Unlike Validating, this path does not query pending titles or rebuild
            ' FormaPagamento.
            Centra_Pesquisa(frm_PesqPadrao, "frm_Forma_Pagamento")
            lbl_FrPagto.Text = Funcoes.Get_Forma_Pagamento_Autorizada(txt_FrPagto, lbl_FrPagto.Text, txt_Cliente.Text)
            Get_Verifica_Percentual_Desconto_FrPagto(False, False)
            ' The count uses the code now in txt_FrPagto, which may have been filled by the search
            ' window.
            If Busca_Count("TBL_FINANCEIRO_FORMAS_PAGAMENTO_DESCONTOS", "CD_FORMA_PAGAMENTO = " & txt_FrPagto.Text) > 0 Then
                X_Usa_Desconto_Valor = True
                txt_VlDesconto.Text = "0,00"
                txt_PrDesconto.Text = "0,00"
            Else
                X_Usa_Desconto_Valor = False
                txt_VlDesconto.Text = "0,00"
                txt_PrDesconto.Text = "0,00"
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub ed_Filial_GotFocus(sender As Object, e As EventArgs) Handles ed_Filial.GotFocus
        ComFocus(ed_Filial, "Código da Filial.", 1)
    End Sub

    Private Sub ed_Filial_LostFocus(sender As Object, e As EventArgs) Handles ed_Filial.LostFocus
        SemFocus(ed_Filial, 1)
    End Sub

    Private Sub ed_Filial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ed_Filial.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub ed_Filial_Validating(sender As Object, e As CancelEventArgs) Handles ed_Filial.Validating

        Try

            ' An empty branch shows the error without cancelling, like the other code fields.
            If ed_Filial.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "Código da Filial é Obrigatório.")
                lbl_Filial.Text = ""
                Exit Sub
            End If

            ' When the text equals txt_DescCampo the lookup is skipped, and no error is set or
            ' cleared.
            If ed_Filial.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(ed_Filial.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Filial."
                Application.DoEvents()
                Dim TbFilial As New ADODB.Recordset
                Dim Sql As String
                With TbFilial
                    .ActiveConnection = CnBanco
                    .CursorLocation = 3
                End With
                ' The branch must belong to Codigo_Empresa, so a valid branch code of another
                ' company is reported as not found.
                Sql = "SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & ed_Filial.Text & " AND CD_EMPRESA = " & Codigo_Empresa
                Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbFilial, Sql)
                Sql = String.Empty
                If TbFilial.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "Nenhuma Filial com este Código")
                    e.Cancel = True
                Else
                    lbl_Filial.Text = TbFilial.Fields("DS_FILIAL").Value
                    Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "")
                End If
                TbFilial.Close()
                TbFilial = Nothing
            Else
                lbl_Filial.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "Código da Filial é Obrigatório.")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Filial_Click(sender As Object, e As EventArgs) Handles btn_Filial.Click

        Try
            ' Unlike the wallet and payment searches, no suffix is added and a different search
            ' form is used.
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqFilial, "frm_Filial")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_DtEmissao_GotFocus(sender As Object, e As EventArgs) Handles txt_DtEmissao.GotFocus
        ComFocus(txt_DtEmissao, "Data de Emissão.", 0)
    End Sub

    Private Sub txt_DtEmissao_LostFocus(sender As Object, e As EventArgs) Handles txt_DtEmissao.LostFocus
        SemFocus(txt_DtEmissao, 1)
    End Sub

    Private Sub txt_DtEmissao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtEmissao.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtEmissao_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtEmissao.Validating

        Try

            ' An empty date shows the error but neither cancels nor refreshes the currency quote.
            If txt_DtEmissao.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao, "A Data de Emissão é Obrigatório.")
                Exit Sub
            End If

            ' Text that is only spaces passes the empty test above but fails the Trim test.
            ' Format_Data is skipped and Get_Cotacao_Moeda still runs.
            If Trim(txt_DtEmissao.Text) <> "" AndAlso Not CBool(Format_Data(txt_DtEmissao, txt_DtEmissao.Text)) Then
                ' A date that Format_Data rejects keeps focus here and skips the quote lookup.
                e.Cancel = True
                Exit Sub
            End If

            ' Runs for each accepted issue date.
            Get_Cotacao_Moeda()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_DtEntrega_GotFocus(sender As Object, e As EventArgs) Handles txt_DtEntrega.GotFocus
        ComFocus(txt_DtEntrega, "Data de Saída.", 0)
    End Sub

    Private Sub txt_DtEntrega_LostFocus(sender As Object, e As EventArgs) Handles txt_DtEntrega.LostFocus
        SemFocus(txt_DtEntrega, 1)
    End Sub

    Private Sub txt_DtEntrega_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtEntrega.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtEntrega_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtEntrega.Validating

        Try

            ' The delivery date is optional. Blank text is accepted and only non-blank text must
            ' pass Format_Data.
            If Trim(txt_DtEntrega.Text) <> "" AndAlso Not CBool(Format_Data(txt_DtEntrega, txt_DtEntrega.Text)) Then
                e.Cancel = True
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub frm_Orcamentos_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        Try
            '#################################################################################################################
            'Bloqueio para não haver perdas caso o usuario saia do forms sem salvar no banco pressionado o botão salvar   #
            '#################################################################################################################
            If TbPermissoes.Fields("X_Alterar").Value = True Then
                ' A disabled edit button is taken as an edit in progress, and only then does the
                ' save prompt appear.
                If btn_Editar.Enabled = False Then
                    ' DefaultButton3 makes Cancel the default, so pressing Enter keeps the form
                    ' open.
                    Select Case MsgBox(Me.Text & " não salvo." & Chr(13) & "Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton3, My.Application.Info.Title)
                        Case MsgBoxResult.Yes
                            ' After saving, control falls through to the ErrorProvider check,
                            ' which can still block closing.
                            Gravar(0)
                        Case MsgBoxResult.No
                            'Campos Obrigatórios (Caixas de texto em vermelho)
                            frm_Principal.ErrorProvider.Clear()
                            If e.CloseReason = CloseReason.MdiFormClosing Then
                                ' Disposed only when the MDI parent is closing.
                                Dispose()
                            End If
                        Case MsgBoxResult.Cancel
                            e.Cancel = True
                            ' Exit skips the ErrorProvider check so the cancel stands.
                            Exit Sub
                    End Select
                End If
                ' Closing is cancelled when Verifica_ErrorProvider reports errors on this form,
                ' including after a Yes that left required fields unfilled.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#Region "Validacao Campos Valor de Frete da Nota"

    Private Sub txt_VlFrete_NF_GotFocus(sender As Object, e As EventArgs) Handles txt_VlFrete_NF.GotFocus
        ComFocus(txt_VlFrete_NF, "Valor do Frete da Nota Fiscal.", 0)
    End Sub

    Private Sub txt_VlFrete_NF_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlFrete_NF.KeyPress
        ' When Verifica_Itens returns True the keystroke is discarded. The character is still
        ' passed through NumerosD.
        e.Handled = Verifica_Itens()
        ' NumerosD also receives the focused control's current text, so its result can depend on
        ' what has already been typed.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub

    Private Sub txt_VlFrete_NF_LostFocus(sender As Object, e As EventArgs) Handles txt_VlFrete_NF.LostFocus
        SemFocus(txt_VlFrete_NF, 1)
    End Sub

    Private Sub txt_VlFrete_NF_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlFrete_NF.Validating

        Try
            ' Text equal to txt_DescCampo skips formatting.
            If txt_VlFrete_NF.Text = txt_DescCampo Then Exit Sub
            ' Reformats the form's fields once the freight value has been entered.
            Formata_Campos()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

    Private Sub txt_FrPagto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_FrPagto.KeyDown

        Try

            ' The configured search key opens the same search as the button, including its
            ' client-code check.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_FrPagto_Click(sender, e)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Transportador_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Transportador.KeyDown

        Try

            If e.KeyCode = Cd_Campo_Pesq Then
                ' Same shortcut as the payment field, for the carrier search.
                btn_Transportador_Click(sender, e)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Detalhamento_Parcelas_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Parcelas.Click

        Try

            ' A locked quote opens no detail window.
            If Set_Registro_Bloqueado(True, 1, TbOrcamentos, Me) Then Exit Sub

            ' A quote without a numeric code is saved first. If it still has no code afterwards,
            ' the save failed and the window is not opened.
            If Not IsNumeric(lbl_Cod.Text) Then
                Gravar(0)
                If Not IsNumeric(lbl_Cod.Text) Then Exit Sub
            Else
                ' For a saved quote under edit, the user may save first. Answering No opens the
                ' details while the header changes are still unsaved.
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then Gravar(0)
                    End If
                End If
            End If

            ' frm_Chamou is set before the installments window opens. The other detail buttons do
            ' not set it.
            frm_Chamou = Me.Name
            Centra_Detalhamento(frm_Orcamentos_Parcelas, 1)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same lock and save-first steps as the installments button before opening the item
    ''' window.
    ''' </summary>
    Private Sub btn_Detalhamento_Itens_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Itens.Click

        Try

            If Set_Registro_Bloqueado(True, 1, TbOrcamentos, Me) Then Exit Sub

            If Not IsNumeric(lbl_Cod.Text) Then
                Gravar(0)
                If Not IsNumeric(lbl_Cod.Text) Then Exit Sub
            Else
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then Gravar(0)
                    End If
                End If
            End If

            ' The next steps run after Centra_Detalhamento returns.
            Centra_Detalhamento(frm_Orcamentos_Itens, 0)
            ' Codigo_Pesquisado is set to the current code before Localizar is called, and the
            ' totals are reloaded first.
            Codigo_Pesquisado = lbl_Cod.Text
            Carrega_Totais_NF()
            Localizar()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same lock and save-first steps as the other detail buttons.
    ''' </summary>
    Private Sub btn_Detalhamento_Servicos_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Servicos.Click

        Try

            If Set_Registro_Bloqueado(True, 1, TbOrcamentos, Me) Then Exit Sub

            If Not IsNumeric(lbl_Cod.Text) Then
                Gravar(0)
                If Not IsNumeric(lbl_Cod.Text) Then
                    Exit Sub
                End If
            Else
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then Gravar(0)
                    End If
                End If
            End If

            ' After the services window, only the invoice totals are reloaded. The record itself
            ' is not searched again as it is for items.
            Centra_Detalhamento(frm_Orcamentos_Servicos, 1)
            Carrega_Totais_NF()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Atencao_GotFocus(sender As Object, e As EventArgs) Handles txt_Atencao.GotFocus
        ComFocus(txt_Atencao, "Atenção à.", 0)
    End Sub

    Private Sub txt_Atencao_LostFocus(sender As Object, e As EventArgs) Handles txt_Atencao.LostFocus
        SemFocus(txt_Atencao, 1)
    End Sub

End Class

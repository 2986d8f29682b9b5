' Event handlers of the budget-item form. They check the lot and warehouse codes against the
' database, keep the discount value and percentage in step with the item total under limits set
' per payment method, convert a foreign-currency unit price into the unit price, confirm saving
' the item, and fill the client's budget history grids. The Validating handlers share
' Variaveis.txt_DescCampo: when a field's text equals it, the handler returns without checking.
' The discount handlers read the payment method and the authorizing user from frm_Orcamentos. When
' a limit is exceeded they open frm_Autoriza_Credito and then read Variaveis.X_Autorizou_Credito.
' Search screens are opened after Variaveis.frm_Nome, and sometimes frm_Chamou, are set, and
' Formata_Campos is called again after the discount fields are rewritten.
Imports ADODB
Imports System.ComponentModel
Imports System.Threading.Thread
Imports Mivorio.Mapper._Pessoa
Imports Mivorio.Mapper._Estoque
Imports Mivorio.Mapper._Fiscal

Partial Public Class frm_Orcamentos_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' An empty code is flagged but not cancelled, so focus may still leave the field. A numeric
    ''' code is looked up in SEL_LOTES, and an unknown or expired lot cancels validation so the user
    ''' must correct it.
    ''' </summary>
    Private Sub txt_Lote_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Lote.Validating
        Try
            If txt_Lote.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Lote, "Código do Lote é Obrigatório.")
                lbl_Lote.Text = ""

                Exit Sub
            Else
                ' Text equal to Variaveis.txt_DescCampo is treated as unchanged and skips both the
                ' lookup and the expiry check.
                If txt_Lote.Text = Variaveis.txt_DescCampo Then
                    Exit Sub
                End If
            End If

            ' A non-numeric code is neither looked up nor rejected: the label and the error are
            ' cleared and validation passes.
            If IsNumeric(txt_Lote.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Lote."
                Application.DoEvents()

                Dim Rst As New ADODB.Recordset
                Dim SQL_Cmd As String = ""

                With Rst
                    ' A client-side cursor is used so that RecordCount holds the real row count
                    ' tested below.
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                SQL_Cmd = "SELECT DS_LOTE, CD_SAFRA, DS_SAFRA, DS_ESPECIE, DS_PENEIRA, DS_CERTIFICADO FROM DBO.SEL_LOTES WHERE CD_LOTE = " & txt_Lote.Text
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst, SQL_Cmd)
                SQL_Cmd = String.Empty

                ' Zero rows keeps focus in the field through e.Cancel. When rows exist, only the
                ' current (first) row's description is shown.
                If Rst.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Lote, "Nenhum Registro Encontrado com este Código.")
                    e.Cancel = True
                Else
                    lbl_Lote.Text = Rst.Fields("DS_LOTE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, txt_Lote, "")

                    ' The expiry check runs only after the lot was found, and its error replaces
                    ' the one just cleared.
                    If Verifica_Lote_Vencido(txt_Lote.Text) Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Lote, "Lote Informado Está Vencido.")
                        e.Cancel = True
                    End If
                End If
                Rst.Close()
                Rst = Nothing
            Else
                lbl_Lote.Text = ""

                Provider_Erro(frm_Principal.ErrorProvider, txt_Lote, "")
            End If
        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' The lot search opens only once a numeric product code is entered, with frm_Chamou and
    ''' frm_Nome both set to this form's name first.
    ''' </summary>
    Private Sub btn_Lote_Click(sender As System.Object, e As System.EventArgs) Handles btn_Lote.Click
        Try
            If Not IsNumeric(txt_Produto.Text) Then
                Exit Sub
            End If

            Variaveis.frm_Chamou = Me.Name
            Variaveis.frm_Nome = Me.Name
            Call Centra_Pesquisa_Sem_Maximizar(frm_Consulta_Estoque_Lotes)
        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_VlDesconto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_VlDesconto.GotFocus
        Call ComFocus(txt_VlDesconto, "Valor do Desconto.", 0)
    End Sub
    Private Sub txt_VlDesconto_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlDesconto.KeyPress
        ' While a user name appears in the credit-authorization label of frm_Orcamentos, each
        ' keystroke is marked handled, so the discount value cannot be edited.
        If Trim(frm_Orcamentos.lbl_UsuarioAutorizou_Credito.Text) <> "" Then
            e.Handled = True
        End If

        ' The key is still passed through NumerosD together with the current text, and the
        ' returned code replaces the typed character.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub
    Private Sub txt_VlDesconto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_VlDesconto.LostFocus
        Call SemFocus(txt_VlDesconto, 1)
    End Sub
    ''' <summary>
    ''' Order matters here. A promotional item zeroes the discount, a value above the item total is
    ''' rejected, and the payment-method limit is checked unless X_Bloquear_Janela_Orcamento is set.
    ''' Only then is the percentage derived from the value.
    ''' </summary>
    Private Sub txt_VlDesconto_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_VlDesconto.Validating
        If txt_VlDesconto.Text <> Variaveis.txt_DescCampo Then

            Call Formata_Campos()

            ' Items flagged by X_Produto_Promocao take no discount: both fields are reset to zero
            ' whatever was typed.
            If X_Produto_Promocao Then
                txt_PrDesconto.Text = 0
                txt_VlDesconto.Text = 0

                Call Formata_Campos()

                Exit Sub
            End If

            ' Example: a discount of 250 on a total of 200 is refused, and both fields go back to
            ' zero.
            If CDbl(txt_VlDesconto.Text) > CDbl(ed_VlTotal.Text) Then
                MsgBox("Valor do Desconto não pode ser Maior que o Valor Total", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                txt_VlDesconto.Text = 0
                txt_PrDesconto.Text = 0
                txt_VlDesconto.Focus()

                Call Formata_Campos()

                Exit Sub
            End If

            ' With X_Bloquear_Janela_Orcamento set, the payment-method limit and the authorization
            ' are skipped, and only the percentage is recalculated.
            If X_Bloquear_Janela_Orcamento Then
                GoTo Calcula_Percentual
            End If

            Dim Valor_Maximo_Permitido As String = ""

            ' The limit comes from VL_MAXIMO_DESCONTO of the payment method typed on
            ' frm_Orcamentos. Without a numeric payment method, no lookup is made.
            If IsNumeric(frm_Orcamentos.txt_FrPagto.Text) Then
                Valor_Maximo_Permitido = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & frm_Orcamentos.txt_FrPagto.Text, "", "", False)
            End If

            ' A missing or non-numeric limit becomes 0, and a limit of 0 means no limit is
            ' applied.
            If Not IsNumeric(Valor_Maximo_Permitido) Then
                Valor_Maximo_Permitido = 0
            End If

            If CDbl(Valor_Maximo_Permitido) > 0 Then
                ' Example: with a limit of 50, a discount of 60 shows the message and opens
                ' frm_Autoriza_Credito, while a discount of 50 passes.
                If CDbl(txt_VlDesconto.Text) > CDbl(Valor_Maximo_Permitido) Then
                    MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & vbNewLine & "Valor Máximo de Desconto Configurado: " & Valor_Maximo_Permitido, MsgBoxStyle.Exclamation, My.Application.Info.Title)

                    Variaveis.frm_Chamou = Me.Name

                    ' Variaveis.X_Autorizou_Credito is read right after this call returns, and it
                    ' decides whether the over-limit discount stays.
                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

                    ' Without authorization, both discount fields are zeroed and the percentage is
                    ' not recalculated. With authorization, the over-limit value is kept.
                    If Not Variaveis.X_Autorizou_Credito Then
                        txt_PrDesconto.Text = 0
                        txt_VlDesconto.Text = 0
                        txt_PrDesconto.Focus()

                        Call Formata_Campos()

                        Exit Sub
                    End If
                End If
            End If

Calcula_Percentual:
            ' The percentage is the value over the total times 100, e.g. 20 of 200 gives 10.
            txt_PrDesconto.Text = (CDbl(txt_VlDesconto.Text) / CDbl(ed_VlTotal.Text)) * 100

            Call Formata_Campos()
        End If
    End Sub
    Private Sub txt_PrDesconto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_PrDesconto.GotFocus
        Call ComFocus(txt_PrDesconto, "Percentual de Desconto.", 0)
    End Sub
    ''' <summary>
    ''' This handler has no Handles clause. txt_PrDesconto_Validating calls it with a synthesized
    ''' Enter key, so these checks run each time the percentage is validated.
    ''' </summary>
    Private Sub txt_PrDesconto_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            Call Formata_Campos()

            If X_Produto_Promocao Then
                txt_PrDesconto.Text = 0
                txt_VlDesconto.Text = 0

                Call Formata_Campos()

                Exit Sub
            End If

            ' Percentages above 100 are refused, which keeps the derived value from exceeding the
            ' item total.
            If CDbl(txt_PrDesconto.Text) > 100 Then
                MsgBox("Percentual do Desconto não pode ser Maior que o Valor Total", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                txt_PrDesconto.Text = 0
                txt_VlDesconto.Text = 0
                txt_PrDesconto.Focus()

                Call Formata_Campos()

                Exit Sub
            End If

            ' With X_Bloquear_Janela_Orcamento set, the percentage limit is not checked, and the
            ' caller still derives the value afterward.
            If X_Bloquear_Janela_Orcamento Then
                Exit Sub
            End If

            Dim Valor_Maximo_Permitido As String = ""

            If IsNumeric(frm_Orcamentos.txt_FrPagto.Text) Then
                ' This follows the same flow as the value field but checks PR_MAXIMO_DESCONTO, so
                ' a payment method can cap the value and the percentage separately.
                Valor_Maximo_Permitido = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "PR_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & frm_Orcamentos.txt_FrPagto.Text, "", "", False)
            End If

            If Not IsNumeric(Valor_Maximo_Permitido) Then
                Valor_Maximo_Permitido = 0
            End If

            If CDbl(Valor_Maximo_Permitido) > 0 Then
                If CDbl(txt_PrDesconto.Text) > CDbl(Valor_Maximo_Permitido) Then
                    MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & vbNewLine & "Percentual Máximo de Desconto Configurado: " & Valor_Maximo_Permitido, MsgBoxStyle.Exclamation, My.Application.Info.Title)

                    Variaveis.frm_Chamou = Me.Name

                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

                    ' Unlike the value handler, there is no early exit here, because the caller
                    ' recomputes the value from the now zero percentage.
                    If Not Variaveis.X_Autorizou_Credito Then
                        txt_PrDesconto.Text = 0
                        txt_VlDesconto.Text = 0
                        txt_PrDesconto.Focus()

                        Call Formata_Campos()
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub txt_PrDesconto_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_PrDesconto.KeyPress
        ' This is the same lock as on the value field, applied while an authorizing user is shown
        ' on frm_Orcamentos.
        If Trim(frm_Orcamentos.lbl_UsuarioAutorizou_Credito.Text) <> "" Then
            e.Handled = True
        End If

        ' Any keystroke in the percentage field clears lbl_PrDesconto_Cascata.
        lbl_PrDesconto_Cascata.Text = ""

        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub
    Private Sub txt_PrDesconto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_PrDesconto.LostFocus
        Call SemFocus(txt_PrDesconto, 1)
    End Sub
    Private Sub txt_PrDesconto_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_PrDesconto.Validating
        ' Unchanged text skips both the checks and the recalculation of the value.
        If txt_PrDesconto.Text <> Variaveis.txt_DescCampo Then
            Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "")

            ' This reuses the Enter-key checks, which may zero the percentage before the value is
            ' derived from it below.
            Call txt_PrDesconto_KeyDown(txt_PrDesconto, New System.Windows.Forms.KeyEventArgs(Keys.Enter))

            Call Formata_Campos()

            ' Value is derived from the percentage, e.g. 10% of a total of 200 gives 20, once the
            ' limits above were checked as focus leaves.
            txt_VlDesconto.Text = CDbl(ed_VlTotal.Text) * (CDbl(txt_PrDesconto.Text) / 100)

            Call Formata_Campos()
        End If
    End Sub
    Private Sub txt_OBS_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_OBS.GotFocus
        Call ComFocus(txt_OBS, "Informações Adicionais do Produto. [NF-e]", 0)
    End Sub
    Private Sub txt_OBS_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_OBS.LostFocus
        Call SemFocus(txt_OBS, 1)
    End Sub
    ''' <summary>
    ''' Enter asks whether to save the item and refuses when the budget already has a fiscal coupon.
    ''' The search key opens the product identification-code search.
    ''' </summary>
    Private Sub txt_OBS_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_OBS.KeyDown
        ' A key pressed with exactly the Ctrl modifier is ignored, so Ctrl+Enter does not reach
        ' the save prompt.
        If e.Modifiers = Keys.Control Then Exit Sub

        If e.KeyCode = Keys.Enter Then
            ' The second button (No) is the default, so pressing Enter again at the prompt does
            ' not save.
            If MsgBox("Confirma Gravar o Item?", MsgBoxStyle.Question + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbYes Then
                If IsNumeric(ed_Orcamento.Text) Then
                    Dim Cupom_Fiscal As String = ""

                    ' A budget counts as locked once TBL_PDV holds a numeric NR_CUPOM_FISCAL for
                    ' its CD_DAV.
                    Cupom_Fiscal = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & ed_Orcamento.Text, "", "", False)

                    If IsNumeric(Cupom_Fiscal) Then
                        MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbNewLine & "Cupom Fiscal Nr.: " & Cupom_Fiscal, MsgBoxStyle.Exclamation, My.Application.Info.Title)

                        ' The budget is reloaded through Localizar, using its code placed in
                        ' Variaveis.Codigo_Pesquisado, and Gravar is skipped.
                        If IsNumeric(ed_Orcamento.Text) Then
                            Variaveis.Codigo_Pesquisado = ed_Orcamento.Text

                            Call Localizar()
                        End If

                        GoTo Exit_Sub
                    End If
                End If

                ' This is reached when the budget code is not numeric or when no coupon is linked
                ' to it.
                Call Gravar(0)
            End If

            GoTo Exit_Sub
        End If

        ' The search key opens the identification-code search only when a numeric product is
        ' entered; otherwise it does nothing.
        If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
            If IsNumeric(txt_Produto.Text) Then
                Variaveis.frm_Nome = Me.Name

                Call Centra_Pesquisa(frm_PesqMateriais_Codigos_Identificacao, "frm_Materiais_Codigos_Identificacao")

                GoTo Exit_Sub
            End If
        End If

Exit_Sub:
    End Sub
    Private Sub btn_Historico_Alteracoes_Click(sender As System.Object, e As System.EventArgs) Handles btn_Historico_Alteracoes.Click
    End Sub
    ''' <summary>
    ''' Opens the price-table search. If the search changed the unit price, the unit-price
    ''' validation is run and the chosen table code is written back afterward.
    ''' </summary>
    Private Sub btn_TabelaPreco_Click(sender As System.Object, e As System.EventArgs) Handles btn_TabelaPreco.Click


        Try
            ' The price from before the search is kept so the handler can tell whether a table
            ' entry was picked.
            Dim vl_Auxiliar As String = txt_VlUnitario.Text

            If Not IsNumeric(txt_Produto.Text) Then Exit Sub

            Variaveis.frm_Nome = Me.Name

            Call Centra_Pesquisa(frm_PesqTabela_Precos_Itens, "frm_Tabela_Precos_Itens")

            If vl_Auxiliar <> txt_VlUnitario.Text Then
                Dim Cd_Tabela_Preco As String = ""
                Dim Args_Validacao As New System.ComponentModel.CancelEventArgs

                ' The table code is captured before validation and written back after it, together
                ' with Cod_Tabela_Preco_Validar. This way the table chosen in the search is what
                ' the label holds when the handler returns.
                If IsNumeric(lbl_Tabela_Preco.Text) Then
                    Cd_Tabela_Preco = lbl_Tabela_Preco.Text
                End If

                ' Setting txt_DescCampo to the old price makes the new price differ from it, so a
                ' comparison against txt_DescCampo does not treat the new price as unchanged.
                Variaveis.txt_DescCampo = vl_Auxiliar

                ' Args_Validacao is a fresh CancelEventArgs whose Cancel is never read, so a
                ' rejected price does not stop this handler.
                txt_VlUnitario_Validating(Me, Args_Validacao)

                If IsNumeric(Cd_Tabela_Preco) Then
                    lbl_Tabela_Preco.Text = Cd_Tabela_Preco
                    Cod_Tabela_Preco_Validar = Cd_Tabela_Preco
                End If
            End If

            Call Formata_Campos()
        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio.Click
        Call Atualizar_Valor_Unitario_Com_Base_Custo_Medio()
    End Sub
    Private Sub btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto.Click
        Call Atualizar_Valor_Unitario_Com_Base_Valor_Unitario_Venda_Cad_Produto()
    End Sub
    Private Sub txt_VlUnitario_Moeda_GotFocus(sender As Object, e As EventArgs) Handles txt_VlUnitario_Moeda.GotFocus
        Call ComFocus(txt_VlUnitario_Moeda, "Valor Unitário em Moeda.", 0)
    End Sub
    Private Sub txt_VlUnitario_Moeda_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlUnitario_Moeda.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub
    Private Sub txt_VlUnitario_Moeda_LostFocus(sender As Object, e As EventArgs) Handles txt_VlUnitario_Moeda.LostFocus
        Call SemFocus(txt_VlUnitario_Moeda, 1)
    End Sub
    ''' <summary>
    ''' Converts an amount in foreign currency into the unit price using Vl_Ultima_Cotacao, e.g. 10
    ''' at a rate of 5.2 gives 52. Non-numeric input leaves the unit price as it was.
    ''' </summary>
    Private Sub txt_VlUnitario_Moeda_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlUnitario_Moeda.Validating
        Try
            If txt_VlUnitario_Moeda.Text = Variaveis.txt_DescCampo Then Exit Sub

            If IsNumeric(txt_VlUnitario_Moeda.Text) Then
                txt_VlUnitario.Text = CDbl(txt_VlUnitario_Moeda.Text) * CDbl(Vl_Ultima_Cotacao)

                Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario_Moeda, "")
            End If

            ' Formatting runs whether or not the conversion happened.
            Call Formata_Campos()
        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Almoxarifado_GotFocus(sender As Object, e As EventArgs) Handles txt_Almoxarifado.GotFocus
        Call ComFocus(txt_Almoxarifado, "Código do Almoxarifado.", 0)
    End Sub
    ''' <summary>
    ''' The search key behaves like a click on the warehouse search button, and the key event
    ''' arguments are passed on as its EventArgs.
    ''' </summary>
    Private Sub txt_Almoxarifado_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Almoxarifado.KeyDown
        Try
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                Call btn_Almoxarifado_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Almoxarifado_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Almoxarifado.KeyPress
        ' This uses Numeros, which, unlike the NumerosD used by the discount fields, receives no
        ' current text.
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_Almoxarifado_LostFocus(sender As Object, e As EventArgs) Handles txt_Almoxarifado.LostFocus
        Call SemFocus(txt_Almoxarifado, 1)
    End Sub
    ''' <summary>
    ''' Follows the same pattern as the lot field: an empty code is flagged without cancelling, a
    ''' non-numeric code is cleared silently, and an unknown code cancels validation.
    ''' </summary>
    Private Sub txt_Almoxarifado_Validating(sender As Object, e As CancelEventArgs) Handles txt_Almoxarifado.Validating
        Try
            If txt_Almoxarifado.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Almoxarifado, "Código do Almoxarifado é Obrigatório.")

                lbl_Almoxarifado.Text = ""

                Exit Sub
            Else
                If txt_Almoxarifado.Text = Variaveis.txt_DescCampo Then
                    Exit Sub
                End If
            End If

            If IsNumeric(txt_Almoxarifado.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Almoxarifado."
                Application.DoEvents()

                Dim Rst As New ADODB.Recordset
                Dim SQL_Cmd As String = ""

                With Rst
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' The lookup is limited to the current company and branch and to warehouses with
                ' X_PERMITE_VENDER = 1. A warehouse that exists but does not allow sales is
                ' therefore reported as not found.
                SQL_Cmd = "SELECT DS_ALMOXARIFADO FROM DBO.TBL_MATERIAIS_ALMOXARIFADO WHERE CD_ALMOXARIFADO = " & txt_Almoxarifado.Text & " AND (CD_EMPRESA = " & Variaveis.Codigo_Empresa & ") AND (CD_FILIAL = " & Variaveis.Codigo_Filial & ") AND (X_PERMITE_VENDER = 1)"
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst, SQL_Cmd)
                SQL_Cmd = String.Empty

                If Rst.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Almoxarifado, "Nenhum Registro Encontrado com este Código.")

                    e.Cancel = True
                Else
                    lbl_Almoxarifado.Text = Rst.Fields("DS_ALMOXARIFADO").Value

                    Provider_Erro(frm_Principal.ErrorProvider, txt_Almoxarifado, "")
                End If
                Rst.Close()
                Rst = Nothing
            Else
                lbl_Almoxarifado.Text = ""

                Provider_Erro(frm_Principal.ErrorProvider, txt_Almoxarifado, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Almoxarifado_Click(sender As Object, e As EventArgs) Handles btn_Almoxarifado.Click
        Try
            ' frm_Nome gets this form's name plus "_Almoxarifado", and the three-column search is
            ' opened with an empty second argument, unlike the other searches here.
            Variaveis.frm_Nome = Me.Name & "_Almoxarifado"

            Call Centra_Pesquisa(frm_PesqPadrao_Tres_Colunas, "")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the last-budgets grid for a client, newest first, narrowed to the current product when
    ''' a numeric product is entered.
    ''' </summary>
    Private Sub Carrega_Grid_Ultimos_Orcamentos(Cod_Cliente As String)
        Try
            If Not IsNumeric(Cod_Cliente) Then Exit Sub
            ' Nothing is queried while tab_Principal is hidden.
            If Not tab_Principal.Visible Then Exit Sub

            Dim ds As New DataSet
            Dim bsLista As New BindingSource
            Dim Campo_Pesquisa As String = ""
            Dim SQL_Cmd As String = ""

            Campo_Pesquisa = " (CD_ENTIDADE = " & Cod_Cliente & ") "

            ' Example: client 15 with product 320 builds (CD_ENTIDADE = 15) AND (CD_MATERIAL =
            ' 320). Without a product, all of the client's items are listed.
            If IsNumeric(txt_Produto.Text) Then
                Campo_Pesquisa = Campo_Pesquisa & " AND (CD_MATERIAL = " & txt_Produto.Text & ")"
            End If

            SQL_Cmd = "SELECT DS_MATERIAL, DT_EMISSAO, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL FROM DBO.SEL_ORCAMENTOS_ULTIMOS_ORCAMENTOS WHERE " & Campo_Pesquisa & " ORDER BY DT_EMISSAO DESC"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Últimos Orçamentos."
            Application.DoEvents()

            Call Loading_Inicia()
            Call Set_Data_Pesquisa(SQL_Cmd, ds, "SEL_ORCAMENTOS_ULTIMOS_ORCAMENTOS", 0)

            bsLista.DataSource = ds
            bsLista.DataMember = ds.Tables("SEL_ORCAMENTOS_ULTIMOS_ORCAMENTOS").TableName

            dgv_Ultimos_Orcamentos.DataSource = bsLista

            ' With no rows, the status keeps the not-found message. Otherwise the first, most
            ' recent row is selected and the status becomes "Pronto.".
            If dgv_Ultimos_Orcamentos.RowCount = 0 Then
                frm_Principal.st_Status.Text = "Nenhum Registro Localizado."
            Else
                dgv_Ultimos_Orcamentos.Rows.Item(0).Selected = True
            End If

            Call Loading_Fim()

            SQL_Cmd = String.Empty

            If dgv_Ultimos_Orcamentos.RowCount > 0 Then frm_Principal.st_Status.Text = "Pronto."
        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Lists the client's budgets whose CD_ORCAMENTO is above zero, newest first. When there are
    ''' none, it moves on to Pesquisar_Orcamentos_Itens.
    ''' </summary>
    Private Sub Pesquisar_Orcamentos_Clientes()
        Try
            If Not tab_Principal.Visible Then Exit Sub

            If Not IsNumeric(ed_Cliente.Text) Then
                Exit Sub
            End If

            Dim Campo_Pesquisa As String = ""
            Dim ds As New DataSet
            Dim bsLista As New BindingSource

            Campo_Pesquisa = "(CD_ORCAMENTO > 0) AND (CD_ENTIDADE = " & ed_Cliente.Text & ")"

            Dim SQL_Cmd As String = "SELECT " &
                                    "CD_ORCAMENTO, " &
                                    "CD_FILIAL, " &
                                    "CD_STATUS, " &
                                    "DS_STATUS, " &
                                    "DT_EMISSAO, " &
                                    "DS_CLASSIFICACAO, " &
                                    "CD_ENTIDADE, " &
                                    "DS_ENTIDADE, " &
                                    "VL_TOTAL " &
                                    "FROM DBO.SEL_ORCAMENTOS WHERE (" & Campo_Pesquisa & ") " &
                                    "ORDER BY DT_EMISSAO DESC"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."

            Call Loading_Inicia()
            Call Set_Data_Pesquisa(SQL_Cmd, ds, "SEL_ORCAMENTOS", 0)

            bsLista.DataSource = ds
            bsLista.DataMember = ds.Tables("SEL_ORCAMENTOS").TableName

            dgv_Orcamentos_Clientes.DataSource = bsLista

            ' When rows exist, the grid takes focus; when there are none, the item search runs
            ' instead.
            If dgv_Orcamentos_Clientes.RowCount > 0 Then
                dgv_Orcamentos_Clientes.Focus()
            Else
                Call Pesquisar_Orcamentos_Itens()
            End If

            Call Loading_Fim()

            Campo_Pesquisa = String.Empty
            SQL_Cmd = String.Empty

            ' The status is set to "Pronto." whether or not rows were found.
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

' Event handlers for the pre-sale form's observation, seller, customer, status, search-code and
' discount boxes, plus several toolbar buttons. Each lookup box follows the same path: GotFocus
' and LostFocus call ComFocus and SemFocus, KeyPress filters the typed character, and Validating
' queries CnBanco and fills the matching label. Errors are shown through
' frm_Principal.ErrorProvider, and only some failures set e.Cancel. The handlers share form-level
' state. lbl_Cod.Text holds the saved pre-sale code. Codigo_Pesquisado followed by Localizar
' reloads a record. Cd_Almoxarifado is filled here and later used by Gera_Nota_Venda, while
' frm_Nome and frm_Chamou are set before opening the search and authorisation forms.
Imports nMivorio.Tools.TextBox
Imports nMivorio.Tools.Form
Imports nMivorio.Tools.ToolStripButton
Imports nMivorio.Tools.DateTimePicker
Imports nMivorio.Tools.MaskedTextBox
Imports nMivorio.Tools.ComboBox
Imports nMivorio.Tools.DataGridView
Partial Public Class frm_Pre_Venda
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enter in the observation box saves the pre-sale, or asks to save it, and then offers to open
    ''' item entry. An unsaved record (lbl_Cod not numeric) is saved with Gravar(0). A saved one is
    ''' saved again only when TbPermissoes grants X_ALTERAR, btn_Editar is disabled and the user
    ''' confirms. A fiscal coupon linked to the pre-sale blocks that save.
    ''' </summary>
    Private Sub txt_OBS_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_OBS.KeyDown
        Try
            ' Any Ctrl combination is ignored, so Ctrl+Enter never triggers the save.
            If e.Modifiers = Keys.Control Then Exit Sub

            If e.KeyCode = Keys.Enter Then
                ' Keeps the Enter from also reaching the text box as a keystroke.
                e.SuppressKeyPress = True

                If Not IsNumeric(lbl_Cod.Text) Then
                    Gravar(0)
                    ' Gravar leaves lbl_Cod non-numeric when no record was saved, and then the
                    ' item prompt is skipped.
                    If Not IsNumeric(lbl_Cod.Text) Then
                        Exit Sub
                    End If
                ElseIf TbPermissoes.Fields("X_ALTERAR").Value = True AndAlso btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = vbYes Then
                        If IsNumeric(lbl_Cod.Text) Then
                            Dim Cupom_Fiscal As String = ""
                            ' Any numeric NR_CUPOM_FISCAL in TBL_PDV for this pre-sale means a
                            ' coupon exists, and the change is refused.
                            Cupom_Fiscal = Busca_Campo_Tabela(Reflection.MethodInfo.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_PRE_VENDA = " & lbl_Cod.Text, "", "", False)
                            If IsNumeric(Cupom_Fiscal) Then
                                MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbNewLine & "Cupom Fiscal Nr.: " & Cupom_Fiscal, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                If IsNumeric(lbl_Cod.Text) Then
                                    ' Localizar reads Codigo_Pesquisado, so it must be set first;
                                    ' the pre-sale is reloaded instead of saved.
                                    Codigo_Pesquisado = lbl_Cod.Text
                                    Localizar()
                                End If
                                Exit Sub
                            End If
                        End If
                        Gravar(0)
                    End If
                End If

                ' Item entry is offered only when btn_Salvar is disabled at this point.
                If btn_Salvar.Enabled = False Then
                    If MsgBox("Deseja Informar os Itens?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbYes Then
                        ' The KeyEventArgs is passed as the click's EventArgs.
                        btn_Detalhamento_Itens_Click(Me, e)
                    End If
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod().Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_OBS_LostFocus(sender As Object, e As EventArgs) Handles txt_OBS.LostFocus
        SemFocus(txt_OBS, 1)
    End Sub

    Private Sub txt_Vendedor_GotFocus(sender As Object, e As EventArgs) Handles txt_Vendedor.GotFocus
        ComFocus(txt_Vendedor, "Código do Vendedor.", 0)
    End Sub

    Private Sub txt_Vendedor_LostFocus(sender As Object, e As EventArgs) Handles txt_Vendedor.LostFocus
        SemFocus(txt_Vendedor, 1)
    End Sub

    Private Sub txt_Vendedor_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Vendedor.KeyPress
        ' The typed character is replaced by whatever Numeros returns for its character code.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Vendedor_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Vendedor.KeyDown
        Try
            ' Cd_Campo_Pesq is the configured search key; pressing it opens the same search as the
            ' seller button.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Vendedor_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod().Name(), Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' An empty or non-numeric code only shows an error and does not cancel, so focus can leave. A
    ''' code with no matching seller sets e.Cancel and keeps focus in the box.
    ''' </summary>
    Private Sub txt_Vendedor_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Vendedor.Validating
        Try
            If txt_Vendedor.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Código do Vendedor é Obrigatório.")
                lbl_Vendedor.Text = ""
                Exit Sub
            ElseIf txt_Vendedor.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' Cleared before the lookup so a previous seller's warehouse is not kept.
            ' Gera_Nota_Venda writes a numeric Cd_Almoxarifado into each item's CD_ALMOXARIFADO.
            Cd_Almoxarifado = ""
            If IsNumeric(txt_Vendedor.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Vendedor."
                Application.DoEvents()
                Dim TbVendedor As New ADODB.Recordset
                Dim SQL As String
                With TbVendedor
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    ' The seller must have X_VENDEDOR = 1 and either no branch list, exactly this
                    ' branch, or this branch inside a semicolon list. Example: with
                    ' DS_FILIAIS_ACESSO "1;3", branch 3 tests ";1;3;" LIKE "%;3;%" and matches,
                    ' while branch 13 needs ";13;" and does not.
                    SQL = "SELECT CD_ALMOXARIFADO, DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Vendedor.Text & " AND X_VENDEDOR = 1 AND (DS_FILIAIS_ACESSO IS NULL OR DS_FILIAIS_ACESSO = '" & Codigo_Filial & "' OR ';' + DS_FILIAIS_ACESSO + ';' LIKE '%;" & Codigo_Filial & ";%')" & Get_Filtro_Entidade_Filial(Me)
                    Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, TbVendedor, SQL)
                    SQL = String.Empty

                    ' RecordCount gives the real count because the cursor is client-side.
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Nenhum Vendedor com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Vendedor.Text = .Fields("DS_ENTIDADE").Value
                        ' Only a numeric warehouse code is kept; otherwise Cd_Almoxarifado stays
                        ' empty.
                        If IsNumeric(.Fields("CD_ALMOXARIFADO").Value) Then
                            Cd_Almoxarifado = .Fields("CD_ALMOXARIFADO").Value
                        End If
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "")
                    End If
                    .Close()
                End With
                TbVendedor = Nothing
            Else
                lbl_Vendedor.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Código do Vendedor é Obrigatório.")
                Exit Sub
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod().Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Vendedor_Click(sender As Object, e As EventArgs) Handles btn_Vendedor.Click
        Try
            frm_Nome = Me.Name & "_Vendedor"
            frm_PesqEntidades.Text = "Pesquisa Vendedores"
            ' Opens the entity search for sellers; frm_Nome carries the "_Vendedor" suffix for it,
            ' and Get_Dados_Vendedor runs after it closes.
            Centra_Pesquisa(frm_PesqEntidades, "frm_Vendedor")
            Get_Dados_Vendedor()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod().Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Cliente_GotFocus(sender As Object, e As EventArgs) Handles txt_Cliente.GotFocus
        ComFocus(txt_Cliente, "Código do Fornecedor.", 1)
    End Sub

    Private Sub txt_Cliente_LostFocus(sender As Object, e As EventArgs) Handles txt_Cliente.LostFocus
        SemFocus(txt_Cliente, 1)
    End Sub

    Private Sub txt_Cliente_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Cliente.KeyPress
        ' The customer box passes its character through Letras rather than Numeros, so non-numeric
        ' text can reach Validating and open the search there.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Cliente_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Cliente.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Cliente_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod().Name(), Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A numeric entry is looked up directly. Other text opens the entity search, and the result
    ''' counts only if the box ends up numeric. An unknown code sets e.Cancel, while an empty box
    ''' only shows an error.
    ''' </summary>
    Private Sub txt_Cliente_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Cliente.Validating
        Try
            Dim Filtro As String

            If txt_Cliente.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
                Exit Sub
            ElseIf txt_Cliente.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Cliente.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Cliente."
                Application.DoEvents()
                Dim TbCliente As New ADODB.Recordset
                Dim SQL As String
                With TbCliente
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    ' Matches active customers by entity code or by unformatted CPF/CNPJ, with the
                    ' branch filter appended. A user linked to a seller (Codigo_Usuario_Vendedor >
                    ' 0) also gets the filter from Verifica_Vendedores_Entidade.
                    Filtro = "(X_CLIENTE = 1) AND (X_ATIVO = 1) AND (CD_ENTIDADE = " & txt_Cliente.Text & " OR NR_CPFCNPJ_SEM_FORMATO = '" & txt_Cliente.Text & "')" & Get_Filtro_Entidade_Filial(Me)
                    If Codigo_Usuario_Vendedor > 0 Then
                        Filtro &= Verifica_Vendedores_Entidade()
                    End If

                    SQL = "SELECT CD_ENTIDADE, DS_ENTIDADE, DS_CIDADE, DS_UF, ISNULL(NR_IE,'') AS NR_IE, NR_CPFCNPJ, DS_OBS FROM DBO.SEL_ENTIDADES WHERE " & Filtro
                    Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, TbCliente, SQL)
                    SQL = String.Empty

                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Nenhum Registro com este Código")
                        e.Cancel = True
                    Else
                        ' Overwrites what was typed with CD_ENTIDADE, so a match by CPF/CNPJ
                        ' digits leaves the entity code in the box for later steps such as
                        ' CInt(txt_Cliente.Text) in Gera_Nota_Venda.
                        txt_Cliente.Text = .Fields("CD_ENTIDADE").Value
                        lbl_Cliente.Text = .Fields("DS_ENTIDADE").Value & "  CNPJ: " & .Fields("NR_CPFCNPJ").Value & "  INSC. ESTADUAL: " & .Fields("NR_IE").Value & "  -  " & .Fields("DS_CIDADE").Value & "/" & .Fields("DS_UF").Value
                        ' The credit-limit text is appended after the name, document, state
                        ' registration and city.
                        lbl_Cliente.Text = lbl_Cliente.Text & Get_Limite_Credito_Extenso(txt_Cliente.Text)
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "")

                        Get_Dados_Padrao_Cliente()
                    End If
                    .Close()
                End With
                TbCliente = Nothing
            ElseIf txt_Cliente.Text <> "" Then
                frm_Nome = Me.Name
                Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")

                ' The search is expected to write the chosen code back into txt_Cliente; if it is
                ' still not numeric, the box and label are cleared.
                If Not IsNumeric(txt_Cliente.Text) Then
                    txt_Cliente.Text = ""
                    lbl_Cliente.Text = ""
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
                    Exit Sub
                Else
                    Get_Dados_Padrao_Cliente()
                    ' Here the limit text is appended to whatever the label holds after the
                    ' search.
                    lbl_Cliente.Text = lbl_Cliente.Text & Get_Limite_Credito_Extenso(txt_Cliente.Text)
                End If
            Else
                lbl_Cliente.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
                Exit Sub
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod().Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cliente_Click(sender As Object, e As EventArgs) Handles btn_Cliente.Click
        Try
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")

            If IsNumeric(txt_Cliente.Text) Then
                Get_Dados_Padrao_Cliente()
            End If

            ' The limit text is appended even when no numeric customer code was chosen.
            lbl_Cliente.Text = lbl_Cliente.Text & Get_Limite_Credito_Extenso(txt_Cliente.Text)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod().Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub ed_Status_GotFocus(sender As Object, e As EventArgs) Handles ed_Status.GotFocus
        ComFocus(ed_Status, "Código do Status.", 1)
    End Sub

    Private Sub ed_Status_LostFocus(sender As Object, e As EventArgs) Handles ed_Status.LostFocus
        SemFocus(ed_Status, 1)
    End Sub

    Private Sub ed_Status_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ed_Status.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Never sets e.Cancel. An unknown status only flags an error, and an empty or non-numeric
    ''' entry clears the label and the error.
    ''' </summary>
    Private Sub ed_Status_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ed_Status.Validating
        Try
            If IsNumeric(ed_Status.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Status."
                Application.DoEvents()
                Dim TbStatus As New ADODB.Recordset
                Dim SQL As String
                With TbStatus
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    SQL = "SELECT CD_STATUS, DS_STATUS FROM DBO.TBL_STATUS WHERE CD_STATUS = " & ed_Status.Text
                    Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, TbStatus, SQL)
                    SQL = String.Empty

                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, ed_Status, "Nenhum Status com este Código")
                    Else
                        lbl_Status.Text = .Fields("DS_STATUS").Value
                        Provider_Erro(frm_Principal.ErrorProvider, ed_Status, "")
                    End If
                    .Close()
                End With
                TbStatus = Nothing
            Else
                lbl_Status.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, ed_Status, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod().Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Imprimir_Click(sender As Object, e As EventArgs) Handles btn_Imprimir.Click
        Try
            ' Sends the configured print key (Cd_Imprimir, turned into its SendKeys name and
            ' wrapped in braces), so printing runs through the same path as pressing that key.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Imprimir) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod().Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Codigo_GotFocus(sender As Object, e As EventArgs) Handles txt_Codigo.GotFocus
        ComFocus(txt_Codigo, "Código para Pesquisar.", 0)
    End Sub

    Private Sub txt_Codigo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Codigo.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Codigo_LostFocus(sender As Object, e As EventArgs) Handles txt_Codigo.LostFocus
        SemFocus(txt_Codigo, 1)
    End Sub

    ''' <summary>
    ''' Only looks up pre-sales: an existing code loads it through Codigo_Pesquisado and Localizar,
    ''' and an unknown one shows a message, clears the box and calls Novo(0).
    ''' </summary>
    Private Sub txt_Codigo_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Codigo.Validating
        Try
            If txt_Codigo.Text = txt_DescCampo Then
                Exit Sub
            ElseIf IsNumeric(txt_Codigo.Text) Then
                Dim tbPedidos As New ADODB.Recordset
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."
                Application.DoEvents()
                Dim SQL As String
                With tbPedidos
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    SQL = "SELECT CD_PRE_VENDA FROM DBO.TBL_PDV_PRE_VENDA WHERE (CD_PRE_VENDA = " & txt_Codigo.Text & ")"
                    Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, tbPedidos, SQL)
                    SQL = String.Empty

                    If .RecordCount > 0 Then
                        Codigo_Pesquisado = .Fields("CD_PRE_VENDA").Value
                        Localizar()
                    Else
                        MsgBox("Nenhum Registro Localizado!" & vbNewLine & "O Código Digitado é Utilizado Apenas para Pesquisa.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                        If txt_Codigo.Enabled Then txt_Codigo.Focus()
                        txt_Codigo.Text = ""
                        Novo(0)
                    End If
                    .Close()
                End With
                tbPedidos = Nothing
            End If

            ' The status is reset to ready even when no lookup ran.
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod().Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Historico_Alteracoes_Click(sender As Object, e As EventArgs) Handles btn_Historico_Alteracoes.Click
        If IsNumeric(txt_Codigo.Text) Then
            frm_Nome = Me.Name
        End If
    End Sub

    Private Sub btn_Copiar_Click(sender As Object, e As EventArgs) Handles btn_Copiar.Click
        Copiar_Registro()
    End Sub

    Private Sub txt_VlDesconto_GotFocus(sender As Object, e As EventArgs) Handles txt_VlDesconto.GotFocus
        ComFocus(txt_VlDesconto, "Valor do Desconto.", 0)
    End Sub

    Private Sub txt_VlDesconto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlDesconto.KeyPress
        ' Verifica_Itens and then Validar_Desconto_Cabecalho_Item can block the keystroke, but
        ' KeyChar is still mapped by NumerosD using the active control's current text.
        e.Handled = Verifica_Itens()

        If Not e.Handled Then
            e.Handled = Validar_Desconto_Cabecalho_Item(Vl_Desconto_Itens)
        End If

        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlDesconto_LostFocus(sender As Object, e As EventArgs) Handles txt_VlDesconto.LostFocus
        SemFocus(txt_VlDesconto, 1)
    End Sub

    Private Sub txt_VlDesconto_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_VlDesconto.Validating
        Try
            If txt_VlDesconto.Text = txt_DescCampo Then
                Exit Sub
            End If
            Provider_Erro(frm_Principal.ErrorProvider, txt_VlDesconto, "")

            ' Runs before the limit checks, using the typed discount, the items' discount total
            ' and the saved pre-sale code, with mode 3.
            Zerar_Desconto_Cabecalho_Item(txt_VlDesconto.Text, Vl_Desconto_Itens, lbl_Cod.Text, 3)

            Dim _Desconto As String = ""
            ' Maximum discount value and percentage come from the payment method in txt_FrPagto.
            ' Val turns a non-numeric box into 0, and a missing or non-numeric limit becomes 0,
            ' which switches that check off.
            _Desconto = Busca_Campo_Tabela(Reflection.MethodInfo.GetCurrentMethod().Name, "", "VL_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Val(txt_FrPagto.Text), "", "", False)
            If Not IsNumeric(_Desconto) Then
                _Desconto = 0
            End If

            Dim _PrDesconto As String = ""
            _PrDesconto = Busca_Campo_Tabela(Reflection.MethodInfo.GetCurrentMethod().Name, "", "PR_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Val(txt_FrPagto.Text), "", "", False)
            If Not IsNumeric(_PrDesconto) Then
                _PrDesconto = 0
            End If

            ' Example: with a maximum of 50, typing 60 shows the message and opens
            ' frm_Autoriza_Credito. If X_Autorizou_Credito stays false, the discount goes back to
            ' 0 and the percentage check is not reached.
            If _Desconto > 0 AndAlso CDbl(txt_VlDesconto.Text) > _Desconto Then
                MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." + vbNewLine + "Valor Máximo de Desconto Configurado: " & _Desconto, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                frm_Chamou = Me.Name
                Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

                If Not X_Autorizou_Credito Then
                    txt_VlDesconto.Text = "0"
                    txt_VlDesconto.Focus()
                    Formata_Campos()
                    Exit Sub
                End If
            End If

            ' Percentage = 100 × discount / product total. Example: a discount of 30 on products
            ' of 200 gives 15, which exceeds a 10% maximum and asks for authorisation again,
            ' separately from the value check.
            If _PrDesconto > 0 AndAlso CDbl(CStr(100 * txt_VlDesconto.Text / ed_VlProdutos.Text)) > _PrDesconto Then
                MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." + vbNewLine + "Percentual Máximo de Desconto Configurado: " & CDbl(_PrDesconto) & "%", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                frm_Chamou = Me.Name

                Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                If Not X_Autorizou_Credito Then
                    txt_VlDesconto.Text = "0"
                    txt_VlDesconto.Focus()
                    Formata_Campos()
                    Exit Sub
                End If
            End If

            ' Formata_Campos runs on every path that reaches the end, including after an
            ' authorised override.
            Formata_Campos()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod().Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Importar_Doc_Click(sender As Object, e As EventArgs) Handles btn_Importar_Doc.Click
        ' Importing documents is available only for a saved pre-sale; frm_Chamou tells the import
        ' form which form called it.
        If IsNumeric(lbl_Cod.Text) Then
            frm_Chamou = Me.Name
            Centra_Pesquisa_Sem_Maximizar(frm_Importar_Arquivos)
        End If
    End Sub

    Private Sub btn_Nota_Click(sender As Object, e As EventArgs) Handles btn_Nota.Click
        ' Gera_Nota_Venda exits by itself when lbl_Cod is not numeric.
        Gera_Nota_Venda()
    End Sub
End Class

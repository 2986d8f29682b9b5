' Resolves the codes typed into the service-order form's lookup fields (customer, equipment,
' wallet, payment form, brand and model) against the database, and opens a search form on request.
' The equipment, wallet, payment form, brand and model fields share one pattern. Focus events call
' ComFocus and SemFocus, KeyPress passes keystrokes through Funcoes.Numeros, and the key held in
' Variaveis.Cd_Campo_Pesq runs the field's button handler. Validating handlers read a numeric code
' through a client-side ADODB recordset into a description label; when nothing matches they cancel
' the focus change and set an error on frm_Principal.ErrorProvider. Customer validation does more:
' it also accepts an unformatted CPF/CNPJ, and it loads the contact, credit limit, pending
' receivables and the customer's currency into MoedaCliente. Numeric text reaches the SQL strings
' only through Numero_Sql.
Imports System.ComponentModel
Imports ADODB
Imports System.Math
Imports Mivorio.Empresarial.Bibliotecas
Imports System.Runtime.CompilerServices
Imports Mivorio.ViaCep
Imports Caliburn.Micro
Imports Mivorio.Empresarial.Entities.Modelo
Imports Mivorio.SuporteOnline

Partial Public Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

#Region "Variáveis de Uso Geral"

#End Region

#Region "Form"

#Region "Entidades"

    ''' <summary>
    ''' Turns what the user typed in txt_Cliente into a customer. A numeric entry is searched
    ''' directly, a non-empty non-numeric entry opens the customer search form, and an empty entry
    ''' clears the dependent boxes. The currency block at the end runs after any of these three
    ''' paths.
    ''' </summary>
    Private Sub txt_Cliente_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Cliente.Validating

        ' Cd_Moeda stays DBNull on every path except a matched record in the numeric branch or a
        ' customer code picked in the lookup. In all other cases the block at the end clears the
        ' currency fields.
        Dim Cd_Moeda As Object = DBNull.Value

        Try

            ' Text equal to Variaveis.txt_DescCampo leaves before any lookup and before the
            ' currency block, so txt_Moeda and lbl_Moeda keep their previous values in that case.
            If txt_Cliente.Text = Variaveis.txt_DescCampo Then

                Exit Sub

            End If

            '-------------------> PESQUISAR CLIENTE
            If IsNumeric(txt_Cliente.Text) Then

                '---- MENSAGEM DE STATUS ----'
                frm_Principal.st_Status.Text = ("Aguarde... Pesquisando Cliente.")
                ' Lets the status bar repaint the waiting message before the query blocks the UI
                ' thread.
                Application.DoEvents()
                '----------------------------'

                Dim rs As New ADODB.Recordset
                With rs

                    '---------------> PESQUISAR PADRÃO
                    '-----------------------------------------------------------------------------------------------
                    .ActiveConnection = ConexaoBd.CnBanco
                    ' A client-side cursor is what makes RecordCount return the real row count
                    ' below. With a server-side cursor ADO may report -1, which would not equal 0
                    ' and would take the found branch.
                    .CursorLocation = CursorLocationEnum.adUseClient
                    '-----------------------------------------------------------------------------------------------

                    Dim Str_Condicao As String = "(X_CLIENTE = 1) AND (X_ATIVO = 1) AND " &
                                                 "(CD_ENTIDADE = " & Numero_Sql(txt_Cliente.Text) & " OR " &
                                                 "NR_CPFCNPJ_SEM_FORMATO = '" & txt_Cliente.Text.Replace("'", "''") & "')" & Funcoes.Get_Filtro_Entidade_Filial(Me)

                    ' The condition above matches active customers either by code or by
                    ' unformatted CPF/CNPJ. Single quotes in the typed text are doubled, so the
                    ' value stays inside its string literal, and
                    ' Funcoes.Get_Filtro_Entidade_Filial appends a further condition built from
                    ' this form. Typing a document number finds the customer whose code or
                    ' unformatted document equals it.
                    Dim Str_Sql As String = "SELECT " &
                                                    "CD_ENTIDADE, " &
                                                    "DS_ENTIDADE, " &
                                                    "ISNULL(NR_IE,'') AS NR_IE, " &
                                                    "NR_CPFCNPJ, " &
                                                    "DS_OBS, " &
                                                    "DS_CIDADE, " &
                                                    "DS_UF, " &
                                                    "DS_CONTATO, " &
                                                    "CD_MOEDA " &
                                             "FROM DBO.SEL_CLIENTES WHERE " & Str_Condicao

                    ' Abrir_RecordSet receives the running method's name and the form's name along
                    ' with the query; Str_Sql is emptied right after the call.
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rs, Str_Sql) : Str_Sql = String.Empty

                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Nenhuma Entidade com este Código.")
                        ' Setting e.Cancel keeps the focus in txt_Cliente until the entry resolves
                        ' to a customer.
                        e.Cancel = True
                    Else

                        ' Only the first returned row is read. Overwriting the text with
                        ' CD_ENTIDADE turns a CPF/CNPJ match into the customer code, so the later
                        ' IsNumeric checks and every code-based call below receive the code rather
                        ' than the document number.
                        txt_Cliente.Text = .Fields("CD_ENTIDADE").Value
                        txt_Cliente_Digitado.Text = .Fields("DS_ENTIDADE").Value
                        ' NR_IE was already turned into an empty string by ISNULL in the query, so
                        ' a customer without a state registration shows a blank in that part of
                        ' the label.
                        lbl_Cliente.Text = .Fields("DS_ENTIDADE").Value & "  CNPJ: " & .Fields("NR_CPFCNPJ").Value & "  INSC. ESTADUAL: " & .Fields("NR_IE").Value & "  -  " & .Fields("DS_CIDADE").Value & "/" & .Fields("DS_UF").Value
                        ' DS_CONTATO may be NULL, so it is tested first and an empty contact is
                        ' written in that case.
                        If Not IsDBNull(.Fields("DS_CONTATO").Value) Then
                            txt_Contato.Text = .Fields("DS_CONTATO").Value
                        Else
                            txt_Contato.Text = ""
                        End If
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "")

                        If IsNumeric(txt_Cliente.Text) Then
                            ' The last-sale check runs only when
                            ' X_Bloquear_Lcto_Dias_Venda_Vencido is False, with
                            ' Nr_Dias_Verificar_Ultima_Venda as the day count.
                            If Not X_Bloquear_Lcto_Dias_Venda_Vencido Then

                                Verifica_Ultima_Venda_Entidade(Me, txt_Cliente.Text, Nr_Dias_Verificar_Ultima_Venda)

                            End If
                        End If

                        ' Get_Dados_Padrao_Cliente runs before the credit-limit text is appended,
                        ' so the limit is added to whatever lbl_Cliente holds once that call
                        ' returns.
                        Get_Dados_Padrao_Cliente()

                        lbl_Cliente.Text = lbl_Cliente.Text & Funcoes.Get_Limite_Credito_Extenso(txt_Cliente.Text)

                        If X_Exibir_Pendecia_Financeira Then

                            ' Pending receivables are searched only when
                            ' X_Exibir_Pendecia_Financeira is set. The filter restricts the rows
                            ' to this customer's titles with VL_SALDO > 0, and txt_FrPagto's text,
                            ' DT_VENCIMENTO and the receivables view name are passed with it.
                            Funcoes.Get_Pendencias_Cliente(txt_FrPagto.Text, "DT_VENCIMENTO", "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", txt_Cliente.Text, "CD_CLIENTE = " & Numero_Sql(txt_Cliente.Text) & " AND VL_SALDO > 0", True, True)

                        End If

                        ' Reading CD_MOEDA is what lets the currency block below load a currency
                        ' on this path; it has to happen before the recordset closes.
                        Cd_Moeda = .Fields("CD_MOEDA").Value
                    End If
                    ' The recordset is closed and released on both the found and the not-found
                    ' paths.
                    .Close()

                End With
                rs = Nothing

            ElseIf txt_Cliente.Text <> "" Then

                ' The search form opens with Variaveis.frm_Nome set to the form name plus
                ' "_Cliente". After Centra_Pesquisa returns, txt_Cliente is tested again, so the
                ' outcome depends on what the text holds at that moment.
                Variaveis.frm_Nome = Me.Name & "_Cliente"
                Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")

                ' A text that is still non-numeric means no customer was picked. The entry and
                ' name boxes are cleared and the error icon removed, and Cd_Moeda stays DBNull.
                If Not IsNumeric(txt_Cliente.Text) Then
                    txt_Cliente.Text = ""
                    txt_Cliente_Digitado.Text = ""
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "")
                Else
                    If IsNumeric(txt_Cliente.Text) Then
                        If Not X_Bloquear_Lcto_Dias_Venda_Vencido Then

                            Verifica_Ultima_Venda_Entidade(Me, txt_Cliente.Text, Nr_Dias_Verificar_Ultima_Venda)

                        End If
                    End If

                    Get_Dados_Padrao_Cliente()
                    lbl_Cliente.Text = lbl_Cliente.Text & Funcoes.Get_Limite_Credito_Extenso(txt_Cliente.Text)

                    ' No CD_MOEDA value has been read on this path, so a second query fetches only
                    ' the currency by code. When that code has no row, Cd_Moeda stays DBNull and
                    ' the currency fields are cleared.
                    Dim rsMoeda As New ADODB.Recordset
                    rsMoeda.ActiveConnection = ConexaoBd.CnBanco
                    rsMoeda.CursorLocation = CursorLocationEnum.adUseClient
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rsMoeda, "SELECT CD_MOEDA FROM DBO.SEL_CLIENTES WHERE CD_ENTIDADE = " & Numero_Sql(txt_Cliente.Text))
                    If rsMoeda.RecordCount > 0 Then Cd_Moeda = rsMoeda.Fields("CD_MOEDA").Value
                    rsMoeda.Close()
                    rsMoeda = Nothing

                    If X_Exibir_Pendecia_Financeira Then

                        Funcoes.Get_Pendencias_Cliente(txt_FrPagto.Text, "DT_VENCIMENTO", "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", txt_Cliente.Text, "CD_CLIENTE = " & Numero_Sql(txt_Cliente.Text) & " AND VL_SALDO > 0", True, True)

                    End If

                End If
            Else
                ' An empty entry clears the name and contact boxes and any error icon without
                ' cancelling validation.
                txt_Cliente_Digitado.Text = ""
                txt_Contato.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "")
            End If

            ' A currency loads only when the final text is a code and a currency was found.
            ' CarregarMoeda receives the code and Vl_Cotacao, and its result is kept in
            ' MoedaCliente; its code and singular description fill txt_Moeda and lbl_Moeda.
            If IsNumeric(txt_Cliente.Text) AndAlso Not IsDBNull(Cd_Moeda) Then
                MoedaCliente = prj_PDV.Financeiro.Moedas.Moeda.CarregarMoeda(Cd_Moeda, Vl_Cotacao)
                txt_Moeda.Text = MoedaCliente.Cd_Moeda
                lbl_Moeda.Text = MoedaCliente.Ds_Moeda_Singular
            Else
                txt_Moeda.Text = ""
                lbl_Moeda.Text = ""
            End If

        Catch Ex As Exception
            ' Any exception, including one thrown by Numero_Sql or a query, goes to Trata_Erros
            ' with the handler's name. The catch does not touch e.Cancel.
            Trata_Erros(Ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the customer search directly, then repeats the post-search steps of the validation's
    ''' search branch. It has no currency lookup and no clearing of a non-numeric result.
    ''' </summary>
    Private Sub btn_Cliente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cliente.Click

        Try

            Variaveis.frm_Nome = Me.Name & "_Cliente"
            Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")

            If IsNumeric(txt_Cliente.Text) Then

                If Not X_Bloquear_Lcto_Dias_Venda_Vencido Then

                    Verifica_Ultima_Venda_Entidade(Me, txt_Cliente.Text, Nr_Dias_Verificar_Ultima_Venda)

                End If

            End If

            ' Unlike the last-sale and pending checks, Get_Dados_Padrao_Cliente and the
            ' credit-limit append run even when the text is not numeric after the search.
            Get_Dados_Padrao_Cliente()
            lbl_Cliente.Text = lbl_Cliente.Text & Funcoes.Get_Limite_Credito_Extenso(txt_Cliente.Text)

            If IsNumeric(txt_Cliente.Text) Then

                If X_Exibir_Pendecia_Financeira Then

                    Funcoes.Get_Pendencias_Cliente(txt_FrPagto.Text, "DT_VENCIMENTO", "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", txt_Cliente.Text, "CD_CLIENTE = " & Numero_Sql(txt_Cliente.Text) & " AND VL_SALDO > 0", True, True)

                End If

            End If

        Catch Ex As Exception
            Trata_Erros(Ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a numeric SQL literal from user text. Decimal.Parse reads the text with the current
    ''' culture and any number style, and ToString with the invariant culture writes a dot as the
    ''' decimal separator and no group separators. Under a culture with comma decimals, "12,5"
    ''' becomes "12.5" and "1.234" becomes "1234". The result holds only digits, a dot and a sign.
    ''' Text that does not parse as a Decimal throws, and the caller's Try block hands that to
    ''' Trata_Erros.
    ''' </summary>
    Private Function Numero_Sql(ByVal Valor As String) As String
        Dim Numero As Decimal = Decimal.Parse(Valor, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.CurrentCulture)
        Return Numero.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

#End Region

#Region "Equipamento"
    ''' <summary>
    ''' ComFocus receives the field, its hint text and 0 here, while the wallet, payment form, brand
    ''' and model fields pass 1.
    ''' </summary>
    Private Sub txt_Equipamento_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Equipamento.GotFocus
        ComFocus(txt_Equipamento, "Código do Equipamento.", 0)
    End Sub

    Private Sub txt_Equipamento_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Equipamento.LostFocus
        SemFocus(txt_Equipamento, 1)
    End Sub

    Private Sub txt_Equipamento_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Equipamento.KeyPress
        ' The typed character's code passes through Funcoes.Numeros, and the code it returns
        ' replaces the keystroke. The wallet, payment form, brand and model fields use the same
        ' filter.
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Equipamento_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Equipamento.KeyDown
        Try
            ' The key held in Variaveis.Cd_Campo_Pesq calls the button handler directly, with the
            ' KeyEventArgs passed as its EventArgs, so the keyboard and the button open the same
            ' search.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                btn_Equipamento_Click(sender, e)
            End If
        Catch Ex As Exception
            Trata_Erros(Ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the wallet and payment form fields, an empty or non-numeric equipment code is
    ''' accepted: the label is cleared and no error is shown.
    ''' </summary>
    Private Sub txt_Equipamento_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Equipamento.Validating
        Try

            If txt_Equipamento.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Equipamento.Text) Then


                '---- MENSAGEM DE STATUS ----'
                frm_Principal.st_Status.Text = ("Aguarde... Pesquisando Equipamento.")
                Application.DoEvents()
                '----------------------------'

                Dim rs As New ADODB.Recordset
                Dim Str_Sql As String = ""
                With rs

                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' The material is matched by code alone, with no X_ATIVO condition, unlike the
                    ' wallet, payment form and brand lookups.
                    Str_Sql = "SELECT DS_MATERIAL FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = " & Numero_Sql(txt_Equipamento.Text)
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rs, Str_Sql) : Str_Sql = String.Empty

                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Equipamento, "Nenhum Registro com este Código.")
                        ' Keeps the focus in txt_Equipamento while the code has no matching
                        ' material.
                        e.Cancel = True
                    Else
                        lbl_Equipamento.Text = .Fields("DS_MATERIAL").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Equipamento, "")
                    End If
                    .Close()

                End With
                rs = Nothing

            Else
                lbl_Equipamento.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Equipamento, "")
            End If

        Catch Ex As Exception
            Trata_Erros(Ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Equipamento_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Equipamento.Click
        Try
            ' Here frm_Nome is the bare form name, while the other buttons in this form append a
            ' field suffix such as "_Carteira".
            Variaveis.frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqMateriais, "frm_Materiais")
        Catch Ex As Exception
            Trata_Erros(Ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Carteira"
    Private Sub txt_Carteira_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Carteira.GotFocus
        ComFocus(txt_Carteira, "Código da Carteira.", 1)
    End Sub

    Private Sub txt_Carteira_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Carteira.LostFocus
        SemFocus(txt_Carteira, 1)
    End Sub

    Private Sub txt_Carteira_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Carteira.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Carteira_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Carteira.KeyDown
        Try
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                btn_Carteira_Click(sender, e)
            End If
        Catch Ex As Exception
            Trata_Erros(Ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The wallet is required, but an empty or non-numeric entry only sets the error text. e.Cancel
    ''' is set only when a numeric code has no match, so those two cases do not hold the focus.
    ''' </summary>
    Private Sub txt_Carteira_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Carteira.Validating
        Try

            If txt_Carteira.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")
                Exit Sub
            End If

            If txt_Carteira.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Carteira.Text) Then


                '---- MENSAGEM DE STATUS ----'
                frm_Principal.st_Status.Text = ("Aguarde... Pesquisando Carteira.")
                Application.DoEvents()
                '----------------------------'

                Dim rs As New ADODB.Recordset
                Dim Str_Sql As String = ""
                With rs

                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' Only wallets with X_SOMENTE_VENDA = 1 and X_ATIVO = 1 are found. An existing
                    ' wallet that lacks either flag gets the same no-match error as an unknown
                    ' code.
                    Str_Sql = "SELECT DS_CARTEIRA FROM DBO.TBL_FINANCEIRO_CARTEIRA WHERE CD_CARTEIRA = " & Numero_Sql(txt_Carteira.Text) & " AND (X_SOMENTE_VENDA = 1) AND (X_ATIVO = 1)"
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rs, Str_Sql) : Str_Sql = String.Empty

                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Nenhuma Carteira com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Carteira.Text = .Fields("DS_CARTEIRA").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "")
                    End If
                    .Close()

                End With
                rs = Nothing
                ' Verificar_Itens_Autorizados_Carteira runs after every numeric lookup, including
                ' one that has just set e.Cancel because nothing matched.
                Verificar_Itens_Autorizados_Carteira()
            Else
                lbl_Carteira.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")
            End If

        Catch Ex As Exception
            Trata_Erros(Ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Carteira_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Carteira.Click
        Try
            Variaveis.frm_Nome = Me.Name & "_Carteira"
            ' Opens the shared search form with frm_Nome ending in "_Carteira" and the wallet
            ' screen's name as the second argument.
            Centra_Pesquisa(frm_PesqPadrao, "frm_Carteira")
        Catch Ex As Exception
            Trata_Erros(Ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Forma_Pagamento"
    Private Sub txt_FrPagto_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_FrPagto.GotFocus
        ComFocus(txt_FrPagto, "Código da Forma de Pagamento.", 1)
    End Sub

    Private Sub txt_FrPagto_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_FrPagto.LostFocus
        SemFocus(txt_FrPagto, 1)
    End Sub

    Private Sub txt_FrPagto_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_FrPagto.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_FrPagto_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_FrPagto.KeyDown
        Try
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                btn_FrPagto_Click(sender, e)
            End If
        Catch Ex As Exception
            Trata_Erros(Ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Mirrors the wallet validation: an empty or non-numeric entry sets the required-field error
    ''' without cancelling, and only a numeric code with no match holds the focus.
    ''' </summary>
    Private Sub txt_FrPagto_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_FrPagto.Validating
        Try

            If txt_FrPagto.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Código da Forma de Pagamento é Obrigatório.")
                Exit Sub
            End If


            If txt_FrPagto.Text = Variaveis.txt_DescCampo Then

                Exit Sub

            End If

            '-------------------> PESQUISAR Forma de Pagamento
            If IsNumeric(txt_FrPagto.Text) Then

                '---- MENSAGEM DE STATUS ----'
                frm_Principal.st_Status.Text = ("Aguarde... Pesquisando Forma de Pagamento.")
                Application.DoEvents()
                '----------------------------'

                Dim rs As New ADODB.Recordset
                Dim Str_Sql As String = ""
                With rs

                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' As with wallets, only payment forms with both X_SOMENTE_VENDA = 1 and
                    ' X_ATIVO = 1 are accepted.
                    Str_Sql = "SELECT DS_FORMA_PAGAMENTO FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = " & Numero_Sql(txt_FrPagto.Text) & " AND (X_SOMENTE_VENDA = 1) AND (X_ATIVO = 1)"
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rs, Str_Sql) : Str_Sql = String.Empty

                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Nenhuma Forma de Pagamento com este Código")
                        e.Cancel = True
                    Else
                        lbl_FrPagto.Text = .Fields("DS_FORMA_PAGAMENTO").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "")
                    End If
                    .Close()

                End With
                rs = Nothing
                ' Verificar_Itens_Autorizados_Fr_Pgto runs after every numeric lookup, whether or
                ' not a payment form was found.
                Verificar_Itens_Autorizados_Fr_Pgto()
            Else
                lbl_FrPagto.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Código da Forma de Pagamento é Obrigatório.")
            End If

        Catch Ex As Exception
            Trata_Erros(Ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_FrPagto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_FrPagto.Click
        Try

            Variaveis.frm_Nome = Me.Name & "_FrPagto"
            ' Uses the same shared search form as the wallet, with the suffix "_FrPagto" and the
            ' payment form screen's name.
            Centra_Pesquisa(frm_PesqPadrao, "frm_Forma_Pagamento")

        Catch Ex As Exception
            Trata_Erros(Ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Marca"
    Private Sub txt_Marca_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Marca.GotFocus
        ComFocus(txt_Marca, "Código da Marca.", 1)
    End Sub

    Private Sub txt_Marca_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Marca.LostFocus
        SemFocus(txt_Marca, 1)
    End Sub

    Private Sub txt_Marca_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Marca.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Marca_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Marca.KeyDown
        Try
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                btn_Marca_Click(sender, e)
            End If
        Catch Ex As Exception
            Trata_Erros(Ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' A brand code must match an active brand (X_ATIVO = 1). An empty or non-numeric entry is
    ''' accepted; it only clears the label and the error icon.
    ''' </summary>
    Private Sub txt_Marca_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Marca.Validating
        Try

            If txt_Marca.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Marca.Text) Then

                '---- MENSAGEM DE STATUS ----'
                frm_Principal.st_Status.Text = ("Aguarde... Pesquisando Marca.")
                Application.DoEvents()
                '----------------------------'

                Dim rs As New ADODB.Recordset
                Dim Str_Sql As String = ""
                With rs

                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Str_Sql = "SELECT DS_MARCA FROM DBO.TBL_MATERIAIS_MARCA WHERE CD_MARCA = " & Numero_Sql(txt_Marca.Text) & " AND (X_ATIVO = 1)"
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rs, Str_Sql) : Str_Sql = String.Empty

                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Marca, "Nenhum Registro com este Código")
                        ' Keeps the focus in txt_Marca while the code has no active brand.
                        e.Cancel = True
                    Else
                        lbl_Marca.Text = .Fields("DS_MARCA").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Marca, "")
                    End If
                    .Close()

                End With
                rs = Nothing
            Else
                lbl_Marca.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Marca, "")
            End If

        Catch Ex As Exception
            Trata_Erros(Ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Marca_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Marca.Click
        Try
            Variaveis.frm_Nome = Me.Name & "_Marca"
            ' Opens the shared search form with the suffix "_Marca" and the brand screen's name.
            Centra_Pesquisa(frm_PesqPadrao, "frm_Materiais_Marca")
        Catch Ex As Exception
            Trata_Erros(Ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Modelo"
    Private Sub txt_Modelo_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Modelo.GotFocus
        ComFocus(txt_Modelo, "Código do Modelo.", 1)
    End Sub

    Private Sub txt_Modelo_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Modelo.LostFocus
        SemFocus(txt_Modelo, 1)
    End Sub

    Private Sub txt_Modelo_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Modelo.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Modelo_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Modelo.KeyDown
        Try
            ' As in the other fields, the search key runs btn_Modelo_Click directly.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                btn_Modelo_Click(sender, e)
            End If
        Catch Ex As Exception
            Trata_Erros(Ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#End Region

End Class

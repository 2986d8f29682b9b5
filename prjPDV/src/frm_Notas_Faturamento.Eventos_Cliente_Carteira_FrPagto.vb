' Looks up and shows the names behind the codes typed into this form's client, transportador,
' carteira, forma de pagamento and filial fields. Each field follows the same pattern: GotFocus
' and LostFocus call ComFocus and SemFocus, KeyPress passes every key through Numeros, and the
' Cd_Campo_Pesq key runs the field's button handler, which opens a search form through
' Centra_Pesquisa after setting Variaveis.frm_Nome. Validating queries the database through ADODB
' and fills the matching label, and it sets e.Cancel only when a numeric code finds no row. The
' carteira and forma de pagamento handlers stop unless txt_Cliente already holds a numeric code,
' so the client must be filled in first.
Imports Microsoft.VisualBasic
Imports System
Imports System.Math
Imports System.Reflection.MethodBase
Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports MRG.Controls.UI

Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resolves txt_Cliente to one active client. Empty text only shows a message and does not
    ''' cancel, so focus can still leave the field. A numeric value is looked up directly. Any other
    ''' text opens the client search and then re-checks the box.
    ''' </summary>
    Private Sub txt_Cliente_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Cliente.Validating
        Try
            Dim sSql As String
            Dim Rst As New ADODB.Recordset
            Dim Filtro As String = String.Empty

            ' Empty text sets the required-field message but leaves e.Cancel alone.
            If txt_Cliente.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
            ElseIf txt_Cliente.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            ElseIf IsNumeric(txt_Cliente.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Cliente."
                ' Lets the status bar text repaint before the query, which blocks the UI thread.
                Application.DoEvents()

                ' The typed value matches either the entity code or the unformatted CPF/CNPJ
                ' column. For example, typing 123 finds entity 123 or a row whose
                ' NR_CPFCNPJ_SEM_FORMATO is '123'. The clause returned by
                ' Get_Filtro_Entidade_Filial is appended after the closing parenthesis, so it is
                ' ANDed with the whole condition.
                Filtro = "(X_CLIENTE = 1) AND (X_ATIVO = 1) AND (CD_ENTIDADE = " & txt_Cliente.Text & " OR NR_CPFCNPJ_SEM_FORMATO = '" & txt_Cliente.Text & "')" & Get_Filtro_Entidade_Filial(Me)

                ' When a seller user is logged in (code above zero), the clause from
                ' Verifica_Vendedores_Entidade is appended as well.
                If Variaveis.Codigo_Usuario_Vendedor > 0 Then
                    Filtro = Filtro & Verifica_Vendedores_Entidade()
                End If

                With Rst
                    .ActiveConnection = CnBanco
                    ' A client-side cursor makes RecordCount return the real row count, which the
                    ' zero-row test below depends on. An ADO server-side cursor can report -1
                    ' instead.
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                sSql = "SELECT CD_ENTIDADE, DS_ENTIDADE, ISNULL(NR_IE,'') AS NR_IE, NR_CPFCNPJ, DS_OBS, DS_CIDADE, DS_UF FROM DBO.SEL_CLIENTES WHERE " & Filtro

                Call Abrir_RecordSet(GetCurrentMethod.Name, Name, Rst, sSql)
                sSql = String.Empty

                ' Only a numeric value that matches no row blocks leaving the field.
                If Rst.RecordCount = 0 Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Nenhum Registro com este Código")
                    e.Cancel = True
                Else
                    ' The text box is overwritten with CD_ENTIDADE from the first row, so a
                    ' CPF/CNPJ typed by the user becomes the entity code that every later call
                    ' receives.
                    txt_Cliente.Text = Rst.Fields("CD_ENTIDADE").Value
                    ' The label is rebuilt from scratch here and the credit-limit text is appended
                    ' on the next line, so repeated validations do not pile up text.
                    lbl_Cliente.Text = Rst.Fields("DS_ENTIDADE").Value & "  CNPJ: " & Rst.Fields("NR_CPFCNPJ").Value & "  INSC. ESTADUAL: " & Rst.Fields("NR_IE").Value & "  -  " & Rst.Fields("DS_CIDADE").Value & "/" & Rst.Fields("DS_UF").Value
                    lbl_Cliente.Text = lbl_Cliente.Text & Get_Limite_Credito_Extenso(txt_Cliente.Text)

                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "")

                    ' The last-sale check runs only while X_Bloquear_Lcto_Dias_Venda_Vencido is
                    ' False. It receives the resolved entity code and
                    ' Nr_Dias_Verificar_Ultima_Venda.
                    If Not X_Bloquear_Lcto_Dias_Venda_Vencido Then
                        Call Verifica_Ultima_Venda_Entidade(Me, txt_Cliente.Text, Nr_Dias_Verificar_Ultima_Venda)
                    End If

                    ' Called after txt_Cliente already holds the resolved code.
                    Get_Dados_Padrao_Cliente()

                End If

                ' The recordset is closed only on this path. An exception thrown earlier goes
                ' straight to Trata_Erros.
                Rst.Close()
                Rst = Nothing
            Else
                ' Non-numeric text opens the client search form. Afterwards txt_Cliente is tested
                ' again, and only a numeric value there continues.
                If txt_Cliente.Text <> "" Then
                    Variaveis.frm_Nome = Name & "_Cliente"
                    Call Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")
                    ' If the box is still not numeric after the search, both the code and the
                    ' label are cleared and the required-field message is set, without cancelling.
                    If IsNumeric(txt_Cliente.Text) = False Then
                        txt_Cliente.Text = ""
                        lbl_Cliente.Text = ""
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
                        Exit Sub
                    Else
                        If Not X_Bloquear_Lcto_Dias_Venda_Vencido Then
                            Call Verifica_Ultima_Venda_Entidade(Me, txt_Cliente.Text, Nr_Dias_Verificar_Ultima_Venda)
                        End If

                        Get_Dados_Padrao_Cliente()

                        ' Unlike the numeric path, the label is not rebuilt here. The credit-limit
                        ' text is appended to whatever lbl_Cliente already holds.
                        lbl_Cliente.Text = lbl_Cliente.Text & Get_Limite_Credito_Extenso(txt_Cliente.Text)
                    End If
                Else
                    lbl_Cliente.Text = ""
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
                End If
            End If
        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the client search and, if txt_Cliente is numeric afterwards, runs the same follow-ups
    ''' as validation. It also loads open receivables when X_Exibir_Pendecia_Financeira is set.
    ''' </summary>
    Private Sub btn_Cliente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cliente.Click
        Try
            Variaveis.frm_Nome = Name & "_Cliente"
            ' Sets frm_Chamou in addition to frm_Nome, which the Validating path does not do
            ' before its own search.
            Variaveis.frm_Chamou = Name & "_Cliente"
            Call Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")
            If IsNumeric(txt_Cliente.Text) Then

                If Not X_Bloquear_Lcto_Dias_Venda_Vencido Then
                    Call Verifica_Ultima_Venda_Entidade(Me, txt_Cliente.Text, Nr_Dias_Verificar_Ultima_Venda)
                End If

                Get_Dados_Padrao_Cliente()

                ' Appends to the current label text, so pressing the button again for the same
                ' client adds the credit-limit text a second time unless something else resets
                ' lbl_Cliente.
                lbl_Cliente.Text = lbl_Cliente.Text & Get_Limite_Credito_Extenso(txt_Cliente.Text)

                If X_Exibir_Pendecia_Financeira Then
                    ' Only titles with a positive balance for this client are requested, ordered
                    ' by DT_VENCIMENTO. The forma de pagamento code currently in txt_FrPagto is
                    ' passed as the first argument.
                    Call Get_Pendencias_Cliente(txt_FrPagto.Text, "DT_VENCIMENTO", "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", txt_Cliente.Text, "CD_CLIENTE = " & txt_Cliente.Text & " AND VL_SALDO > 0", True, True)
                End If

            End If
        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Transportador_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Transportador.GotFocus
        Call ComFocus(txt_Transportador, "Código do Transportador.", 1)
    End Sub

    Private Sub txt_Transportador_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Transportador.LostFocus
        Call SemFocus(txt_Transportador, 1)
    End Sub

    Private Sub txt_Transportador_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Transportador.KeyPress
        ' The key's character code goes through Numeros and the returned code replaces the key, so
        ' Numeros decides which characters reach the box.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))  'Apenas Numeros
    End Sub

    Private Sub txt_Transportador_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Transportador.KeyDown
        Try
            ' The search key calls the button handler directly, and the KeyEventArgs is passed
            ' where EventArgs is expected.
            If e.KeyCode = Cd_Campo_Pesq Then
                ' ***** Botão Pesquisar Objeto
                btn_Transportador_Click(sender, e)
            End If
        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The transportador field is optional: empty or non-numeric text falls to the last branch,
    ''' which clears the label and passes an empty message to Provider_Erro instead of a
    ''' required-field message.
    ''' </summary>
    Private Sub txt_Transportador_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Transportador.Validating
        Try
            Dim sSql As String
            Dim Rst As New ADODB.Recordset
            Dim Filtro As String = String.Empty

            If txt_Transportador.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            ElseIf IsNumeric(txt_Transportador.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Transportador."
                Application.DoEvents()

                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' Only entities flagged X_Transportador = 1 match, restricted further by the same
                ' branch clause used for clients. The full SELECT is built in Filtro and copied to
                ' sSql.
                Filtro = "SELECT CD_ENTIDADE, DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Transportador.Text & " AND X_Transportador = 1" & Get_Filtro_Entidade_Filial(Me)

                sSql = Filtro
                Call Abrir_RecordSet(GetCurrentMethod.Name, Name, Rst, sSql)
                sSql = String.Empty

                ' A numeric code with no matching transportador cancels validation and keeps focus
                ' in the box.
                If Rst.RecordCount = 0 Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador, "Nenhum Transportador com este Código")
                    e.Cancel = True
                Else
                    lbl_Transportador.Text = Rst.Fields("DS_ENTIDADE").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador, "")
                End If

                Rst.Close()
                Rst = Nothing
            Else
                lbl_Transportador.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador, "")
            End If
        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Transportador_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Transportador.Click
        Try
            Variaveis.frm_Nome = Name & "_Transportador"
            ' Only frm_Nome is set before the search. No label refresh follows here, unlike the
            ' carteira and forma de pagamento buttons.
            Call Centra_Pesquisa(frm_PesqEntidades, "frm_Transportador")
        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Carteira_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Carteira.GotFocus
        Call ComFocus(txt_Carteira, "Código da Carteira.", 1)
    End Sub

    Private Sub txt_Carteira_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Carteira.LostFocus
        Call SemFocus(txt_Carteira, 1)
    End Sub

    Private Sub txt_Carteira_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Carteira.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))  'Apenas Numeros
    End Sub

    Private Sub txt_Carteira_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Carteira.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                ' ***** Botão Pesquisar Objeto
                btn_Carteira_Click(sender, e)
            End If
        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Resolves txt_Carteira only when a numeric client code is already present, because the
    ''' authorization check below needs it.
    ''' </summary>
    Private Sub txt_Carteira_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Carteira.Validating
        Try
            Dim Rst As New ADODB.Recordset
            Dim sSql As String

            ' Without a numeric client the carteira text is wiped and the message is set on
            ' txt_Cliente, not on txt_Carteira, and no cancel is raised.
            If Not IsNumeric(txt_Cliente.Text) Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
                txt_Carteira.Text = ""
                Exit Sub
            ElseIf txt_Carteira.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")
                lbl_Carteira.Text = ""
                Exit Sub
            ElseIf txt_Carteira.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            ElseIf IsNumeric(txt_Carteira.Text) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Carteira."
                Application.DoEvents()

                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' Only active carteiras flagged X_SOMENTE_VENDA = 1 are accepted.
                sSql = "SELECT DS_CARTEIRA FROM DBO.TBL_FINANCEIRO_CARTEIRA WHERE CD_CARTEIRA = " & txt_Carteira.Text & " AND (X_SOMENTE_VENDA = 1) AND (X_ATIVO = 1)"

                Call Abrir_RecordSet(GetCurrentMethod.Name, Name, Rst, sSql)
                sSql = String.Empty

                If Rst.RecordCount = 0 Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Nenhuma Carteira com este Código.")
                    e.Cancel = True
                Else
                    lbl_Carteira.Text = Rst.Fields("DS_CARTEIRA").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "")

                    ' The description just read is passed to Get_Carteira_Autorizada together with
                    ' the text box and client code. Its return value replaces the label, so the
                    ' label may differ from DS_CARTEIRA.
                    lbl_Carteira.Text = Get_Carteira_Autorizada(txt_Carteira, lbl_Carteira.Text, txt_Cliente.Text)
                End If

                Rst.Close()
                Rst = Nothing

                ' Runs after every numeric lookup, whether the carteira was found or not, and
                ' after the recordset is closed.
                Call Verificar_Itens_Autorizados_Carteira()
            Else
                lbl_Carteira.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")
            End If
        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Blocks the search until a numeric client exists, then recomputes the label through
    ''' Get_Carteira_Autorizada using whatever the search left in txt_Carteira and lbl_Carteira.
    ''' </summary>
    Private Sub btn_Carteira_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Carteira.Click
        Try

            If Not IsNumeric(txt_Cliente.Text) Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
                Exit Sub
            End If

            Variaveis.frm_Nome = Name & "_Carteira"
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Carteira")

            ' Runs even if the search was dismissed, so the authorization check is applied to the
            ' previous values in that case.
            lbl_Carteira.Text = Get_Carteira_Autorizada(txt_Carteira, lbl_Carteira.Text, txt_Cliente.Text)

        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_FrPagto_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_FrPagto.GotFocus
        Call ComFocus(txt_FrPagto, "Código da Forma de Pagamento.", 1)
    End Sub

    Private Sub txt_FrPagto_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_FrPagto.LostFocus
        Call SemFocus(txt_FrPagto, 1)
    End Sub

    Private Sub txt_FrPagto_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_FrPagto.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))  'Apenas Numeros
    End Sub

    Private Sub txt_FrPagto_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_FrPagto.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                ' ***** Botão Pesquisar Objeto
                btn_FrPagto_Click(sender, e)
            End If
        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the carteira validation for the forma de pagamento: a numeric client is required
    ''' first, empty text sets a message without cancelling, and an unknown numeric code cancels.
    ''' </summary>
    Private Sub txt_FrPagto_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_FrPagto.Validating
        Try
            Dim Rst As New ADODB.Recordset
            Dim sSql As String

            ' Without a numeric client the forma de pagamento text is cleared and the message is
            ' set on txt_Cliente.
            If Not IsNumeric(txt_Cliente.Text) Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
                txt_FrPagto.Text = ""
                Exit Sub
            ElseIf txt_FrPagto.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Código da Forma de Pagamento é Obrigatório.")
                lbl_FrPagto.Text = ""
                Exit Sub
            ElseIf txt_FrPagto.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            ElseIf IsNumeric(txt_FrPagto.Text) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Forma de Pagamento."
                Application.DoEvents()

                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' Only active formas de pagamento flagged X_SOMENTE_VENDA = 1 are accepted.
                sSql = "SELECT DS_FORMA_PAGAMENTO FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = " & txt_FrPagto.Text & " AND (X_SOMENTE_VENDA = 1) AND (X_ATIVO = 1)"

                Call Abrir_RecordSet(GetCurrentMethod.Name, Name, Rst, sSql)
                sSql = String.Empty

                If Rst.RecordCount = 0 Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Nenhuma Forma de Pagamento com este Código")
                    e.Cancel = True
                Else
                    lbl_FrPagto.Text = Rst.Fields("DS_FORMA_PAGAMENTO").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "")

                    ' The label is replaced by the result of Get_Forma_Pagamento_Autorizada, which
                    ' receives the text box, the description and the client code.
                    lbl_FrPagto.Text = Get_Forma_Pagamento_Autorizada(txt_FrPagto, lbl_FrPagto.Text, txt_Cliente.Text)

                End If

                Rst.Close()
                Rst = Nothing

                ' Called for every numeric lookup, including one that found no row, once the
                ' recordset is closed.
                Call Verificar_Itens_Autorizados_Fr_Pgto()
            Else
                lbl_FrPagto.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Código da Forma de Pagamento é Obrigatório.")
            End If
        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Requires a numeric client, opens the forma de pagamento search and then recomputes the label
    ''' through the authorization helper.
    ''' </summary>
    Private Sub btn_FrPagto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_FrPagto.Click
        Try

            If Not IsNumeric(txt_Cliente.Text) Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
                Exit Sub
            End If

            Variaveis.frm_Nome = Name & "_FrPagto"
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Forma_Pagamento")

            lbl_FrPagto.Text = Get_Forma_Pagamento_Autorizada(txt_FrPagto, lbl_FrPagto.Text, txt_Cliente.Text)

        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub ed_Filial_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ed_Filial.GotFocus
        Call ComFocus(ed_Filial, "Código da Filial.", 1)
    End Sub

    Private Sub ed_Filial_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ed_Filial.LostFocus
        Call SemFocus(ed_Filial, 1)
    End Sub

    Private Sub ed_Filial_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ed_Filial.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))  'Apenas Numeros
    End Sub

    Private Sub ed_Filial_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ed_Filial.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                ' ***** Botão Pesquisar Objeto
                btn_Filial_Click(sender, e)
            End If
        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Resolves ed_Filial against the branches of the current company. Empty or non-numeric text
    ''' only sets a message, while an unknown numeric code cancels.
    ''' </summary>
    Private Sub ed_Filial_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ed_Filial.Validating
        Try
            Dim sSql As String
            Dim Rst As New ADODB.Recordset
            ' An empty filial shows the required-field message but does not cancel, so focus can
            ' still move on.
            If ed_Filial.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "Código da Filial é Obrigatório.")
            ElseIf ed_Filial.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            ElseIf IsNumeric(ed_Filial.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Filial."
                Application.DoEvents()
                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With
                ' The lookup is limited to Codigo_Empresa. Unlike the entity lookups, no branch
                ' clause from Get_Filtro_Entidade_Filial is appended.
                sSql = "SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & ed_Filial.Text & " AND CD_EMPRESA = " & Codigo_Empresa
                Call Abrir_RecordSet(GetCurrentMethod.Name, Name, Rst, sSql)
                sSql = String.Empty
                ' Zero rows cancels validation. Otherwise the branch name fills lbl_Filial and an
                ' empty message is passed to Provider_Erro.
                If Rst.RecordCount = 0 Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "Nenhuma Filial com este Código")
                    e.Cancel = True
                Else
                    lbl_Filial.Text = Rst.Fields("DS_FILIAL").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "")
                End If
                Rst.Close()
                Rst = Nothing
            Else
                lbl_Filial.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "Código da Filial é Obrigatório.")
            End If
        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

' Looks up and validates the codes typed into this form's header fields (entity, carrier, wallet,
' payment form and branch) and wires focus and key handlers for them and for the document number
' and issue date. Each Validating handler follows the same path. It shows a wait message on
' frm_Principal's status bar and opens an ADO recordset on the shared CnBanco connection through
' Abrir_RecordSet. It then either fills the matching description label or sets an error on
' frm_Principal.ErrorProvider and cancels. Wallet and payment form depend on a numeric entity code
' being present first, and payment form also needs a numeric document type. Search buttons set the
' shared frm_Nome before opening a lookup form with Centra_Pesquisa.
Imports System.ComponentModel
Imports ADODB

Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Accepts either an entity code or an unformatted CPF/CNPJ typed as digits and turns it into
    ''' the entity code. On success it also loads the client's default data. Focus is held in the
    ''' field only when a numeric value matches no row.
    ''' </summary>
    Private Sub txt_Entidade_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Entidade.Validating

        Try

            ' When the text equals Variaveis.txt_DescCampo, validation ends here: no query runs,
            ' and the label and error are left untouched.
            If txt_Entidade.Text = Variaveis.txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Entidade.Text) = True Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Entidade."
                ' Lets the status bar repaint before the blocking query runs, so the wait message
                ' is actually visible.
                Application.DoEvents()

                Dim rsConsulta As New Recordset
                Dim sSql As String

                With rsConsulta
                    .ActiveConnection = CnBanco
                    ' A client-side cursor is needed for RecordCount to return the real row count
                    ' checked below; a server-side forward-only cursor reports -1 instead.
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' The same text is tried both as CD_ENTIDADE and as NR_CPFCNPJ_SEM_FORMATO.
                    ' For example, typing 12345678000199 matches a row by document number, while
                    ' typing 57 matches entity code 57. Get_Filtro_Entidade_Filial(Me) appends a
                    ' further condition to the WHERE clause.
                    sSql = "SELECT CD_ENTIDADE, DS_ENTIDADE, DS_CIDADE, DS_UF, ISNULL(NR_IE,'') AS NR_IE, NR_CPFCNPJ " & _
                           "FROM DBO.SEL_ENTIDADES " & _
                           "WHERE (CD_ENTIDADE = " & txt_Entidade.Text & " OR NR_CPFCNPJ_SEM_FORMATO = '" & txt_Entidade.Text & "')" & _
                           Get_Filtro_Entidade_Filial(Me)

                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rsConsulta, sSql)
                    sSql = String.Empty

                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Nenhum Registro com este Código")
                        ' Cancelling Validating keeps focus in txt_Entidade, so the user can't
                        ' move on with a code that matched nothing.
                        e.Cancel = True
                    Else
                        ' Overwrites the typed value with the row's code, so a field matched by
                        ' CPF/CNPJ ends up holding the entity code that later handlers read.
                        txt_Entidade.Text = CStr(.Fields("CD_ENTIDADE").Value)
                        lbl_Entidade.Text = CStr(.Fields("DS_ENTIDADE").Value & "  CNPJ: " & .Fields("NR_CPFCNPJ").Value & "  INSC. ESTADUAL: " & .Fields("NR_IE").Value & "  -  " & .Fields("DS_CIDADE").Value & "/" & .Fields("DS_UF").Value)
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "")
                        ' Runs only after a match, so the client defaults are always loaded for
                        ' the code now in txt_Entidade.
                        Get_Dados_Padrao_Cliente()
                    End If

                    .Close()
                    rsConsulta = Nothing
                End With

            Else

                If txt_Entidade.Text <> "" Then

                    ' frm_Nome combines this form's name with the field suffix and is set before
                    ' the search form opens. The Transportador and Carteira paths set their own
                    ' suffix.
                    frm_Nome = Me.Name & "_Entidade"

                    ' Non-numeric, non-empty text opens the entity search instead of querying. The
                    ' field is re-read afterwards to see whether a code was filled in.
                    Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")

                    If IsNumeric(txt_Entidade.Text) = False Then
                        ' Still non-numeric after the search, so the field and label are cleared.
                        ' Validation is not cancelled, so focus may leave with the field empty and
                        ' only the error icon showing.
                        txt_Entidade.Text = ""
                        lbl_Entidade.Text = ""
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Código da Entidade é Obrigatório.")
                    Else 'Pesquisou e Achou
                        Get_Dados_Padrao_Cliente()
                    End If
                Else
                    ' An empty entity field shows the required error without cancelling, so focus
                    ' can still move elsewhere.
                    lbl_Entidade.Text = ""
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Código da Entidade é Obrigatório.")
                End If
            End If

         Catch ex As Exception

            ' Any exception is reported through Trata_Erros with the handler name appended.
            ' e.Cancel stays False, so focus leaves the field after an error.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

         End Try
    End Sub

    ''' <summary>
    ''' Opens the entity search directly. Unlike the Validating path, lbl_Entidade is not refilled
    ''' here; only the client defaults are reloaded, and only when a numeric code is present
    ''' afterwards.
    ''' </summary>
    Private Sub btn_Entidade_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Entidade.Click

        Try

            frm_Nome = Me.Name & "_Entidade"

            Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")

            If IsNumeric(txt_Entidade.Text) = True Then Get_Dados_Padrao_Cliente()

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''''''' TRANSPORTADOR '''''''''''''''''''''''''''''''''
    Private Sub txt_Transportador_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Transportador.GotFocus
        ComFocus(txt_Transportador, "Código do Transportador.", 1)
    End Sub

    Private Sub txt_Transportador_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Transportador.LostFocus
        SemFocus(txt_Transportador, 1)
    End Sub

    Private Sub txt_Transportador_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Transportador.KeyPress
        ' The typed character is replaced by whatever Numeros returns for its character code, so
        ' the filtering of each keystroke depends entirely on that function.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Transportador_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Transportador.KeyDown

        Try
            ' Pressing the key held in Cd_Campo_Pesq opens the carrier search, the same as
            ' clicking its button.
            If e.KeyCode = Cd_Campo_Pesq Then btn_Transportador_Click(sender, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' The carrier is optional. Any non-numeric text, including empty, clears the label and error
    ''' without a query. Focus is held only when a numeric code finds no carrier.
    ''' </summary>
    Private Sub txt_Transportador_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Transportador.Validating

        Try

            ' Same early exit as for the entity: text equal to txt_DescCampo skips validation
            ' entirely.
            If txt_Transportador.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Transportador.Text) = True Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Transportador."
                Application.DoEvents()

                Dim rsConsulta As New Recordset
                Dim sSql As String

                With rsConsulta
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' The carrier must be a row of TBL_ENTIDADES with X_Transportador = 1, subject
                    ' to the same branch filter used for entities. Unlike the entity lookup, it
                    ' matches only by code.
                    sSql = "SELECT CD_ENTIDADE, DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Transportador.Text & " AND X_Transportador = 1" & Get_Filtro_Entidade_Filial(Me)
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rsConsulta, sSql)
                    sSql = String.Empty

                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador, "Nenhum Transportador com este Código")
                        e.Cancel = True
                    Else
                        lbl_Transportador.Text = CStr(.Fields("DS_ENTIDADE").Value)
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador, "")
                    End If

                    .Close()
                    rsConsulta = Nothing
                End With

            Else
                lbl_Transportador.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador, "")
            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub btn_Transportador_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Transportador.Click

        Try
            ' The "_Transportador" suffix and the "frm_Transportador" argument differ from the
            ' entity search, although both open frm_PesqEntidades.
            frm_Nome = Me.Name & "_Transportador"
            Centra_Pesquisa(frm_PesqEntidades, "frm_Transportador")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''''''' CARTEIRA '''''''''''''''''''''''''''''''''
    Private Sub txt_Carteira_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Carteira.GotFocus
        ComFocus(txt_Carteira, "Código da Carteira.", 1)
    End Sub

    Private Sub txt_Carteira_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Carteira.LostFocus
        SemFocus(txt_Carteira, 1)
    End Sub

    Private Sub txt_Carteira_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Carteira.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Carteira_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Carteira.KeyDown

        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Carteira_Click(sender, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' The order of checks matters. Without a numeric entity, the wallet is wiped and nothing else
    ''' runs. An empty wallet only shows an error, and the txt_DescCampo test comes after the empty
    ''' test.
    ''' </summary>
    Private Sub txt_Carteira_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Carteira.Validating

        Try

            ' A missing entity clears the wallet instead of cancelling, so a wallet can't stay
            ' filled without an entity.
            If IsNumeric(txt_Entidade.Text) = False Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Código da Entidade é Obrigatório.")
                txt_Carteira.Text = ""
                Exit Sub
            End If

            ' An empty wallet gets the required error without e.Cancel, so focus is not trapped in
            ' the field.
            If txt_Carteira.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")
                Exit Sub
            End If

            If txt_Carteira.Text = txt_DescCampo Then Exit Sub


            If IsNumeric(txt_Carteira.Text) = True Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Carteira."
                Application.DoEvents()

                Dim rsConsulta As New Recordset
                Dim sSql As String

                With rsConsulta
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' lbl_Operacao decides which flag the wallet must carry. "ENTRADA" requires
                    ' X_SOMENTE_COMPRA = 1, and any other text requires X_SOMENTE_VENDA = 1. Both
                    ' require X_ATIVO = 1.
                    If lbl_Operacao.Text = "ENTRADA" Then
                        sSql = "SELECT DS_CARTEIRA FROM DBO.TBL_FINANCEIRO_CARTEIRA WHERE CD_CARTEIRA = " & txt_Carteira.Text & " AND (X_SOMENTE_COMPRA = 1) AND (X_ATIVO = 1)"
                    Else
                        sSql = "SELECT DS_CARTEIRA FROM DBO.TBL_FINANCEIRO_CARTEIRA WHERE CD_CARTEIRA = " & txt_Carteira.Text & " AND (X_SOMENTE_VENDA = 1) AND (X_ATIVO = 1)"
                    End If

                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rsConsulta, sSql)
                    sSql = String.Empty

                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Nenhuma Carteira com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Carteira.Text = CStr(.Fields("DS_CARTEIRA").Value)
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "")
                        ' The label is filled from the query first because its text is passed into
                        ' Get_Carteira_Autorizada along with the entity code. The label ends up
                        ' with whatever that call returns.
                        lbl_Carteira.Text = Get_Carteira_Autorizada(txt_Carteira, lbl_Carteira.Text, txt_Entidade.Text)
                    End If

                    .Close()
                    rsConsulta = Nothing
                End With

            Else
                lbl_Carteira.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")
            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Refuses to open the wallet search until the entity is numeric, because the result is
    ''' immediately checked against that entity by Get_Carteira_Autorizada.
    ''' </summary>
    Private Sub btn_Carteira_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Carteira.Click

        Try

            If IsNumeric(txt_Entidade.Text) = False Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Código do Cliente é Obrigatório.")
                Exit Sub
            End If

            frm_Nome = Me.Name & "_Carteira"

            Centra_Pesquisa(frm_PesqPadrao, "frm_Carteira")

            ' Runs after the search returns, using whatever txt_Carteira and lbl_Carteira hold at
            ' that moment.
            lbl_Carteira.Text = Get_Carteira_Autorizada(txt_Carteira, lbl_Carteira.Text, txt_Entidade.Text)

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''''''''''''''''''''''''''''''''''''''' FORMA DE PAGAMENTO '''''''''''''''''''''''''''''''''
    Private Sub txt_FrPagto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_FrPagto.GotFocus
        ComFocus(txt_FrPagto, "Código da Forma de Pagamento.", 1)
    End Sub

    Private Sub txt_FrPagto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_FrPagto.LostFocus
        SemFocus(txt_FrPagto, 1)
    End Sub

    Private Sub txt_FrPagto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_FrPagto.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Same gate order as the wallet, plus one more requirement: a numeric txt_TipoDoc. When the
    ''' document type is missing, the error goes on txt_TipoDoc and the payment form is left as
    ''' typed.
    ''' </summary>
    Private Sub txt_FrPagto_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_FrPagto.Validating

        Try

            If IsNumeric(txt_Entidade.Text) = False Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Código da Entidade é Obrigatório.")
                txt_FrPagto.Text = ""
                Exit Sub
            End If

            If txt_FrPagto.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Código da Forma de Pagamento é Obrigatório.")
                Exit Sub
            End If

            If txt_FrPagto.Text = txt_DescCampo Then Exit Sub

            ' This check comes after the empty and txt_DescCampo tests, so an empty payment form
            ' reports its own error before the document type is examined.
            If IsNumeric(txt_TipoDoc.Text) = False Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_TipoDoc, "Código do Tipo de Documento é Obrigatório.")
                Exit Sub
            End If

            If IsNumeric(txt_FrPagto.Text) = True Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Forma de Pagamento."
                Application.DoEvents()

                Dim rsConsulta As New Recordset
                Dim sSql As String

                With rsConsulta
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' The same "ENTRADA" rule as the wallet picks the purchase-only or sale-only
                    ' flag, and the payment form must also be active.
                    If lbl_Operacao.Text = "ENTRADA" Then
                        sSql = "SELECT DS_FORMA_PAGAMENTO FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = " & txt_FrPagto.Text & " AND (X_SOMENTE_COMPRA = 1) AND (X_ATIVO = 1)"
                    Else
                        sSql = "SELECT DS_FORMA_PAGAMENTO FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = " & txt_FrPagto.Text & " AND (X_SOMENTE_VENDA = 1) AND (X_ATIVO = 1)"
                    End If

                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rsConsulta, sSql)
                    sSql = String.Empty

                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Nenhuma Forma de Pagamento com este Código")
                        e.Cancel = True
                    Else
                        lbl_FrPagto.Text = CStr(.Fields("DS_FORMA_PAGAMENTO").Value)
                        Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "")
                        ' As with the wallet, the queried description is passed into
                        ' Get_Forma_Pagamento_Autorizada with the entity code, and the label shows
                        ' its return value.
                        lbl_FrPagto.Text = Get_Forma_Pagamento_Autorizada(txt_FrPagto, lbl_FrPagto.Text, txt_Entidade.Text)
                    End If

                    .Close()
                    rsConsulta = Nothing
                End With

            Else
                lbl_FrPagto.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Código da Forma de Pagamento é Obrigatório.")
            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Both the entity and the document type must be numeric before the payment form search opens.
    ''' Each failure puts the error on the missing field and stops.
    ''' </summary>
    Private Sub btn_FrPagto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_FrPagto.Click

        Try

            If IsNumeric(txt_Entidade.Text) = False Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Código da Entidade é Obrigatório.")
                Exit Sub
            End If

            If IsNumeric(txt_TipoDoc.Text) = False Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_TipoDoc, "Código do Tipo de Documento é Obrigatório.")
                Exit Sub
            End If

            frm_Nome = Me.Name & "_FrPagto"

            Centra_Pesquisa(frm_PesqPadrao, "frm_Forma_Pagamento")

            lbl_FrPagto.Text = Get_Forma_Pagamento_Autorizada(txt_FrPagto, lbl_FrPagto.Text, txt_Entidade.Text)

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''''''' FILIAL '''''''''''''''''''''''''''''''''
    Private Sub ed_Filial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ed_Filial.GotFocus
        Try
            ComFocus(ed_Filial, "Código da Filial.", 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub ed_Filial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ed_Filial.LostFocus
        Try
            SemFocus(ed_Filial, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub ed_Filial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ed_Filial.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' The branch code is required. An empty or non-numeric value shows an error without
    ''' cancelling, and only a numeric code with no row holds focus.
    ''' </summary>
    Private Sub ed_Filial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ed_Filial.Validating

        Try

            If ed_Filial.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "Código da Filial é Obrigatório.")
                Exit Sub
            End If

            If ed_Filial.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(ed_Filial.Text) = True Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Filial."
                Application.DoEvents()

                Dim rsConsulta As New Recordset
                Dim sSql As String

                With rsConsulta
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' Branches are matched within the current company, Variaveis.Codigo_Empresa,
                    ' so the same CD_FILIAL under another company is rejected.
                    sSql = "SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & ed_Filial.Text & " AND CD_EMPRESA = " & Variaveis.Codigo_Empresa

                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rsConsulta, sSql)
                    sSql = String.Empty

                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "Nenhuma Filial com este Código")
                        e.Cancel = True
                    Else
                        lbl_Filial.Text = CStr(.Fields("DS_FILIAL").Value)
                        Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "")
                    End If

                    .Close()
                    rsConsulta = Nothing
                End With

            Else
                lbl_Filial.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "Código da Filial é Obrigatório.")
            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    '''''''''''''''''''''''''''''''''''''''' DOCUMENTO '''''''''''''''''''''''''''''''''''
    Private Sub txt_Documento_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ed_Documento.GotFocus
        Try
            ' ComFocus is passed 0 here and for the issue date, while the code fields pass 1.
            ' SemFocus is passed 1 for every field.
            ComFocus(ed_Documento, "Número do Documento fiscal.", 0)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Documento_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ed_Documento.LostFocus
        Try
            SemFocus(ed_Documento, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Documento_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ed_Documento.KeyPress
        ' The document number filters keystrokes with Letras, which takes and returns the
        ' character itself rather than its integer code as Numeros does.
        e.KeyChar = Letras(e.KeyChar)
    End Sub


    ''''''''''''''''''''''''''''''''''''''' DATA EMISSÃO '''''''''''''''''''''''''''''''''''
    Private Sub txt_DtEmissao_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtEmissao.GotFocus
        ComFocus(txt_DtEmissao, "Data de Emissão.", 0)
    End Sub

    Private Sub txt_DtEmissao_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtEmissao.LostFocus
        SemFocus(txt_DtEmissao, 1)
    End Sub

    Private Sub txt_DtEmissao_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtEmissao.KeyPress
        ' The issue date uses the same Numeros keystroke filter as the code fields and has no
        ' Validating handler in this class.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

End Class

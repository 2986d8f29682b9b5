' Checks the lookup codes typed on the customer form for salesperson, payment method, wallet,
' price table and carrier against the database, shows the matching description in the paired
' label, and offers two batch actions over every entity with X_CLIENTE = 1. The payment method,
' wallet, price table and carrier boxes share one path: KeyPress filters keys through Numeros, and
' a KeyDown equal to Cd_Campo_Pesq runs the box's search button. That button sets the shared
' frm_Nome and opens a search form through Centra_Pesquisa. Validating then queries the code and
' either fills the label or flags the box on frm_Principal.ErrorProvider and cancels the focus
' change. The salesperson box has only the Validating and button steps, and the number box only
' checks for blank text. The handlers with a Try block use CnBanco and the status bar of
' frm_Principal, and they pass any exception to Trata_Erros with the current method name.
Partial Public Class frm_Clientes
    Inherits System.Windows.Forms.Form

#Region "Declaração de Variáveis"

#End Region

#Region "Controles"
#End Region

#Region "Código"

#Region "Vendedor"

    ''' <summary>
    ''' Runs when focus leaves the salesperson box. A code with a matching row writes its name to
    ''' lbl_Vendedor. A code with no match sets e.Cancel, which keeps focus in the box until the
    ''' user enters a valid code or non-numeric text.
    ''' </summary>
    Private Sub txt_Vendedor_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Vendedor.Validating
        Try
            ' When the box text equals txt_DescCampo, the check ends here, and both the label and
            ' the error state stay as they were.
            If txt_Vendedor.Text = txt_DescCampo Then Exit Sub

            ' The code is joined into the WHERE clause without quotes, so only text that passes
            ' IsNumeric reaches the query. Empty or other text is not treated as an error: the
            ' Else branch clears the label and the error.
            If IsNumeric(txt_Vendedor.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Vendedor."
                ' DoEvents lets the status bar repaint with the waiting message before the query
                ' blocks the UI thread.
                Application.DoEvents()
                Dim Rst As New ADODB.Recordset
                Dim sSql As String
                With Rst
                    .ActiveConnection = CnBanco
                    ' A client-side cursor makes ADO report a real RecordCount, and the zero-row
                    ' test below depends on it.
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' The salesperson must have X_VENDEDOR = 1 and be open to the current branch.
                    ' DS_FILIAIS_ACESSO must be NULL, equal Codigo_Filial, or be a
                    ' semicolon-separated list that contains it. With Codigo_Filial = 2, "1;2"
                    ' and "2;3" match through ';1;2;' and ';2;3;' LIKE '%;2;%'. The result of
                    ' Get_Filtro_Entidade_Filial is appended directly after the closing
                    ' parenthesis, so it must be empty or start with a space and a connector such
                    ' as AND.
                    sSql = "SELECT CD_ENTIDADE, DS_ENTIDADE FROM DBO.TBL_ENTIDADES" &
                           " WHERE CD_ENTIDADE = " & txt_Vendedor.Text &
                           " AND X_VENDEDOR = 1 AND (DS_FILIAIS_ACESSO IS NULL OR DS_FILIAIS_ACESSO = '" &
                           Codigo_Filial &
                           "' OR ';' + DS_FILIAIS_ACESSO + ';' LIKE '%;" &
                           Codigo_Filial & ";%')" & Get_Filtro_Entidade_Filial(Me)

                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst, sSql)
                    sSql = String.Empty
                    ' No row means the code does not exist, is not a salesperson, or is not open
                    ' to this branch. The error is shown and e.Cancel = True stops the focus
                    ' change.
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Nenhum Vendedor com este Código.")
                        e.Cancel = True
                    Else
                        ' The description comes from the current row, which is the first row the
                        ' query returned.
                        lbl_Vendedor.Text = .Fields("DS_ENTIDADE").Value
                        ' Passing an empty message resets the error state left by an earlier
                        ' failed attempt on this box.
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "")
                    End If
                    ' The recordset is closed on both branches before the reference is dropped.
                    .Close()
                    Rst = Nothing
                End With
            Else
                lbl_Vendedor.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "")
            End If

        Catch x As Exception
            ' When an exception reaches here, e.Cancel is still False, so focus is allowed to
            ' leave the box even though no lookup finished.
            Trata_Erros(x.Message & vbNewLine &
                        "Natureza do Evento: " &
                        System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sets frm_Nome before opening the search, so it already holds the new value when
    ''' Centra_Pesquisa runs. For example, with Me.Name equal to "frm_Clientes", frm_Nome becomes
    ''' "frm_Clientes_Vendedor". The entity search form receives "frm_Vendedor".
    ''' </summary>
    Private Sub btn_Vendedor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Vendedor.Click
        Try
            frm_Nome = Me.Name & "_Vendedor"
            Centra_Pesquisa(frm_PesqEntidades, "frm_Vendedor")

        Catch x As Exception
            Trata_Erros(x.Message & vbNewLine &
                        "Natureza do Evento: " &
                        System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region


#Region "Forma de Pagamento"
    ''' <summary>
    ''' ComFocus receives the hint text for this box, and the LostFocus handler below calls SemFocus
    ''' with the same second argument, 1.
    ''' </summary>
    Private Sub txt_Forma_Pagamento_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Forma_Pagamento.GotFocus
        ComFocus(txt_Forma_Pagamento, "Código da Forma de Pagamento.", 1)
    End Sub

    Private Sub txt_Forma_Pagamento_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Forma_Pagamento.LostFocus
        SemFocus(txt_Forma_Pagamento, 1)
    End Sub

    ''' <summary>
    ''' Pressing the key held in Cd_Campo_Pesq opens the search as if the button had been clicked.
    ''' The KeyEventArgs is passed on as the button's EventArgs.
    ''' </summary>
    Private Sub txt_Forma_Pagamento_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Forma_Pagamento.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Forma_Pagamento_Click(sender, e)
        Catch x As Exception
            Trata_Erros(x.Message & vbNewLine &
                        "Natureza do Evento: " &
                        System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Forma_Pagamento_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Forma_Pagamento.KeyPress
        ' The typed character's code goes through Numeros, and the returned code replaces the
        ' character. Which keys reach the box is decided only by Numeros. This handler has no Try
        ' block, so a failure in the conversion is not sent to Trata_Erros.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Works the same way as the salesperson check: non-numeric text clears the label and the
    ''' error, and an unknown code keeps focus in the box.
    ''' </summary>
    Private Sub txt_Forma_Pagamento_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Forma_Pagamento.Validating
        Try
            If txt_Forma_Pagamento.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Forma_Pagamento.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Forma de Pagamento."
                Application.DoEvents()
                Dim Rst As New ADODB.Recordset
                Dim sSql As String
                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' Only active payment methods (X_ATIVO = 1) match. An inactive code is
                    ' rejected with the same message as a code that does not exist.
                    sSql = "SELECT DS_FORMA_PAGAMENTO" &
                           " FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO" &
                           " WHERE" &
                           " CD_FORMA_PAGAMENTO = " & txt_Forma_Pagamento.Text & " AND (X_ATIVO = 1)"

                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst, sSql)
                    sSql = String.Empty
                    ' Zero rows flags the box and cancels the focus change. Any other count fills
                    ' lbl_Forma_Pagamento from the first row.
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Forma_Pagamento, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Forma_Pagamento.Text = .Fields("DS_FORMA_PAGAMENTO").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Forma_Pagamento, "")
                    End If
                    .Close()
                    Rst = Nothing
                End With
            Else
                lbl_Forma_Pagamento.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Forma_Pagamento, "")
            End If

        Catch x As Exception
            Trata_Erros(x.Message & vbNewLine &
                        "Natureza do Evento: " &
                        System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Forma_Pagamento_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Forma_Pagamento.Click
        Try
            ' frm_PesqPadrao is also opened by the wallet button. The two calls differ only in the
            ' frm_Nome suffix ("_FrPagto" here) and in the second argument passed to
            ' Centra_Pesquisa.
            frm_Nome = Me.Name & "_FrPagto"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Forma_Pagamento")

        Catch x As Exception
            Trata_Erros(x.Message & vbNewLine &
                        "Natureza do Evento: " &
                        System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Carteira"
    Private Sub txt_Carteira_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Carteira.GotFocus
        ComFocus(txt_Carteira, "Código da Carteira.", 1)
    End Sub

    Private Sub txt_Carteira_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Carteira.LostFocus
        SemFocus(txt_Carteira, 1)
    End Sub

    Private Sub txt_Carteira_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Carteira.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Carteira_Click(sender, e)
        Catch x As Exception
            Trata_Erros(x.Message & vbNewLine &
                        "Natureza do Evento: " &
                        System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same Numeros filter as the payment method box.
    ''' </summary>
    Private Sub txt_Carteira_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Carteira.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Checks the wallet code in the same way as the payment method code: an unknown code keeps
    ''' focus, and non-numeric text clears the label.
    ''' </summary>
    Private Sub txt_Carteira_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Carteira.Validating
        Try
            If txt_Carteira.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Carteira.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Carteira."
                Application.DoEvents()
                Dim Rst As New ADODB.Recordset
                Dim sSql As String
                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' As with payment methods, only wallets with X_ATIVO = 1 are accepted.
                    sSql = "SELECT DS_CARTEIRA" &
                           " FROM DBO.TBL_FINANCEIRO_CARTEIRA" &
                           " WHERE" &
                           " CD_CARTEIRA = " & txt_Carteira.Text & " AND (X_ATIVO = 1)"

                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst, sSql)
                    sSql = String.Empty
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Carteira.Text = .Fields("DS_CARTEIRA").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "")
                    End If
                    .Close()
                    Rst = Nothing
                End With
            Else
                lbl_Carteira.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "")
            End If

        Catch x As Exception
            Trata_Erros(x.Message & vbNewLine &
                        "Natureza do Evento: " &
                        System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Carteira_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Carteira.Click
        Try
            frm_Nome = Me.Name & "_Carteira"
            ' Opens the same shared frm_PesqPadrao as the payment method button, this time with
            ' the "_Carteira" suffix and "frm_Carteira".
            Centra_Pesquisa(frm_PesqPadrao, "frm_Carteira")

        Catch x As Exception
            Trata_Erros(x.Message & vbNewLine &
                        "Natureza do Evento: " &
                        System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Tabela de Preço"
    Private Sub txt_Tabela_Preco_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Tabela_Preco.GotFocus
        ComFocus(txt_Tabela_Preco, "Código da Tabela de Preços.", 1)
    End Sub

    Private Sub txt_Tabela_Preco_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Tabela_Preco.LostFocus
        SemFocus(txt_Tabela_Preco, 1)
    End Sub

    Private Sub txt_Tabela_Preco_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Tabela_Preco.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Tabela_Preco_Click(sender, e)
        Catch x As Exception
            Trata_Erros(x.Message & vbNewLine &
                        "Natureza do Evento: " &
                        System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Tabela_Preco_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Tabela_Preco.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Checks the price table code. A numeric code with no row keeps focus in the box, and
    ''' non-numeric text clears lbl_Tabela_Preco.
    ''' </summary>
    Private Sub txt_Tabela_Preco_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Tabela_Preco.Validating
        Try
            If txt_Tabela_Preco.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Tabela_Preco.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Tabela de Preço."
                Application.DoEvents()
                Dim Rst As New ADODB.Recordset
                Dim sSql As String
                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' This query has no X_ATIVO condition, so any existing price table code is
                    ' accepted.
                    sSql = "SELECT DS_TABELA_PRECO" &
                           " FROM DBO.TBL_TABELA_PRECOS" &
                           " WHERE" &
                           " CD_TABELA_PRECO = " & txt_Tabela_Preco.Text

                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst, sSql)
                    sSql = String.Empty
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Tabela_Preco, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Tabela_Preco.Text = .Fields("DS_TABELA_PRECO").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Tabela_Preco, "")
                    End If
                    .Close()
                    Rst = Nothing
                End With
            Else
                lbl_Tabela_Preco.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Tabela_Preco, "")
            End If

        Catch x As Exception
            Trata_Erros(x.Message & vbNewLine &
                        "Natureza do Evento: " &
                        System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Tabela_Preco_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Tabela_Preco.Click
        Try
            ' Unlike the other search buttons, frm_Nome gets the bare form name with no suffix,
            ' and Centra_Pesquisa receives an empty second argument for frm_PesqTabela_Preco.
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqTabela_Preco, "")

        Catch x As Exception
            Trata_Erros(x.Message & vbNewLine &
                        "Natureza do Evento: " &
                        System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Transportador"
    Private Sub txt_Transportador_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Transportador.GotFocus
        ComFocus(txt_Transportador, "Código do Transportador.", 1)
    End Sub

    Private Sub txt_Transportador_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Transportador.LostFocus
        SemFocus(txt_Transportador, 1)
    End Sub

    Private Sub txt_Transportador_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Transportador.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Transportador_Click(sender, e)
        Catch x As Exception
            Trata_Erros(x.Message & vbNewLine &
                        "Natureza do Evento: " &
                        System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Transportador_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Transportador.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Checks the carrier code. It follows the same accept, reject and clear rules as the other
    ''' lookup boxes.
    ''' </summary>
    Private Sub txt_Transportador_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Transportador.Validating
        Try
            If txt_Transportador.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Transportador.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Transportador."
                Application.DoEvents()
                Dim Rst As New ADODB.Recordset
                Dim sSql As String
                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' A match needs X_TRANSPORTADOR = 1 plus whatever Get_Filtro_Entidade_Filial
                    ' appends. The DS_FILIAIS_ACESSO branch test used for salespeople is not
                    ' applied here.
                    sSql = "SELECT CD_ENTIDADE, DS_ENTIDADE FROM DBO.TBL_ENTIDADES" &
                           " WHERE CD_ENTIDADE = " & txt_Transportador.Text & " AND X_TRANSPORTADOR = 1" &
                           Get_Filtro_Entidade_Filial(Me)

                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst, sSql)
                    sSql = String.Empty
                    ' An unknown code, or one that is not a carrier, shows the generic message and
                    ' keeps focus in the box.
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Transportador.Text = .Fields("DS_ENTIDADE").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador, "")
                    End If
                    .Close()
                    Rst = Nothing
                End With
            Else
                lbl_Transportador.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador, "")
            End If

        Catch x As Exception
            Trata_Erros(x.Message & vbNewLine &
                        "Natureza do Evento: " &
                        System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Transportador_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Transportador.Click
        Try
            ' Carriers are searched in the same frm_PesqEntidades form as salespeople, told apart
            ' by the "_Transportador" suffix and by "frm_Transportador".
            frm_Nome = Me.Name & "_Transportador"
            Centra_Pesquisa(frm_PesqEntidades, "frm_Transportador")

        Catch x As Exception
            Trata_Erros(x.Message & vbNewLine &
                        "Natureza do Evento: " &
                        System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Número"
    ''' <summary>
    ''' Blank or whitespace-only text shows an error, but e.Cancel is never set. Focus can still
    ''' leave the box, and the error icon stays until a later pass finds text.
    ''' </summary>
    Private Sub txt_Numero_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Numero.Validating
        Try
            If Trim(txt_Numero.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Numero, "O Número não pode ficar em branco.")
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_Numero, "")
            End If

        Catch x As Exception
            Trata_Erros(x.Message & vbNewLine &
                        "Natureza do Evento: " &
                        System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Geração de Contas"
    ''' <summary>
    ''' Runs Funcoes.Gera_Conta_CTB_Clientes once for each entity marked X_CLIENTE = 1, after the
    ''' user confirms.
    ''' </summary>
    Private Sub btn_Gerar_Contas_Clientes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Gerar_Contas_Clientes.Click
        Try
            ' DefaultButton2 makes No the default answer, so pressing Enter on the prompt does not
            ' start the generation.
            If MsgBox("Confirma Geração de Contas Contábeis : ", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = vbNo Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Gerando Contas."
            Application.DoEvents()
            Dim Rst As New ADODB.Recordset
            Dim sSql As String
            With Rst
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' The query has no branch or other filter: every client row is processed.
                sSql = "SELECT CD_ENTIDADE, NR_CPFCNPJ, DS_ENTIDADE" &
                       " FROM DBO.TBL_ENTIDADES" &
                       " WHERE X_CLIENTE = 1"

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst, sSql)
                sSql = String.Empty
                ' An empty result skips the loop and goes straight to closing the recordset and
                ' resetting the status.
                If .RecordCount > 0 Then
                    While Not .EOF
                        ' Each row passes its CPF/CNPJ and name, with the fixed arguments False
                        ' and "". An exception in any call ends the loop at that row, and the rows
                        ' before it are already processed.
                        Call Funcoes.Gera_Conta_CTB_Clientes(.Fields("NR_CPFCNPJ").Value, .Fields("DS_ENTIDADE").Value, False, "")
                        .MoveNext()
                    End While
                End If
                .Close()
                Rst = Nothing
            End With
            ' The status returns to "Pronto." only on this success path. When an exception occurs,
            ' the waiting message stays on the status bar.
            frm_Principal.st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch x As Exception
            Trata_Erros(x.Message & vbNewLine &
                        "Natureza do Evento: " &
                        System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Utilitários"
    ''' <summary>
    ''' Rst is declared outside the Try block so that the Catch block can still reach it and close
    ''' it.
    ''' </summary>
    Private Sub btn_Mascara_IE_Click(sender As Object, e As EventArgs) Handles btn_Mascara_IE.Click
        Dim Rst As New ADODB.Recordset
        Try
            ' As with account generation, No is the default answer, so Enter does not start the
            ' update.
            If MsgBox("Confirma Atualização de IE ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = vbNo Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Formatando Mascaras."
            Application.DoEvents()
            Dim sSql As String
            With Rst
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' Joins each client to its city to get the UF, which is passed to Mascara_IE
                ' together with the IE number. Because of the inner join, a client without a
                ' matching city row is never reached.
                sSql = "SELECT dbo.TBL_ENTIDADES.CD_ENTIDADE, dbo.TBL_ENTIDADES.NR_IE, dbo.TBL_ENDERECO_CIDADES.DS_UF," &
                       " dbo.TBL_ENTIDADES.X_CLIENTE" &
                       " FROM dbo.TBL_ENTIDADES INNER JOIN dbo.TBL_ENDERECO_CIDADES" &
                       " ON dbo.TBL_ENTIDADES.CD_CIDADE = dbo.TBL_ENDERECO_CIDADES.CD_CIDADE" &
                       " WHERE(dbo.TBL_ENTIDADES.X_CLIENTE = 1)"

                ' Opened directly instead of through Abrir_RecordSet, with a dynamic cursor and
                ' optimistic locking, so the rows can be edited and written back with Update.
                .Open(sSql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                sSql = String.Empty
                If .RecordCount > 0 Then
                    While Not .EOF
                        ' A row is left unchanged when its IE is "ISENTO", NULL or blank after
                        ' trimming, or when its city has a blank UF. Mascara_IE receives the UF together
                        ' with the number.
                        If Trim(Convert.ToString(.Fields("NR_IE").Value)) <> "ISENTO" And Trim(Convert.ToString(.Fields("NR_IE").Value)) <> "" And Trim(Convert.ToString(.Fields("DS_UF").Value)) <> "" Then
                            ' Update writes each reformatted row as soon as it is changed. An
                            ' exception partway through leaves the earlier rows already saved with
                            ' the new format.
                            .Fields("NR_IE").Value = Mascara_IE(.Fields("DS_UF").Value, .Fields("NR_IE").Value)
                            .Update()
                        End If
                        .MoveNext()
                    End While
                End If

                .Close()
                Rst = Nothing
            End With

            ' The success message appears only when the loop finishes without an exception,
            ' including when no rows were changed.
            MsgBox("ATUALIZAÇÃO REALIZADA COM SUCESSO!", MsgBoxStyle.Information, My.Application.Info.Title)
            frm_Principal.st_Status.Text = "Pronto."
        Catch x As Exception
            Trata_Erros(x.Message & vbNewLine &
                        "Natureza do Evento: " &
                        System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
            ' On failure the recordset may still be open at the row that failed, so it is closed
            ' here if its State is still adStateOpen.
            If Rst IsNot Nothing AndAlso Rst.State = ADODB.ObjectStateEnum.adStateOpen Then Rst.Close()
        End Try
    End Sub
#End Region

#Region "CEP de Cobrança"
    ''' <summary>
    ''' Shows the hint for the billing CEP box. No validation for this box is handled in this file.
    ''' </summary>
    Private Sub txt_CEP_Cobranca_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_CEP_Cobranca.GotFocus
        ComFocus(txt_CEP_Cobranca, "Número do CEP para Cobrança.", 1)
    End Sub
#End Region

#End Region
End Class

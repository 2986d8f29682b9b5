''' <summary>
''' Searches current accounts in the SEL_FINANCEIRO_CONTA_CORRENTE view and hands the chosen one
''' back to whichever form opened this one. On Load, Alinha_Header counts the user's rows in
''' TBL_USUARIOS_ACESSOS_CONTA_CORRENTE and stores a 0/1 flag. Shown then applies the default field
''' and method. Pesquisar builds a WHERE clause from that flag, the caller name in frm_Chamou, the
''' chosen field and the typed text, then binds the result to the grid and navigator. Selecionar
''' writes the current row into the caller's controls according to frm_Chamou, sets
''' Codigo_Pesquisado and SelecionouRegistroPesquisa, and closes the form. Closing clears the shared
''' frm_Nome and frm_Chamou.
''' </summary>
Public Class frm_PesqFinanceiro_Conta_Corrente

    ''' <summary>
    ''' Set during Load by Alinha_Header: 1 when the current user has at least one row in
    ''' TBL_USUARIOS_ACESSOS_CONTA_CORRENTE, otherwise 0. Pesquisar reads it to choose between
    ''' branch-based and per-user filtering, so it must be set before any search runs.
    ''' </summary>
    Dim Usa_Controle_Conta_Corrente As Byte

#Region "Controles Locais"
    ''' <summary>
    ''' Takes the navigator image list and each button image from frm_Principal's shared list by
    ''' fixed index; called from Shown. Errors here show a plain message box instead of going
    ''' through Trata_Erros.
    ''' </summary>
    Private Sub Carrega_Imagens()

        Try

            ' Configuração dos Botões da Barra de Menu.
            Nav_Bar.ImageList = frm_Principal.img_Menus
            btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_MultiSelecao.Image = frm_Principal.img_Menus.Images(11)
            btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Sub
    ''' <summary>
    ''' Builds the filter as one string of ANDed conditions, runs it against the view and binds the
    ''' resulting table to both the grid and the navigator, reporting when nothing matches.
    ''' </summary>
    Private Sub Pesquisar()

        Try

            ' Guarda o nome do form chamador.
            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            ' Declara as variáveis locais.
            Dim Produto As String
            Dim SQL_Complemento As String
            Dim Sql As String
            Dim dts_Pesquisa As New DataSet
            Dim bds_Pesquisa As New BindingSource
            Dim Numero As Long


            ' Limpa os caracteres inválidos.
            txt_Texto.Text = Replace(txt_Texto.Text, "'", "")

            ' A False result from Get_Texto_Pesquisa ends the search before any SQL is built.
            If Not Get_Texto_Pesquisa(txt_Texto, False) Then
                Exit Sub
            End If

            ' Inicializa as variáveis.
            SQL_Complemento = "(CD_CONTA_CORRENTE > 0)"

            ' When the caller is the user-access screen, the list is limited strictly to the
            ' current branch and company, ignoring both per-user grants and the all-branches flag.
            If frm_Chamou <> "frm_Usuarios_Acessos" Then

                ' Flag 0: AND binds tighter than OR, so this reads (current branch AND current
                ' company) OR X_EXIBIR_TODAS_FILIAIS = 1.
                If Usa_Controle_Conta_Corrente = 0 Then
                    SQL_Complemento = SQL_Complemento & " AND (CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa & " OR X_EXIBIR_TODAS_FILIAIS = 1)"
                Else
                    ' Flag 1: accounts granted to this user in the access table, plus accounts of
                    ' the current branch and company that also carry X_EXIBIR_TODAS_FILIAIS = 1.
                    SQL_Complemento = SQL_Complemento & " AND ((CD_CONTA_CORRENTE IN (SELECT CD_CONTA_CORRENTE FROM DBO.TBL_USUARIOS_ACESSOS_CONTA_CORRENTE WHERE CD_CODUSUARIO = " & Codigo_Usuario & ")) OR (CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa & " AND X_EXIBIR_TODAS_FILIAIS = 1))"
                End If
            Else
                SQL_Complemento = SQL_Complemento & " AND (CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa & ")"
            End If

            ' Caller-specific limits. The settlement screen hides customer-advance accounts unless
            ' X_Permitir_Baixar_Adto is set, and the TEF advance screen shows only those accounts.
            Select Case frm_Chamou
                Case "frm_Financeiro_Baixa_Titulos"
                    If Not X_Permitir_Baixar_Adto Then SQL_Complemento = SQL_Complemento & " AND (X_CONTA_ADIANTAMENTO_CLIENTE = 0)"

                Case "frm_Adiantamento_TEF"
                    SQL_Complemento = SQL_Complemento & " AND (X_CONTA_ADIANTAMENTO_CLIENTE = 1)"

            End Select

            If Trim(txt_Texto.Text) <> "" Then

                ' When the text is not an integer, TryParse leaves Numero at 0. For example, "12a"
                ' in the code field gives CD_CONTA_CORRENTE =0, which the base condition turns
                ' into an empty result.
                Long.TryParse(txt_Texto.Text, Numero)

                ' Indexes must follow the combo order: 0 code, 1 name, 2 agency, 3 account, 4 CPF.
                ' Any other index adds no field filter.
                Select Case cmb_Campos.SelectedIndex

                    Case 0 ' Código
                        SQL_Complemento = SQL_Complemento + " AND (CD_CONTA_CORRENTE =" + CStr(Numero) + ")"

                    Case 1 ' Nome
                        ' Method index 0 matches names starting with the text (text%); any other
                        ' index matches names containing it (%text%).
                        If cmb_Metodo.SelectedIndex = 0 Then ' Iniciando Com
                            SQL_Complemento = SQL_Complemento + " AND (DS_CONTA_CORRENTE Like '" + txt_Texto.Text + "%')"
                        Else ' Contendo
                            SQL_Complemento = SQL_Complemento + " AND (DS_CONTA_CORRENTE Like '%" + txt_Texto.Text + "%')"
                        End If

                    Case 2 ' agência
                        SQL_Complemento = SQL_Complemento + " AND (NR_AGENCIA = " + CStr(Numero) + ")"

                    Case 3 ' Conta
                        SQL_Complemento = SQL_Complemento + " AND (NR_CONTACORRENTE =" + CStr(Numero) + ")"

                    Case 4 ' CPF
                        ' Verifica_CPF rewrites txt_Texto into the masked form, so the comparison
                        ' below uses text such as 123.456.789-01 rather than the digits the user
                        ' typed.
                        If Not Verifica_CPF() Then
                            Exit Sub
                        End If

                        SQL_Complemento = SQL_Complemento + " AND (NR_CPFCNPJ = '" + txt_Texto.Text + "')"

                End Select

            End If

            ' With the contains method, the clause built so far is passed to Monta_Filtro_Like,
            ' and whatever it returns replaces the clause for every field.
            If cmb_Metodo.SelectedIndex = 1 Then
                SQL_Complemento = Monta_Filtro_Like(SQL_Complemento, txt_Texto)
            End If

            ' Selecionar reads the CD_CONTA_CORRENTE and DS_CONTA_CORRENTE cells by name, so those
            ' columns must stay in this list. Results come ordered by branch.
            Sql = "SELECT CD_ENTIDADE, NR_CPFCNPJ, CD_CONTA_CORRENTE, CD_FILIAL, DS_CONTA_CORRENTE, NR_AGENCIA, NR_CONTACORRENTE, DS_FILIAL " &
                  "FROM DBO.SEL_FINANCEIRO_CONTA_CORRENTE " &
                  "WHERE (" & SQL_Complemento & ") " &
                  "ORDER BY CD_FILIAL"

            ' The status text and the loading indicator frame the query, and "Pronto." is set only
            ' after binding finishes.
            sta_Info.Text = "Aguarde... Pesquisando Dados."

            Loading_Inicia()

            ' Fills a table named SEL_FINANCEIRO_CONTA_CORRENTE. The DataMember line below looks
            ' that table up by the same name, so the two names must agree.
            Set_Data_Pesquisa(Sql, dts_Pesquisa, "SEL_FINANCEIRO_CONTA_CORRENTE", 0)
            bds_Pesquisa.DataSource = dts_Pesquisa
            bds_Pesquisa.DataMember = dts_Pesquisa.Tables("SEL_FINANCEIRO_CONTA_CORRENTE").TableName

            ' The navigator and the grid share one BindingSource, so moving in either one keeps
            ' the current row in step with the other.
            Nav_Bar.BindingSource = bds_Pesquisa

            dgv_Pesquisa.DataSource = bds_Pesquisa

            ' The row count is checked after binding. Zero rows shows a message, and otherwise the
            ' grid takes focus so Enter can select a row at once.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." + vbCr + "Verifique seus Critérios de Pesquisa.", vbInformation + vbOKOnly, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If

            Loading_Fim()

            SQL_Complemento = String.Empty
            Produto = String.Empty

            sta_Info.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Strips dots, slashes and hyphens, requires exactly 11 characters, then validates the text
    ''' with CPF_VALIDO. On the wrong length it shows a message and falls through, returning the
    ''' Boolean default False. Only a valid CPF returns True.
    ''' </summary>
    Private Function Verifica_CPF() As Boolean

        Try

            txt_Texto.Text = Replace(txt_Texto.Text, ".", "")
            txt_Texto.Text = Replace(txt_Texto.Text, "/", "")
            txt_Texto.Text = Replace(txt_Texto.Text, "-", "")

            If Len(txt_Texto.Text) <> 11 Then
                MsgBox("Informe um CPF Válido..", vbCritical + vbOKOnly, My.Application.Info.Title)
            Else

                If Len(txt_Texto.Text) = 11 Then

                    If CPF_VALIDO(txt_Texto.Text) Then

                        ' Mid is 1-based and takes characters 1-3, 4-6, 7-9 and 10-11, so
                        ' 12345678901 becomes 123.456.789-01.
                        txt_Texto.Text = Mid(txt_Texto.Text, 1, 3) & "." & Mid(txt_Texto.Text, 4, 3) & "." & Mid(txt_Texto.Text, 7, 3) & "-" & Mid(txt_Texto.Text, 10, 2)

                        Return True
                    Else

                        MsgBox("O Número " & txt_Texto.Text & " é um CPF Informado é Inválido.", vbCritical + vbOKOnly, My.Application.Info.Title)
                        Return False

                    End If

                End If

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Function
    ''' <summary>
    ''' When the grid has rows, sets the status text and closes the form without writing anything
    ''' back to a caller.
    ''' </summary>
    Private Sub Multi_Selecao()

        Try


            If dgv_Pesquisa.RowCount > 0 Then
                sta_Info.Text = "Aguarde... Selecionando Dados."


                Select Case frm_Chamou
                    Case ""

                End Select

                Me.Close()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Requires at least one row and uses CurrentRow. Reached by double-click, by Enter in the grid
    ''' or by the multi-select button.
    ''' </summary>
    Private Sub Selecionar()

        Try

            If dgv_Pesquisa.RowCount > 0 Then
                sta_Info.Text = "Aguarde... Selecionando Dados."

                ' For each known caller, puts the code into its textbox and the description into
                ' its label, clears the error mark on that textbox and sends a TAB keystroke. The
                ' frm_Financeiro_Conta_Corrente caller gets only Codigo_Pesquisado.
                Select Case frm_Chamou
                    Case "frm_Financeiro_Conta_Corrente" : Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells("CD_CONTA_CORRENTE").Value
                    Case "frm_Financeiro_Baixa_Titulos"
                        frm_Financeiro_Baixa_Titulos.txt_Conta_Corrente.Text = dgv_Pesquisa.CurrentRow.Cells("CD_CONTA_CORRENTE").Value
                        frm_Financeiro_Baixa_Titulos.lbl_Conta_Corrente.Text = dgv_Pesquisa.CurrentRow.Cells("DS_CONTA_CORRENTE").Value
                        Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Baixa_Titulos.txt_Conta_Corrente, "")
                        SendKeys.Send("{TAB}")
                    Case "frm_Adiantamento_TEF"
                        frm_Adiantamento_TEF.txt_Conta_Corrente.Text = dgv_Pesquisa.CurrentRow.Cells("CD_CONTA_CORRENTE").Value
                        frm_Adiantamento_TEF.lbl_Conta_Corrente.Text = dgv_Pesquisa.CurrentRow.Cells("DS_CONTA_CORRENTE").Value
                        Provider_Erro(frm_Principal.ErrorProvider, frm_Adiantamento_TEF.txt_Conta_Corrente, "")
                        SendKeys.Send("{TAB}")
                    Case "frm_Financeiro_Baixa_Titulos_Baixa"
                        frm_Financeiro_Baixa_Titulos_Baixa.txt_Conta_Corrente.Text = dgv_Pesquisa.CurrentRow.Cells("CD_CONTA_CORRENTE").Value
                        frm_Financeiro_Baixa_Titulos_Baixa.lbl_Conta_Corrente.Text = dgv_Pesquisa.CurrentRow.Cells("DS_CONTA_CORRENTE").Value
                        Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Baixa_Titulos_Baixa.txt_Conta_Corrente, "")
                        SendKeys.Send("{TAB}")
                    Case "frm_Financeiro_Baixa_Titulos_Baixa_Coletiva"
                        ' This caller name targets the *_Baixa controls on
                        ' frm_Financeiro_Baixa_Titulos, not a form with that name.
                        frm_Financeiro_Baixa_Titulos.txt_Conta_Corrente_Baixa.Text = dgv_Pesquisa.CurrentRow.Cells("CD_CONTA_CORRENTE").Value
                        frm_Financeiro_Baixa_Titulos.lbl_Conta_Corrente_Baixa.Text = dgv_Pesquisa.CurrentRow.Cells("DS_CONTA_CORRENTE").Value
                        Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Baixa_Titulos.txt_Conta_Corrente_Baixa, "")
                        SendKeys.Send("{TAB}")
                    Case "frm_PesqFinanceiro_Baixa_Titulos"
                        frm_PesqFinanceiro_Baixa_Titulos.txt_Conta_Corrente.Text = dgv_Pesquisa.CurrentRow.Cells("CD_CONTA_CORRENTE").Value
                        frm_PesqFinanceiro_Baixa_Titulos.lbl_Conta_Corrente.Text = dgv_Pesquisa.CurrentRow.Cells("DS_CONTA_CORRENTE").Value
                        Provider_Erro(frm_Principal.ErrorProvider, frm_PesqFinanceiro_Baixa_Titulos.txt_Conta_Corrente, "")
                        SendKeys.Send("{TAB}")
                End Select


                ' Runs for every caller, matched or not. SelecionouRegistroPesquisa marks that a
                ' row was chosen, unlike closing with Esc or Sair, which leave it untouched.
                Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells("CD_CONTA_CORRENTE").Value
                SelecionouRegistroPesquisa = True
                Me.Close()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Besides header layout, sets Usa_Controle_Conta_Corrente. DoEvents lets the main status text
    ''' repaint before the count query blocks the UI.
    ''' </summary>
    Private Sub Alinha_Header()

        Try

            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissões de Conta Corrente."
            Application.DoEvents()

            If Busca_Count("TBL_USUARIOS_ACESSOS_CONTA_CORRENTE", "CD_CODUSUARIO = " & Codigo_Usuario) > 0 Then
                Usa_Controle_Conta_Corrente = 1
            Else
                Usa_Controle_Conta_Corrente = 0
            End If

            ' Headers of columns 0, 1, 3, 4 and 5 are centred, and column 2 keeps its default.
            ' Turning off AutoGenerateColumns stops binding from adding a column for each selected
            ' field.
            dgv_Pesquisa.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns(3).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns(4).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns(5).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.AutoGenerateColumns = False

        Catch ex As Exception
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
#End Region

#Region "TEXTBOX"
    ''' <summary>
    ''' Shows a hint only for field indexes 0 and 1; for other fields st_Pesquisa keeps its previous
    ''' text.
    ''' </summary>
    Private Sub txt_Texto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Texto.GotFocus
        Try

            ComFocus(txt_Texto, "", 0)

            Select Case cmb_Campos.SelectedIndex

                Case 0
                    st_Pesquisa.Text = "Código da Conta Corrente."
                Case 1
                    st_Pesquisa.Text = "Numero da Conta Corrente."
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
#End Region

#Region "FORM"
    ''' <summary>
    ''' Clearing the shared names lets the next opening start fresh, with frm_Chamou defaulted again
    ''' from frm_Nome in Shown or Pesquisar.
    ''' </summary>
    Private Sub frm_PesqFinanceiro_Conta_Corrente_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        Try

            frm_Nome = String.Empty
            frm_Chamou = String.Empty

        Catch ex As Exception
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    Private Sub frm_PesqFinanceiro_Conta_Corrente_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress

        Try


            ' Enter is swallowed, and Escape closes the form without setting any selection.
            Select Case Asc(e.KeyChar)
                Case Asc(ChrW(Keys.Enter))
                    e.Handled = True
                Case Asc(ChrW(Keys.Escape))
                    Me.Close()

            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Load runs before Shown, so the access flag exists before the defaults in Shown touch the
    ''' combos.
    ''' </summary>
    Private Sub frm_PesqEmpresa_Load(sender As Object, e As EventArgs) Handles Me.Load
        Alinha_Header()
    End Sub
    Private Sub txt_Texto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Texto.KeyDown

        Try

            ' Key code 13 is Enter.
            If e.KeyCode = 13 Then
                Pesquisar()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    Private Sub txt_Texto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Texto.KeyPress

        Try

            ' Filters each typed character by field: the code field passes the character code
            ' through Numeros, and the name field passes the character through Letras. Other
            ' fields accept any key.
            Select Case cmb_Campos.SelectedIndex

                Case 0 ' Código
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

                Case 1 ' Nome
                    e.KeyChar = Letras(e.KeyChar)

            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    Private Sub cmb_Metodo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_Metodo.SelectedIndexChanged

        Try

            ' Changing the method re-runs the search only when there is text to search for.
            If Trim(txt_Texto.Text) <> "" Then
                Pesquisar()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    Private Sub cmb_Campos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_Campos.SelectedIndexChanged

        Try

            ' The method combo is disabled for the code field because that field always uses an
            ' exact match. Clearing the text drops criteria typed for the previous field.
            Select Case cmb_Campos.SelectedIndex
                Case 0 : cmb_Metodo.Enabled = False
                Case Else : cmb_Metodo.Enabled = True
            End Select

            txt_Texto.Text = ""
            txt_Texto.Focus()

        Catch ex As Exception
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    Private Sub txt_Texto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Texto.LostFocus

        Try

            SemFocus(txt_Texto, 1)

        Catch ex As Exception
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Loads images, menu hints and saved form settings, then applies the default field and method.
    ''' </summary>
    Private Sub frm_PesqFinanceiro_Conta_Corrente_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        Try

            Carrega_Imagens()
            Dicas_BarraMenu(Me, Nav_Bar)
            Carrega_Configuracoes_Formulario(Me)

            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            ' Configuração Default da Pesquisa.
            cmb_Campos.SelectedIndex = Codigo_Campo
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)

        Catch ex As Exception
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
#End Region

#Region "BOTÕES DA BARRA DO FORM"
    Private Sub btn_Pesquisar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Pesquisar.Click

        Try
            Pesquisar()
        Catch ex As Exception
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' This button calls Selecionar, not Multi_Selecao, so it returns one row like a double-click
    ''' does.
    ''' </summary>
    Private Sub btn_MultiSelecao_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_MultiSelecao.Click

        Try
            Selecionar()
        Catch ex As Exception
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click

        Try
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

#Region "GRID"
    ''' <summary>
    ''' Double-clicking a row selects it and returns it to the caller.
    ''' </summary>
    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        Selecionar()
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown

        Try

            ' Enter in the grid selects the current row, while Enter in txt_Texto starts a search
            ' instead.
            If e.KeyCode = 13 Then
                Selecionar()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
#End Region

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click

    End Sub
End Class

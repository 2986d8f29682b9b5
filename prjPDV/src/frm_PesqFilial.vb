''' <summary>
''' Lets the user look up branches (filiais) of the current company in SEL_EMPRESAS_FILIAIS and hand
''' the chosen one back to whichever form opened this one. The user picks a field and a match method
''' and types text; Pesquisar builds a WHERE filter and binds the results to the grid and navigator
''' through one BindingSource. Selecionar, reached by Enter, double-click or the selection button,
''' writes CD_FILIAL and DS_FILIAL into the caller chosen by the shared frm_Chamou and then closes.
''' For one caller, several selected rows are routed to Multi_Selecao, which joins their codes with
''' semicolons. frm_Chamou falls back to frm_Nome when empty, and FormClosed clears both, so the
''' caller sets them before each opening.
''' </summary>
Public Class frm_PesqFilial
    ''' <summary>
    ''' Borrows icons by index from the main form's shared image list, so indexes 3, 7, 9 and 11
    ''' must exist there; a failure is shown with MsgBox instead of going through Trata_Erros like
    ''' the rest of the form.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            Nav_Bar.ImageList = frm_Principal.img_Menus

            btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_MultiSelecao.Image = frm_Principal.img_Menus.Images(11)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)
        Catch Ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub Pesquisar()
        Try
            ' Repeats the fallback done in Shown, so the caller-specific filter below and the
            ' later Selecionar dispatch see a form name even if frm_Chamou was emptied in between.
            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            Dim SQL_Filtro As String
            Dim SQL_Comando As String
            Dim ds_Dados As New DataSet
            Dim bs_Dados As New BindingSource

            ' A False result from Get_Texto_Pesquisa stops the search before any SQL is built or
            ' run.
            If Get_Texto_Pesquisa(txt_Texto, False) = False Then Exit Sub

            ' The always-true base clause lets every later condition be appended uniformly as "
            ' AND (...)", and the company clause keeps results within the current company.
            SQL_Filtro = "(CD_FILIAL > 0)"

            'CLIENTE MULTI-FILIAIS
            SQL_Filtro &= " AND (CD_EMPRESA = " & Codigo_Empresa & ")"

            Select Case frm_Chamou
                Case "frm_Empresa_Selecao"
                    ' Only the company-selection caller is filtered by activity: user code 0 or an
                    ' administrator sees all branches, and anyone else sees only rows with X_ATIVA
                    ' = 1.
                    If Codigo_Usuario = 0 OrElse X_Usuario_Administrador Then

                        SQL_Filtro &= ""
                    Else
                        SQL_Filtro &= " AND X_ATIVA = 1 "

                    End If
            End Select

            If Trim(txt_Texto.Text) <> "" Then
                Select Case cmb_Campos.SelectedIndex
                    Case 0 'CÓDIGO
                        ' Val reads only the leading number, so "12ab" becomes "(CD_FILIAL =12)",
                        ' and "abc" becomes 0, which the base clause CD_FILIAL > 0 can never
                        ' match.
                        SQL_Filtro &= " AND (CD_FILIAL =" & CLng(Val(txt_Texto.Text)) & ")"
                    Case 1 'FILIAL
                        If cmb_Metodo.SelectedIndex = 0 Then
                            ' Starts-with match with single quotes doubled, so O'Brien becomes
                            ' DS_FILIAL Like 'O''Brien%'; the Else branch below wraps the text in
                            ' % on both sides for a contains match.
                            SQL_Filtro &= " AND (DS_FILIAL Like '" & Replace(txt_Texto.Text, "'", "''") & "%')"
                        Else
                            SQL_Filtro &= " AND (DS_FILIAL Like '%" & Replace(txt_Texto.Text, "'", "''") & "%')"
                        End If

                End Select
            End If

            'CASO PESQUISE NO MODO CONTENDO
            If cmb_Metodo.SelectedIndex = 1 Then SQL_Filtro = Monta_Filtro_Like(SQL_Filtro, txt_Texto)

            ' The whole filter is parenthesised before ORDER BY, so the grid always lists branches
            ' by ascending code.
            SQL_Comando = "SELECT CD_FILIAL, DS_FILIAL, NR_CPFCNPJ FROM DBO.SEL_EMPRESAS_FILIAIS WHERE (" & SQL_Filtro & ") ORDER BY CD_FILIAL"
            sta_Info.Text = "Aguarde... Pesquisando Dados."

            ' Rotina de Pesquisando Dados
            Loading_Inicia()

            ' Set_Data_Pesquisa is given the table name that the BindingSource DataMember looks up
            ' on the next lines, so the two strings must stay identical.
            Set_Data_Pesquisa(SQL_Comando, ds_Dados, "SEL_EMPRESAS_FILIAIS", 0)
            bs_Dados.DataSource = ds_Dados
            bs_Dados.DataMember = ds_Dados.Tables("SEL_EMPRESAS_FILIAIS").TableName
            ' Navigator and grid share one BindingSource, so moving in either keeps the current
            ' row in step; Selecionar reads that current row.
            Nav_Bar.BindingSource = bs_Dados
            dgv_Pesquisa.DataSource = bs_Dados

            ' An empty result only informs the user; otherwise focus moves to the grid so Enter
            ' can select straight away.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & Chr(13) & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else

                dgv_Pesquisa.Focus()
            End If

            Loading_Fim()

            SQL_Filtro = String.Empty
            SQL_Comando = String.Empty

            sta_Info.Text = "Pronto."
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a semicolon-separated list of the selected branch codes for the finance caller. Rows
    ''' are walked in grid order, not click order, so picking rows 7, 1 and 3 yields "1;3;7".
    ''' </summary>
    Private Sub Multi_Selecao()
        Try
            Dim X_Registro As Integer = 0
            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

            sta_Info.Text = "Aguarde... Selecionando Dados."
            Select Case frm_Chamou

                Case "frm_Financeiro_Baixa_Titulos"

                    ' Cleared first so codes from an earlier choice are not kept in front of the
                    ' new list.
                    frm_Financeiro_Baixa_Titulos.ed_Filial.Text = ""

                    For X_Registro = 0 To dgv_Pesquisa.RowCount - 1
                        If dgv_Pesquisa.Rows(X_Registro).Selected = True Then
                            frm_Financeiro_Baixa_Titulos.ed_Filial.Text &= dgv_Pesquisa.Rows(X_Registro).Cells("CD_FILIAL").Value & ";"
                            frm_Financeiro_Baixa_Titulos.lbl_Filial.Text = "SELEÇÃO MULTIPLA"
                        End If
                    Next

                    ' Drops the trailing semicolon, so "1;3;7;" becomes "1;3;7"; this is only
                    ' reached through Selecionar with more than one selected row, so the text is
                    ' never empty here.
                    frm_Financeiro_Baixa_Titulos.ed_Filial.Text = Mid(frm_Financeiro_Baixa_Titulos.ed_Filial.Text, 1, Len(frm_Financeiro_Baixa_Titulos.ed_Filial.Text) - 1)
                    ' Clears any error icon on the caller's field now that it holds a value.
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Baixa_Titulos.ed_Filial, "")
                    ' SendKeys sends a Tab keystroke to the active application, used to move focus
                    ' on from the field just filled.
                    SendKeys.Send("{TAB}")

                Case ""
                    'PESQUISA NORMAL=FRM_GRADE
            End Select

            Me.Close()
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the grid's current row, not the selection, and dispatches on frm_Chamou. Each caller
    ''' branch copies the code and description into that form's own controls, clears its error icon
    ''' and sends Tab. A name with no matching Case just closes the form.
    ''' </summary>
    Private Sub Selecionar()
        Try
            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

            sta_Info.Text = "Aguarde... Selecionando Dados."

            Select Case frm_Chamou

                Case "frm_Filial"

                    ' This caller receives only the code, through the shared Codigo_Pesquisado,
                    ' and no control is written.
                    Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value

                Case "frm_Empresa_Selecao"
                    frm_Empresa_Selecao.txt_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value
                    frm_Empresa_Selecao.lbl_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("DS_FILIAL").Value
                    ' Besides filling the caller's controls, this also sets the shared
                    ' Codigo_Filial that other code reads as the chosen branch.
                    Codigo_Filial = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Empresa_Selecao.txt_Filial, "")
                    SendKeys.Send("{TAB}")

                Case "frm_Financeiro_Baixa_Titulos"

                    ' With more than one row selected, the list is built by Multi_Selecao, and
                    ' Exit Select skips the single-row writes below and goes straight to Me.Close.
                    If dgv_Pesquisa.SelectedRows.Count > 1 Then

                        Multi_Selecao()

                        Exit Select

                    End If

                    frm_Financeiro_Baixa_Titulos.ed_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value
                    frm_Financeiro_Baixa_Titulos.lbl_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("DS_FILIAL").Value
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Baixa_Titulos.ed_Filial, "")
                    SendKeys.Send("{TAB}")

                Case "frm_Nfce_Inutilizacao"
                    frm_NFCe_Inutilizacao.ed_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value
                    frm_NFCe_Inutilizacao.lbl_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("DS_FILIAL").Value
                    Provider_Erro(frm_Principal.ErrorProvider, frm_NFCe_Inutilizacao.ed_Filial, "")
                    SendKeys.Send("{TAB}")

                Case "frm_NFCe_Configuracoes"
                    frm_NFCe_Configuracoes.txt_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value
                    frm_NFCe_Configuracoes.lbl_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("DS_FILIAL").Value
                    Provider_Erro(frm_Principal.ErrorProvider, frm_NFCe_Configuracoes.txt_Filial, "")
                    SendKeys.Send("{TAB}")

                Case "frm_PesqFinanceiro_Baixa_Titulos"
                    frm_PesqFinanceiro_Baixa_Titulos.ed_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value
                    frm_PesqFinanceiro_Baixa_Titulos.lbl_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("DS_FILIAL").Value
                    Provider_Erro(frm_Principal.ErrorProvider, frm_PesqFinanceiro_Baixa_Titulos.ed_Filial, "")
                    SendKeys.Send("{TAB}")

                Case "frm_Interface_Rede"
                    frm_Interface_Rede.txt_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value
                    frm_Interface_Rede.lbl_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("DS_FILIAL").Value
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Interface_Rede.txt_Filial, "")
                    SendKeys.Send("{TAB}")
                Case "frmCadastroPOS"
                    frmCadastroPOS.txtFilial.Text = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value
                    frmCadastroPOS.lbl_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("DS_FILIAL").Value
                    Provider_Erro(frm_Principal.ErrorProvider, frmCadastroPOS.txtFilial, "")
                    SendKeys.Send("{TAB}")
                Case ""
                    'PESQUISA NORMAL=FRM_GRADE

            End Select

            Me.Close()
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing the shared caller names keeps the next opening of this form from inheriting a
    ''' previous caller.
    ''' </summary>
    Private Sub frm_PesqFilial_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            frm_Nome = String.Empty
            frm_Chamou = String.Empty
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqFilial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        Try
            ' Enter (13) is marked handled and so swallowed, and Esc (27) closes the form without
            ' choosing anything.
            Select Case Asc(e.KeyChar)
                Case 13
                    e.Handled = True
                Case 27
                    Me.Close()
            End Select
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on Load, before any binding; turning AutoGenerateColumns off makes the results fill the
    ''' designer's columns, whose names must be CD_FILIAL and DS_FILIAL for the Cells lookups in
    ''' Selecionar.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            dgv_Pesquisa.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.AutoGenerateColumns = False
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Metodo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try
            ' Changing the match method repeats the search only when there is text to search for.
            If Trim(txt_Texto.Text) <> "" Then Pesquisar()
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            ' Index 0 (code) is an exact numeric match, so the starts-with/contains choice is
            ' disabled for it.
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select

            ' Clearing the text makes it empty for the cmb_Metodo handler, which is what stops
            ' Shown from starting a search when it sets both combos.
            txt_Texto.Text = ""
            txt_Texto.Focus()
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            ' Enter in the text box starts the search, leaving Enter in the grid to make the
            ' selection.
            If e.KeyCode = Keys.Enter Then Pesquisar()
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            ' Each keystroke is replaced by the result of Numeros for the code field or of Letras
            ' for the name field.
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                Case 1
                    e.KeyChar = Letras(e.KeyChar)
            End Select
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_GotFocus(sender As Object, e As EventArgs) Handles txt_Texto.GotFocus
        Try
            ComFocus(txt_Texto, "", 0)
            ' Status-bar hint matching the chosen search field.
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    sta_Info.Text = "Código da Empresa."
                Case 1
                    sta_Info.Text = "Nome da Empresa."
            End Select
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqFilial_Load(sender As Object, e As EventArgs) Handles Me.Load
        Alinha_Header()
    End Sub

    ''' <summary>
    ''' Sets up images, menu tips and saved settings, then fills the caller name before setting the
    ''' combos from the shared Codigo_Campo and X_Metodo. Setting cmb_Campos fires its handler,
    ''' which clears the text, so the cmb_Metodo change that follows does not search.
    ''' </summary>
    Private Sub frm_PesqFilial_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Carrega_Imagens()
            Dicas_BarraMenu(Me, Nav_Bar)
            Carrega_Configuracoes_Formulario(Me)
            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            cmb_Campos.SelectedIndex = Codigo_Campo
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_LostFocus(sender As Object, e As EventArgs) Handles txt_Texto.LostFocus
        Try
            ' Undoes the focus styling applied by ComFocus in GotFocus.
            SemFocus(txt_Texto, 1)
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            Pesquisar()
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_MultiSelecao_Click(sender As Object, e As EventArgs) Handles btn_MultiSelecao.Click
        Try
            ' Goes through Selecionar, which uses Multi_Selecao only for the finance caller with
            ' more than one selected row.
            Selecionar()
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            Me.Close()
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        ' Has no Try block of its own because Selecionar catches its own errors.
        Selecionar()
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            ' Enter on a grid row confirms that row as the choice.
            If e.KeyCode = Keys.Enter Then Selecionar()
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
End Class

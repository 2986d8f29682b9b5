''' <summary>
''' A group lookup dialog: it builds a SQL WHERE clause from the chosen field, match method and
''' typed text, runs it against SEL_MATERIAIS_GRUPO, and shows the rows in dgv_Pesquisa. The chosen
''' group code and description are then written back into the form named by the shared frm_Chamou.
''' Multiple selected rows are written as one semicolon-joined code list. frm_Chamou falls back to
''' frm_Nome when it is empty, and both are cleared when this form closes, so each opening must set
''' them again. Search can start from Enter, the search key or the button, and selection from a
''' double-click, Enter or the multi-select button.
''' </summary>
Public Class frm_PesqMateriais_Grupo

    ''' <summary>
    ''' Names of the caller's text box and label that the report selection routines match against
    ''' Control.Name when they fill the caller.
    ''' </summary>
    Private txt_Relatorio As String
    Private lbl_Relatorio As String

    Private Sub Carrega_Imagens()
        Try
            ' Any index beyond the list's image count throws, and the handler below reports it.
            Nav_Bar.ImageList = img_Menus
            btn_Pesquisar.Image = img_Menus.Images(3)
            btn_Ajuda.Image = img_Menus.Images(7)
            btn_MultiSelecao.Image = img_Menus.Images(11)
            btn_Informacao.Image = img_Menus.Images(8)
            btn_Sair.Image = img_Menus.Images(9)
        Catch ex As Exception
            ' Every handler reports the exception text together with the failing method's name and
            ' this form's name.
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub Pesquisar()
        Try
            Dim Filtro As String
            Dim Comando As String
            Dim Dt_Grupo_Pesquisa As DataSet = New DataSet
            Dim Bs_Grupo_Pesquisa As BindingSource = New BindingSource

            ' Pesquisar can run before Shown has resolved the caller, so it applies the same
            ' fallback here.
            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            If Get_Texto_Pesquisa(txt_Texto, True) = False Then
                Exit Sub
            End If

            ' CD_GRUPO > 0 is always present, so each later condition can simply be appended with
            ' AND.
            Filtro = "(CD_GRUPO > 0)"

            If Trim(txt_Texto.Text) <> "" Then
                Select Case cmb_Campos.SelectedIndex
                    Case 0
                        ' Val keeps the leading digits and Str adds a sign space that Trim
                        ' removes. For example "12ab" gives "(CD_GRUPO =12)", while text with no
                        ' leading digit gives 0, which together with CD_GRUPO > 0 matches nothing.
                        Filtro = Filtro + " AND (CD_GRUPO =" + Trim(Str(Val(txt_Texto.Text))) + ")"
                    Case 1
                        ' cmb_Metodo index 0 is a prefix match ('PAR%') and any other index is a
                        ' contains match ('%PAR%'). Quotes are doubled so a name like D'AGUA stays
                        ' one SQL literal.
                        If cmb_Metodo.SelectedIndex = 0 Then
                            Filtro = Filtro + " AND (DS_GRUPO Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                        Else
                            Filtro = Filtro + " AND (DS_GRUPO Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                        End If
                    Case 2
                        If cmb_Metodo.SelectedIndex = 0 Then
                            Filtro = Filtro + " AND (DS_CLASSIFICACAO Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                        Else
                            Filtro = Filtro + " AND (DS_CLASSIFICACAO Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                        End If
                End Select
            End If

            ' Only the group maintenance form sees inactive groups, and every other caller is
            ' limited to X_ATIVO = 1.
            If frm_Chamou <> "frm_Materiais_Grupo" Then
                Filtro = Filtro + " AND (X_ATIVO = 1)"
            End If

            ' The filter is passed through Monta_Filtro_Like only for the contains method.
            If cmb_Metodo.SelectedIndex = 1 Then
                Filtro = Monta_Filtro_Like(Filtro, txt_Texto)
            End If

            Filtro = Filtro_Binding_Source_Pesquisa(Filtro)

            ' With code field 0, text "12" and caller frm_Exportar_FCI, the command becomes SELECT
            ' * FROM DBO.SEL_MATERIAIS_GRUPO WHERE ((CD_GRUPO > 0) AND (CD_GRUPO =12) AND (X_ATIVO
            ' = 1)) ORDER BY CD_GRUPO, before any change made by Filtro_Binding_Source_Pesquisa.
            Comando = "SELECT * FROM DBO.SEL_MATERIAIS_GRUPO WHERE (" + Filtro + ") ORDER BY CD_GRUPO"

            st_Pesquisa.Text = "Aguarde... Pesquisando Dados."
            ' Lets the status text repaint before the query blocks the UI thread.
            Application.DoEvents()

            Call Loading_Inicia()
            Call Set_Data_Pesquisa(Comando, Dt_Grupo_Pesquisa, "SEL_MATERIAIS_GRUPO", 0)

            ' A new DataSet and BindingSource are made on every search, so rebinding replaces the
            ' previous results and the navigator and grid share one position.
            Bs_Grupo_Pesquisa.DataSource = Dt_Grupo_Pesquisa
            Bs_Grupo_Pesquisa.DataMember = Dt_Grupo_Pesquisa.Tables("SEL_MATERIAIS_GRUPO").TableName
            Ordenar_Dados_Configuracao_Usuario(Bs_Grupo_Pesquisa)

            Nav_Bar.BindingSource = Bs_Grupo_Pesquisa
            dgv_Pesquisa.DataSource = Bs_Grupo_Pesquisa

            ' When rows are found, focus moves to the grid so Enter goes straight to Selecionar.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & Chr(13) & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If
            Call Loading_Fim()

            Filtro = String.Empty
            Comando = String.Empty

            st_Pesquisa.Text = "Pronto."
        Catch ex As Exception
            ' Ends the loading indicator and resets the status on failure too, so neither is left
            ' showing after an error.
            Call Loading_Fim()
            st_Pesquisa.Text = "Pronto."
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub Multi_Selecao()
        Try
            Dim i As Integer = 0

            ' With no rows there is nothing to read, so the form stays open.
            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

            st_Pesquisa.Text = "Aguarde... Selecionando Dados."

            Select Case frm_Chamou
                Case "frm_Exportar_Outros_Grupos"
                    frm_Exportar_Outros.txt_Grupo.Text = ""
                    ' Codes are collected by walking every row in grid order and keeping the
                    ' selected ones, producing for example "12;15;".
                    For i = 0 To dgv_Pesquisa.RowCount - 1
                        If dgv_Pesquisa.Rows(i).Selected Then
                            frm_Exportar_Outros.txt_Grupo.Text = frm_Exportar_Outros.txt_Grupo.Text & dgv_Pesquisa.Rows(i).Cells("CD_GRUPO").Value & ";"
                            frm_Exportar_Outros.lbl_Grupo.Text = "SELEÇÃO MULTIPLA"
                        End If
                    Next
                    Call Provider_Erro(ErrorProvider, frm_Exportar_Outros.txt_Grupo, "")
                    ' Drops the trailing semicolon from the loop, so "12;15;" becomes "12;15".
                    frm_Exportar_Outros.txt_Grupo.Text = Mid(frm_Exportar_Outros.txt_Grupo.Text, 1, (Len(frm_Exportar_Outros.txt_Grupo.Text) - 1))
                    ' After the caller's field is filled, a Tab keystroke is queued.
                    SendKeys.Send("{TAB}")
            End Select

            Me.Close()
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub Selecionar()
        Try
            ' An empty grid returns before any caller is touched, so the form also stays open.
            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

            st_Pesquisa.Text = "Aguarde... Selecionando Dados."

            ' What is written back depends on the caller. The maintenance form gets only the
            ' shared Codigo_Pesquisado. Callers not listed get nothing, and the form still closes.
            Select Case frm_Chamou
                Case "frm_Materiais_Grupo"
                    Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells("CD_GRUPO").Value
                Case "frm_Exportar_Outros_Grupos"
                    ' With more than one selected row, Multi_Selecao builds the code list and
                    ' closes the form itself. With exactly one, the current row's code and
                    ' description are used.
                    If dgv_Pesquisa.SelectedRows.Count > 1 Then
                        Multi_Selecao()
                    ElseIf dgv_Pesquisa.SelectedRows.Count = 1 Then
                        ' Cells are looked up by column name, so the grid must have columns named
                        ' CD_GRUPO and DS_GRUPO.
                        frm_Exportar_Outros.txt_Grupo.Text = dgv_Pesquisa.CurrentRow.Cells("CD_GRUPO").Value
                        frm_Exportar_Outros.lbl_Grupo.Text = dgv_Pesquisa.CurrentRow.Cells("DS_GRUPO").Value
                        Call Provider_Erro(ErrorProvider, frm_Exportar_Outros.txt_Grupo, "")
                        SendKeys.Send("{TAB}")
                    End If
                Case "frm_Exportar_FCI"
                    frm_Exportar_FCI.txt_Grupo.Text = dgv_Pesquisa.CurrentRow.Cells("CD_GRUPO").Value
                    frm_Exportar_FCI.lbl_Grupo.Text = dgv_Pesquisa.CurrentRow.Cells("DS_GRUPO").Value
                    Call Provider_Erro(ErrorProvider, frm_Exportar_FCI.txt_Grupo, "")
                    SendKeys.Send("{TAB}")
            End Select

            Me.Close()
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub Selecionar_Relatorios()
        Try
            ' Runs only for callers whose name starts with the 8 characters "frm_Rel_". It writes
            ' into the active MDI child of frm_Principal, not into a form found by name.
            If Mid(frm_Chamou, 1, 8) = "frm_Rel_" Then
                ' The search goes exactly two levels down: Panels on the form, then GroupBoxes or
                ' Panels inside them, then their controls. Controls placed anywhere else are not
                ' reached.
                For Each indice As Object In frm_Principal.ActiveMdiChild.Controls
                    If TypeName(indice) = "Panel" Then
                        For Each Painel As Object In indice.Controls
                            If TypeName(Painel) = "GroupBox" Or TypeName(Painel) = "Panel" Then
                                For Each Objeto As Object In Painel.Controls
                                    ' Objeto is typed Object, so Name and Text resolve by late
                                    ' binding. If both field names were equal, only the first Case
                                    ' would run.
                                    Select Case Objeto.Name
                                        Case txt_Relatorio
                                            Objeto.Text = dgv_Pesquisa.CurrentRow.Cells("CD_GRUPO").Value
                                            Call Provider_Erro(ErrorProvider, Objeto, "")
                                        Case lbl_Relatorio
                                            Objeto.Text = dgv_Pesquisa.CurrentRow.Cells("DS_GRUPO").Value
                                    End Select
                                Next
                            End If
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub Multi_Selecao_Relatorios()
        Try
            If Mid(frm_Chamou, 1, 8) = "frm_Rel_" Then
                For Each indice As Object In frm_Principal.ActiveMdiChild.Controls
                    If TypeName(indice) = "Panel" Then
                        For Each Painel As Object In indice.Controls
                            If TypeName(Painel) = "GroupBox" Or TypeName(Painel) = "Panel" Then
                                For Each Objeto As Object In Painel.Controls
                                    Select Case Objeto.Name
                                        Case txt_Relatorio
                                            Objeto.Text = ""
                                            ' Same row-order collection as Multi_Selecao, written
                                            ' into the report's text box.
                                            For I As Integer = 0 To dgv_Pesquisa.RowCount - 1
                                                If dgv_Pesquisa.Rows(I).Selected Then
                                                    Objeto.Text = Objeto.Text & dgv_Pesquisa.Rows(I).Cells("CD_GRUPO").Value & ";"
                                                End If
                                            Next
                                            ' Removes the trailing semicolon added by the loop
                                            ' above.
                                            Objeto.Text = Mid(Objeto.Text, 1, (Len(Objeto.Text) - 1))
                                            Call Provider_Erro(ErrorProvider, Objeto, "")
                                        Case lbl_Relatorio
                                            Objeto.Text = "SELEÇÃO MULTIPLA"
                                    End Select
                                Next
                            End If
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub Alinha_Header()
        Try
            ' Looks the column up by name, so a designer column called CD_GRUPO must exist when
            ' the form loads.
            dgv_Pesquisa.Columns("CD_GRUPO").HeaderCell.Style.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            ' Set before Pesquisar binds data, so the grid keeps its designer columns instead of
            ' adding one per result field.
            dgv_Pesquisa.AutoGenerateColumns = False
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Texto_GotFocus(sender As Object, e As EventArgs) Handles txt_Texto.GotFocus
        Try
            Call ComFocus(txt_Texto, "", 0)
            ' The status bar names the field that cmb_Campos makes the search look in.
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    st_Pesquisa.Text = "Código do Grupo."
                Case 1
                    st_Pesquisa.Text = "Nome do Grupo."
                Case 2
                    st_Pesquisa.Text = "Classificação do Grupo."
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_PesqMateriais_Grupo_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            'Variaveis de Pesquisas
            frm_Nome = String.Empty
            frm_Chamou = String.Empty
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_PesqMateriais_Grupo_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Shift plus the search key is ignored. For keys pressed in a child control,
            ' form-level key events fire only when KeyPreview is set.
            If e.KeyCode = Cd_Pesquisar And e.Shift = False Then
                e.Handled = False
                Call Pesquisar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_PesqMateriais_Grupo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Select Case Asc(e.KeyChar)
                ' Enter (13) is marked handled here, and Escape (27) closes the form.
                Case 13
                    e.Handled = True
                Case 27
                    Me.Close()
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Texto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            ' Enter in the text box searches directly.
            If e.KeyCode = Keys.Enter Then
                Call Pesquisar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Texto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' The code field passes the typed character code through Numeros, and every
                    ' other field passes the character through Letras.
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                Case Else
                    e.KeyChar = Letras(e.KeyChar, False)
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub cmb_Metodo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try
            ' Changing the match method searches again only when there is text to search.
            If Trim(txt_Texto.Text) <> "" Then
                Call Pesquisar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            ' The code field is matched with = and never with LIKE, so the method combo is
            ' disabled for it. Any field change clears the text, because a value typed for one
            ' field may not suit another.
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select
            txt_Texto.Text = ""
            txt_Texto.Focus()
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Texto_LostFocus(sender As Object, e As EventArgs) Handles txt_Texto.LostFocus
        Try
            Call SemFocus(txt_Texto, 1)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_PesqMateriais_Grupo_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call Alinha_Header()
    End Sub

    Private Sub frm_PesqMateriais_Grupo_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Call Carrega_Imagens()
            Call Dicas_BarraMenu(Me, Nav_Bar)
            Call Carrega_Configuracoes_Formulario(Me)
            ' Resolve the caller before the combo indexes are set, because setting them fires the
            ' change handlers. Setting cmb_Campos first clears the text, so the following
            ' cmb_Metodo change does not start a search.
            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If
            cmb_Campos.SelectedIndex = Codigo_Campo
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            ' The button sends the configured search key instead of calling Pesquisar, so a click
            ' goes through the same form KeyDown path as the key.
            SendKeys.Send("{" + Busca_Descricao_Tecla(Cd_Pesquisar) + "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_MultiSelecao_Click(sender As Object, e As EventArgs) Handles btn_MultiSelecao.Click
        Try
            ' Goes through Selecionar, which passes to Multi_Selecao only when more than one row
            ' is selected.
            Call Selecionar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            Me.Close()
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        ' No Try block here, because Selecionar catches its own errors.
        Call Selecionar()
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                Call Selecionar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try
            ' Passes both the table name and the view name that Pesquisar queries.
            Call Informacao_Tabelas(Me, "TBL_MATERIAIS_GRUPO", "SEL_MATERIAIS_GRUPO")
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

End Class

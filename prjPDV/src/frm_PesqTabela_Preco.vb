''' <summary>
''' Lets the user look up price tables and hand the chosen one back to the form that opened this
''' one. The user picks a field (code or name) and a match method, and types text; Pesquisar then
''' builds a WHERE clause over DBO.SEL_TABELA_PRECOS, fills a DataSet and binds it to both the grid
''' and the navigator. Choosing a row (by double-click, Enter in the grid, or btn_MultiSelecao) runs
''' Selecionar, which writes the row into the caller named by the shared frm_Chamou and closes.
''' frm_Chamou falls back to frm_Nome when empty, and FormClosed clears both, so callers must set
''' them before each opening. The starting field and method come from the shared Codigo_Campo and
''' X_Metodo.
''' </summary>
Public Class frm_PesqTabela_Preco
    ''' <summary>
    ''' Takes button icons from the main form's image list by fixed position, so reordering that
    ''' list changes these icons. Any error only shows a message box.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try

            Nav_Bar.ImageList = frm_Principal.img_Menus

            btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_MultiSelecao.Image = frm_Principal.img_Menus.Images(11)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)
        Catch
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub Pesquisar()
        Try

            ' Fallback for callers that set only frm_Nome; Selecionar and the company filter below
            ' both depend on this name.
            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            Dim _Sql As String
            Dim Msg As String
            Dim _Entra_Filtro As Boolean = False

            Dim myds_Tabela_Precos As New DataSet
            Dim bs_Tabela_Precos As New BindingSource

            ' Stops the search whenever Get_Texto_Pesquisa returns False, before any query is
            ' built.
            If Not Get_Texto_Pesquisa(txt_Texto, False) Then Exit Sub

            ' A base condition that every further filter can be joined to with " AND", so each
            ' branch below just appends.
            _Sql = "(CD_TABELA_PRECO > 0)"

            ' Only the counter-quote caller limits results to the current company and branch.
            If frm_Chamou = "frm_Orcamentos_Balcao" Then
                _Sql = _Sql & " AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Codigo_Filial & ")"
            End If

            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' Empty text adds no filter, so the query lists every table that passes the
                    ' base condition.
                    If Trim(txt_Texto.Text) = "" Then Exit Select
                    _Entra_Filtro = True
                    ' Val reads leading digits and CLng converts them, so "12a" becomes 12 and
                    ' non-numeric text becomes 0, which matches no row because of the base
                    ' condition.
                    _Sql = _Sql & " AND (CD_TABELA_PRECO =" & CLng(Val(txt_Texto.Text)) & ")"
                Case 1
                    If Trim(txt_Texto.Text) = "" Then Exit Select
                    _Entra_Filtro = True
                    ' Index 0 is a prefix match and any other index a contains match. Single
                    ' quotes are doubled so the text stays inside the SQL literal, e.g. O'Neil
                    ' becomes O''Neil.
                    If cmb_Metodo.SelectedIndex = 0 Then
                        _Sql = _Sql & " AND (DS_TABELA_PRECO Like '" & Replace(txt_Texto.Text, "'", "''") & "%')"
                    Else
                        _Sql = _Sql & " AND (DS_TABELA_PRECO Like '%" & Replace(txt_Texto.Text, "'", "''") & "%')"
                    End If
            End Select

            ' With method index 1 the whole condition also goes through Monta_Filtro_Like with the
            ' typed text, whatever field is selected.
            If cmb_Metodo.SelectedIndex = 1 Then _Sql = Monta_Filtro_Like(_Sql, txt_Texto)

            ' Results come back with the highest table code first.
            Dim Query As String = "SELECT CD_TABELA_PRECO, " &
                                  "DS_TABELA_PRECO " &
                                  "FROM DBO.SEL_TABELA_PRECOS WHERE (" & _Sql & ") " &
                                  "ORDER BY CD_TABELA_PRECO DESC"

            sta_Info.Text = "Aguarde... Pesquisando Dados."
            Loading_Inicia()
            ' The table name passed here must match the one read back two lines below, or Tables()
            ' returns Nothing and the binding fails.
            Set_Data_Pesquisa(Query, myds_Tabela_Precos, "SEL_TABELA_PRECOS", 0L)

            bs_Tabela_Precos.DataSource = myds_Tabela_Precos
            bs_Tabela_Precos.DataMember = myds_Tabela_Precos.Tables("SEL_TABELA_PRECOS").TableName

            ' The grid and the navigator share one BindingSource, so moving in either one moves
            ' the current row used by Selecionar.
            Nav_Bar.BindingSource = bs_Tabela_Precos

            dgv_Pesquisa.DataSource = bs_Tabela_Precos

            If dgv_Pesquisa.RowCount = 0 Then
                Msg = "Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa."
                MsgBox(Msg, vbInformation + vbOKOnly, My.Application.Info.Title)
            Else
                ' Focus moves to the grid so that Enter there selects the current row at once.
                dgv_Pesquisa.Focus()
            End If

            Loading_Fim()
            _Sql = String.Empty
            Msg = String.Empty
            sta_Info.Text = "Pronto."
        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub Multi_Selecao()
        Try
            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

            sta_Info.Text = "Aguarde... Selecionando Dados."

            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

            sta_Info.Text = "Aguarde... Selecionando Dados."

            Select Case frm_Chamou
                Case ""
            End Select
            Me.Close()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the current row's code and description into the caller's txt_Tabela_Preco and
    ''' lbl_Tabela_Preco, clears that field's error marker on the main ErrorProvider and closes. A
    ''' caller name that is not listed only closes the form.
    ''' </summary>
    Private Sub Selecionar()
        Try
            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

            sta_Info.Text = "Aguarde... Selecionando Dados."

            Select Case frm_Chamou
                Case "frm_Tabela_Precos"
                    ' This caller gets only the code, through the shared Codigo_Pesquisado, and
                    ' reads it after this form closes.
                    Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells("CD_TABELA_PRECO").Value
                Case "frm_Orcamentos"
                    frm_Orcamentos.txt_Tabela_Preco.Text = dgv_Pesquisa.CurrentRow.Cells("CD_TABELA_PRECO").Value
                    frm_Orcamentos.lbl_Tabela_Preco.Text = dgv_Pesquisa.CurrentRow.Cells("DS_TABELA_PRECO").Value
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos.txt_Tabela_Preco, "")
                    ' Simulates a Tab press so focus leaves the filled field, as if the user had
                    ' typed the value and moved on.
                    SendKeys.Send("{TAB}")

                Case "frm_Ordem_Servico"
                    frm_Ordem_Servico.txt_Tabela_Preco.Text = dgv_Pesquisa.CurrentRow.Cells("CD_TABELA_PRECO").Value
                    frm_Ordem_Servico.lbl_Tabela_Preco.Text = dgv_Pesquisa.CurrentRow.Cells("DS_TABELA_PRECO").Value
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico.txt_Tabela_Preco, "")
                    SendKeys.Send("{TAB}")
                Case "frm_Orcamentos_Balcao"
                    frm_Orcamentos_Balcao.txt_Tabela_Preco.Text = dgv_Pesquisa.CurrentRow.Cells("CD_TABELA_PRECO").Value
                    frm_Orcamentos_Balcao.lbl_Tabela_Preco.Text = dgv_Pesquisa.CurrentRow.Cells("DS_TABELA_PRECO").Value
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos_Balcao.txt_Tabela_Preco, "")
                    SendKeys.Send("{TAB}")
                Case "frm_Clientes"
                    frm_Clientes.txt_Tabela_Preco.Text = dgv_Pesquisa.CurrentRow.Cells("CD_TABELA_PRECO").Value
                    frm_Clientes.lbl_Tabela_Preco.Text = dgv_Pesquisa.CurrentRow.Cells("DS_TABELA_PRECO").Value
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Clientes.txt_Tabela_Preco, "")
                    SendKeys.Send("{TAB}")
                Case "frm_Pre_Venda"
                    frm_Pre_Venda.txt_Tabela_Preco.Text = dgv_Pesquisa.CurrentRow.Cells("CD_TABELA_PRECO").Value
                    frm_Pre_Venda.lbl_Tabela_Preco.Text = dgv_Pesquisa.CurrentRow.Cells("DS_TABELA_PRECO").Value
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Pre_Venda.txt_Tabela_Preco, "")
                    SendKeys.Send("{TAB}")
                Case "frm_Notas_Faturamento"
                    frm_Notas_Faturamento.txt_Tabela_Preco.Text = dgv_Pesquisa.CurrentRow.Cells("CD_TABELA_PRECO").Value
                    frm_Notas_Faturamento.lbl_Tabela_Preco.Text = dgv_Pesquisa.CurrentRow.Cells("DS_TABELA_PRECO").Value
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento.txt_Tabela_Preco, "")
                    SendKeys.Send("{TAB}")
            End Select
            Me.Close()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on Load, before any binding.
    ''' </summary>
    Private Sub Alinha_Header()
        Try

            dgv_Pesquisa.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter


            ' With column generation off, the grid shows only its designer columns, which must be
            ' named CD_TABELA_PRECO and DS_TABELA_PRECO for Selecionar's Cells lookups to work.
            dgv_Pesquisa.AutoGenerateColumns = False

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing the shared names keeps the next opening of any lookup from acting on this caller.
    ''' </summary>
    Private Sub frm_PesqTabela_Preco_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            frm_Nome = String.Empty
            frm_Chamou = String.Empty

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then Pesquisar()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Asc values match the Keys codes for Enter (13) and Escape (27). Enter is swallowed here, and
    ''' Escape closes without selecting.
    ''' </summary>
    Private Sub frm_PesqTabela_Preco_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try

            Select Case Asc(e.KeyChar)
                Case Keys.Enter
                    e.Handled = True

                Case Keys.Escape
                    Me.Close()

                Case Else
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Changing the method searches again only when there is text to search for.
    ''' </summary>
    Private Sub cmb_Metodo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try

            If Trim(txt_Texto.Text) = "" Then Exit Sub

            Pesquisar()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Code searches are always exact, so the method box is disabled for field 0. Clearing the text
    ''' prevents a code typed earlier from being searched as a name, or the other way round.
    ''' </summary>
    Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select

            txt_Texto.Text = ""
            txt_Texto.Focus()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            ' Field 0 filters each keystroke through Numeros, using the character code; field 1
            ' filters it through Letras, using the character. Any other index leaves keys as
            ' typed.
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                Case 1
                    e.KeyChar = Letras(e.KeyChar)
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_GotFocus(sender As Object, e As EventArgs) Handles txt_Texto.GotFocus
        Try
            ComFocus(txt_Texto, "", 0)
            ' Status bar hint for the field that is currently selected.
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    sta_Info.Text = "Código da Tabela."
                Case 1
                    sta_Info.Text = "Nome da Tabela."
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqTabela_Preco_Load(sender As Object, e As EventArgs) Handles Me.Load
        Alinha_Header()
    End Sub

    ''' <summary>
    ''' The order matters. Settings load first, then the caller is resolved, then the combos are
    ''' set. Setting cmb_Campos fires its handler, which clears txt_Texto; setting cmb_Metodo then
    ''' fires its handler, which exits on the empty text, so opening the form never runs a search.
    ''' </summary>
    Private Sub frm_PesqTabela_Preco_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Carrega_Imagens()
            Dicas_BarraMenu(Me, Nav_Bar)
            Carrega_Configuracoes_Formulario(Me)

            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            cmb_Campos.SelectedIndex = Codigo_Campo
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' SemFocus is given the same text box that ComFocus handled on GotFocus.
    ''' </summary>
    Private Sub txt_Texto_LostFocus(sender As Object, e As EventArgs) Handles txt_Texto.LostFocus
        Try
            SemFocus(txt_Texto, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            Pesquisar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' This button selects only the current row, through the same path as double-click and Enter.
    ''' </summary>
    Private Sub btn_MultiSelecao_Click(sender As Object, e As EventArgs) Handles btn_MultiSelecao.Click
        Try
            Selecionar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Has no Try of its own, but Selecionar catches its own errors.
    ''' </summary>
    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        Selecionar()
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            ' Enter in the grid selects the current row, the same as a double-click.
            If e.KeyCode = Keys.Enter Then Selecionar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

''' <summary>
''' Searches quote records in the SEL_ORCAMENTOS view and hands the chosen quote code back to the
''' form that opened the search. Pesquisar builds a WHERE clause from the chosen field, match method
''' and typed text, and binds the result to the main grid and the navigation bar. It then fills one
''' of two detail grids for the current row: items through Pesquisar_Itens or services through
''' Pesquisar_Servicos, chosen by the caption of the selected tab. Selecionar writes the first cell
''' of the current row into the shared Codigo_Pesquisado and closes the form. The form shares
''' frm_Chamou, frm_Nome, Codigo_Filial, Codigo_Empresa and similar values with the rest of the
''' program, and it clears frm_Chamou and frm_Nome when it closes.
''' </summary>
Public Class frm_PesqOrcamentos

    ''' <summary>
    ''' Stays False while Pesquisar rebinds the main grid, so the SelectionChanged and tab-click
    ''' handlers skip reloading the Produtos items during binding. It is set back to True after
    ''' binding, and also in the catch block so a failed search does not keep item loading blocked.
    ''' </summary>
    Private X_Pesquisou As Boolean = False

#Region " Rotinas de Acesso ao Banco de Dados "

    ''' <summary>
    ''' Takes images by index from the main form's shared image list. Errors here go to a plain
    ''' message box rather than Trata_Erros.
    ''' </summary>
    Private Sub Carrega_Imagens()

        Try

            Nav_Bar.ImageList = frm_Principal.img_Menus

            btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_MultiSelecao.Image = frm_Principal.img_Menus.Images(11)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Sub

    ''' <summary>
    ''' Reached from the search button, from Enter in the text box, from the Cd_Pesquisar key and
    ''' from a change of match method. Each run creates a new DataSet and BindingSource, so the
    ''' previous results are replaced rather than merged.
    ''' </summary>
    Private Sub Pesquisar()

        Try

            ' Falls back to frm_Nome so the caller-specific filter below and the caller switch in
            ' Selecionar have a caller name to test.
            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            Dim X_Pesquisa As String
            Dim X_SQL As String
            Dim X_DataSet As New DataSet
            Dim X_BindSource As New BindingSource()

            ' When Get_Texto_Pesquisa returns False, the method exits before any query or status
            ' change.
            If Get_Texto_Pesquisa(txt_Texto, False) = False Then
                Exit Sub
            End If

            ' Doubling single quotes keeps the typed text inside the SQL string literal, for
            ' example abc'd becomes abc''d. Only the LIKE branches use this escaped copy.
            Dim X_Texto As String = Replace(txt_Texto.Text, "'", "''")

            ' The always-true baseline lets every later condition be appended with " AND ". Its >
            ' 0 test also means a code of 0 can never match.
            X_Pesquisa = "(CD_ORCAMENTO > 0)"

            X_Pesquisa = X_Pesquisa & " AND (CD_FILIAL = " & Codigo_Filial & ") AND (CD_EMPRESA = " & Codigo_Empresa & ")"

            ' When the caller is frm_Importar_DAV, rows are listed only if X_PERMITIR_GERAR_CUPOM
            ' is null or 1.
            If frm_Chamou = "frm_Importar_DAV" Then
                X_Pesquisa = X_Pesquisa & " AND (X_PERMITIR_GERAR_CUPOM IS NULL OR X_PERMITIR_GERAR_CUPOM = 1)"
            End If

            ' With blank text, only the baseline, branch, company and caller filters apply, so
            ' every quote of the branch and company is listed.
            If Trim(txt_Texto.Text) <> "" Then
                ' The field index selects the column: 0 the quote code, 1 DS_EMPRESA, 2
                ' DS_ENTIDADE, 3 DS_ENTIDADE_DIGITADA and 4 DT_EMISSAO. Any other index adds no
                ' condition.
                Select Case cmb_Campos.SelectedIndex
                    Case 0
                        ' Val reads only the leading number, so "12ab" searches code 12 and "abc"
                        ' gives 0, which the baseline excludes, leaving no rows.
                        X_Pesquisa = X_Pesquisa & " AND (CD_ORCAMENTO =" & Val(txt_Texto.Text) & ")"
                    Case 1
                        ' Method index 0 matches a prefix ('abc%'). Any other index matches the
                        ' text anywhere ('%abc%').
                        If Me.cmb_Metodo.SelectedIndex = 0 Then
                            X_Pesquisa = X_Pesquisa & " AND (DS_EMPRESA Like '" & X_Texto & "%')"
                        Else
                            X_Pesquisa = X_Pesquisa & " AND (DS_EMPRESA Like '%" & X_Texto & "%')"
                        End If
                    Case 2
                        If Me.cmb_Metodo.SelectedIndex = 0 Then
                            X_Pesquisa = X_Pesquisa & " AND (DS_ENTIDADE Like '" & X_Texto & "%')"
                        Else
                            X_Pesquisa = X_Pesquisa & " AND (DS_ENTIDADE Like '%" & X_Texto & "%')"
                        End If
                    Case 3
                        If Me.cmb_Metodo.SelectedIndex = 0 Then
                            X_Pesquisa = X_Pesquisa & " AND (DS_ENTIDADE_DIGITADA Like '" & X_Texto & "%')"
                        Else
                            X_Pesquisa = X_Pesquisa & " AND (DS_ENTIDADE_DIGITADA Like '%" & X_Texto & "%')"
                        End If
                    Case 4
                        ' When Format_Data rejects the text, the method exits. Otherwise CDate
                        ' parses the text and it is rewritten as year-month-day for CONVERT style
                        ' 102, so DT_EMISSAO must equal that date exactly.
                        If Format_Data(txt_Texto, txt_Texto.Text) = False Then
                            Exit Sub
                        End If
                        X_Pesquisa = X_Pesquisa & " AND DT_EMISSAO = CONVERT(DATETIME, '" & Format(CDate(txt_Texto.Text), "yyyy-MM-dd") & "', 102)"
                End Select
            End If

            ' This runs after the field switch, whichever field was chosen. Monta_Filtro_Like
            ' receives the whole clause built so far together with the text box.
            If cmb_Metodo.SelectedIndex = 1 Then
                X_Pesquisa = Monta_Filtro_Like(X_Pesquisa, txt_Texto)
            End If

            ' Tipo_Pesquisa_Orcamentos = 1 adds CD_STATUS = 1 outside the built clause, and any
            ' other value lists every status. Both queries return the same columns with the
            ' highest codes first.
            If Tipo_Pesquisa_Orcamentos = 1 Then
                X_SQL = "SELECT CD_ORCAMENTO, CD_FILIAL, DS_ENTIDADE, DT_EMISSAO, CD_STATUS, VL_TOTAL, VL_TOTAL_LIQUIDO, DS_ENTIDADE_DIGITADA" &
                        " FROM DBO.SEL_ORCAMENTOS WHERE (" & X_Pesquisa & ") AND CD_STATUS = 1 ORDER BY CD_ORCAMENTO DESC"
            Else
                X_SQL = "SELECT CD_ORCAMENTO, CD_FILIAL, DS_ENTIDADE, DT_EMISSAO, CD_STATUS, VL_TOTAL, VL_TOTAL_LIQUIDO, DS_ENTIDADE_DIGITADA" &
                        " FROM DBO.SEL_ORCAMENTOS WHERE (" & X_Pesquisa & ") ORDER BY CD_ORCAMENTO DESC"
            End If

            sta_Info.Text = "Aguarde... Pesquisando Dados."
            Loading_Inicia()

            ' Lowered before binding because assigning the data source raises SelectionChanged on
            ' the grid.
            Me.X_Pesquisou = False
            Set_Data_Pesquisa(X_SQL, X_DataSet, "SEL_ORCAMENTOS", 0)

            ' One BindingSource feeds both the navigation bar and the grid, so moving with the bar
            ' changes the grid's current row. The table name in DataMember must be the same one
            ' passed to Set_Data_Pesquisa.
            X_BindSource.DataSource = X_DataSet
            X_BindSource.DataMember = X_DataSet.Tables("SEL_ORCAMENTOS").TableName

            Nav_Bar.BindingSource = X_BindSource
            dgv_Pesquisa.DataSource = X_BindSource

            ' When nothing is found, only the message is shown. The detail grids are not
            ' requeried, so they keep whatever they showed before.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & Chr(13) &
                      "Verifique seus Critérios de Pesquisa.", vbInformation, My.Application.Info.Title)
            Else

                dgv_Pesquisa.Focus()

                ' The detail query is picked by the tab's visible caption, so renaming a tab
                ' caption stops its detail from loading here and in the grid and tab handlers.
                Select Case tab_Principal.SelectedTab.Text

                    Case "Produtos"
                        Call Pesquisar_Itens()

                    Case "Serviços"
                        Call Pesquisar_Servicos()

                End Select

            End If

            Me.X_Pesquisou = True
            Loading_Fim()
            X_Pesquisa = ""
            X_SQL = ""

            sta_Info.Text = "Pronto."

        Catch ex As Exception
            ' Restored in the catch block too, so a failed search does not block later item
            ' reloads.
            Me.X_Pesquisou = True
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Loads the item lines of the quote in the current row of the main grid. With an empty main
    ''' grid it queries code 0, which returns no rows and so empties the items grid.
    ''' </summary>
    Private Sub Pesquisar_Itens()

        Try

            Dim X_Pesquisa As String
            Dim X_SQL As String
            Dim X_DataSet As New DataSet
            Dim X_BindSource As New BindingSource

            If dgv_Pesquisa.RowCount > 0 Then
                ' The cell value is concatenated unquoted, so the condition works only while
                ' CD_ORCAMENTO holds a number.
                X_Pesquisa = "(CD_ORCAMENTO = " & dgv_Pesquisa.CurrentRow.Cells("CD_ORCAMENTO").Value & ")"
            Else
                X_Pesquisa = "(CD_ORCAMENTO = 0)"
            End If

            st_Pesquisa.Text = "Aguarde... Pesquisando Itens."

            ' Lets the status label repaint before the query blocks the UI thread. It also lets
            ' other queued events run at this point.
            Application.DoEvents()

            ' VL_LIQUIDO is computed in the query, for example a VL_TOTAL of 100 with a
            ' VL_DESCONTO of 15 gives 85.
            X_SQL = "SELECT CD_ITEM, CD_MATERIAL, CD_IDENTIFICACAO, DS_MATERIAL," &
                    " NR_ESTOQUE_ATUAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_DESCONTO," &
                    " (VL_TOTAL - VL_DESCONTO) AS VL_LIQUIDO" &
                    " FROM DBO.SEL_ORCAMENTOS_ITENS_PESQUISA WHERE (" & X_Pesquisa & ") ORDER BY CD_ORCAMENTO"

            ' Set_Data_Pesquisa fills a table under the given name, and the DataMember line below
            ' looks up that same name.
            Set_Data_Pesquisa(X_SQL, X_DataSet, "SEL_ORCAMENTOS_ITENS_PESQUISA", 0)

            X_BindSource.DataSource = X_DataSet
            X_BindSource.DataMember = X_DataSet.Tables("SEL_ORCAMENTOS_ITENS_PESQUISA").TableName

            dgv_Pesquisa_Itens.DataSource = X_BindSource

            X_Pesquisa = ""
            X_SQL = ""

            st_Pesquisa.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Same steps as Pesquisar_Itens, but reads TBL_ORCAMENTOS_SERVICOS with no ORDER BY, so the
    ''' row order is whatever the database returns.
    ''' </summary>
    Private Sub Pesquisar_Servicos()

        Try

            Dim X_Pesquisa As String
            Dim X_SQL As String
            Dim X_DataSet As New DataSet
            Dim X_BindSource As New BindingSource()

            If dgv_Pesquisa.RowCount > 0 Then
                X_Pesquisa = "(CD_ORCAMENTO = " & dgv_Pesquisa.CurrentRow.Cells("CD_ORCAMENTO").Value & ")"
            Else
                X_Pesquisa = "(CD_ORCAMENTO = 0)"
            End If

            st_Pesquisa.Text = "Aguarde... Pesquisando Serviços."

            Application.DoEvents()

            X_SQL = "SELECT CD_ORCAMENTO, CD_SERVICO, DS_SERVICO, DS_UNIDADE, NR_QUANTIDADE," &
                    " VL_UNITARIO, VL_TOTAL FROM DBO.TBL_ORCAMENTOS_SERVICOS WHERE (" & X_Pesquisa & ")"

            Set_Data_Pesquisa(X_SQL, X_DataSet, "TBL_ORCAMENTOS_SERVICOS", 0)

            X_BindSource.DataSource = X_DataSet
            X_BindSource.DataMember = X_DataSet.Tables("TBL_ORCAMENTOS_SERVICOS").TableName

            dgv_Pesquisa_Servico.DataSource = X_BindSource

            X_Pesquisa = ""
            X_SQL = ""

            st_Pesquisa.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub Multi_Selecao()

        Try

            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

            sta_Info.Text = "Aguarde... Selecionando Dados."

            Select Case frm_Chamou

                Case ""

            End Select

            Me.Close()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Hands the chosen code back through the shared Codigo_Pesquisado only when the caller is one
    ''' of the three listed forms. For any other caller the form closes without writing it.
    ''' </summary>
    Private Sub Selecionar()

        Try

            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

            sta_Info.Text = "Aguarde... Selecionando Dados."
            Application.DoEvents()

            Select Case frm_Chamou

                Case "frm_Orcamentos",
                     "frm_Orcamentos_Balcao",
                     "frm_Importar_DAV"
                    ' Reads the first cell of the current row. If CLng cannot convert it, the
                    ' catch block runs and Me.Close is skipped, so the form stays open.
                    Codigo_Pesquisado = CLng(dgv_Pesquisa.CurrentRow.Cells(0).Value())

            End Select

            Me.Close()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Columns are looked up by their grid names, which differ from some query fields
    ''' (CD_MATERIAL_ITEM, VL_TOTAL_ITEM). A missing name throws and skips every alignment after it.
    ''' Turning off AutoGenerateColumns means binding shows only the columns defined on the grid,
    ''' not one per query field.
    ''' </summary>
    Private Sub Alinha_Header()

        Try

            dgv_Pesquisa.Columns("CD_ORCAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("CD_FILIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("CD_STATUS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("DT_EMISSAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("VL_TOTAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa.Columns("VL_TOTAL_LIQUIDO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa.AutoGenerateColumns = False

            dgv_Pesquisa_Itens.Columns("CD_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa_Itens.Columns("CD_MATERIAL_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa_Itens.Columns("NR_QUANTIDADE_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa_Itens.Columns("NR_ESTOQUE_ATUAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa_Itens.Columns("VL_UNITARIO_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa_Itens.Columns("VL_DESCONTO_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa_Itens.Columns("VL_LIQUIDO_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa_Itens.Columns("VL_TOTAL_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa_Itens.AutoGenerateColumns = False

            dgv_Pesquisa_Servico.Columns("CD_SERVICO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa_Servico.Columns("NR_QUANTIDADE_SERVICO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa_Servico.Columns("VL_UNITARIO_SERVICO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa_Servico.Columns("VL_TOTAL_SERVICO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa_Servico.AutoGenerateColumns = False

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Shows a hint in st_Pesquisa for fields 0 to 2. For other field indices the label keeps its
    ''' previous text.
    ''' </summary>
    Private Sub txt_Texto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Texto.GotFocus

        Try

            Call ComFocus(txt_Texto, "", 0)

            Select Case cmb_Campos.SelectedIndex
                Case 0
                    st_Pesquisa.Text = "Código do Orçamento."
                Case 1
                    st_Pesquisa.Text = "Nome da Empresa."
                Case 2
                    st_Pesquisa.Text = "Nome da Entidade."
            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Clears the shared caller names so the next search form does not inherit this caller.
    ''' </summary>
    Private Sub frm_PesqOrcamentos_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            frm_Nome = ""
            frm_Chamou = ""
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqOrcamentos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Try

            ' Searches on the shared Cd_Pesquisar key only when Shift is not held. Form-level key
            ' events see keys typed in child controls only when the form's KeyPreview is on.
            If e.KeyCode = Cd_Pesquisar And e.Shift = vbFalse Then
                e.Handled = False
                Pesquisar()
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub frm_PesqOrcamentos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

        Try

            ' Enter (13) is marked handled so its key press goes no further, and ESC (27) closes
            ' the form.
            Select Case Asc(e.KeyChar)

                Case 13
                    e.Handled = True

                Case 27 'ESC
                    Me.Close()

            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Texto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Texto.KeyDown

        Try

            If e.KeyCode = Keys.Return Then
                Pesquisar()
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Texto_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Texto.KeyPress

        Try

            ' Each typed character passes through Numeros for the code field and through Letras
            ' for the name fields. Fields 3 and 4 accept input unfiltered.
            Select Case cmb_Campos.SelectedIndex

                Case 0 'CODIGO
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

                Case 1, 2 'EMPRESA / ENTIDADE
                    e.KeyChar = CChar(Letras(e.KeyChar))

            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Repeats the search with the new method only when there is text. That is why restoring the
    ''' method in the Shown handler triggers no query.
    ''' </summary>
    Private Sub cmb_Metodo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_Metodo.SelectedIndexChanged

        Try
            If Trim(txt_Texto.Text) <> "" Then
                Call Pesquisar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' The code field disables the method choice. Changing the field always clears the text, so
    ''' stale text is not searched against the new column.
    ''' </summary>
    Private Sub cmb_Campos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_Campos.SelectedIndexChanged

        Try

            Select Case cmb_Campos.SelectedIndex

                Case 0 'CODIGO
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True

            End Select

            txt_Texto.Text = ""
            txt_Texto.Focus()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Texto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Texto.LostFocus

        Try

            Call SemFocus(txt_Texto, 1)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Aligns the headers on Load, before the Shown handler restores the field and method choices.
    ''' </summary>
    Private Sub frm_PesqOrcamentos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Call Alinha_Header()
    End Sub

    ''' <summary>
    ''' Runs the setup steps in a fixed order: images, menu tips and saved form settings, then the
    ''' caller fallback, then the field and method indices. Setting the field index fires its
    ''' handler, which clears the text, so the method change that follows finds no text and does not
    ''' search.
    ''' </summary>
    Private Sub frm_PesqOrcamentos_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        Try

            Call Carrega_Imagens()
            Call Dicas_BarraMenu(Me, Nav_Bar)
            Call Carrega_Configuracoes_Formulario(Me)

            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            cmb_Campos.SelectedIndex = Codigo_Campo
            ' X_Metodo is converted to an Int32 index, so its value must fall within the method
            ' combo's item range.
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)
            dgv_Pesquisa.Refresh()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

#Region " Botões de Acesso "

    Private Sub btn_Pesquisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Pesquisar.Click
        Try
            Call Pesquisar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_MultiSelecao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_MultiSelecao.Click
        Try
            Call Selecionar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            Me.Close()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' A click reloads the detail of the current row for whichever tab is showing.
    ''' </summary>
    Private Sub dgv_Pesquisa_Click(sender As Object, e As EventArgs) Handles dgv_Pesquisa.Click

        If dgv_Pesquisa.RowCount <= 0 Then
            Exit Sub
        End If

        Select Case tab_Principal.SelectedTab.Text

            Case "Produtos"
                Call Pesquisar_Itens()

            Case "Serviços"
                Call Pesquisar_Servicos()

        End Select

    End Sub

    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick

        Call Selecionar()

    End Sub

    ''' <summary>
    ''' Tints the whole row from the status text: "2" gives ButtonFace and "4" gives MistyRose. The
    ''' color is never reset here, so a row keeps its tint until the grid is rebound.
    ''' </summary>
    Private Sub dgv_Pesquisa_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgv_Pesquisa.CellFormatting

        Try

            If dgv_Pesquisa.Columns(e.ColumnIndex).Name = "CD_STATUS" Then
                If e.Value IsNot Nothing Then
                    Select Case e.Value.ToString
                        Case "2"
                            dgv_Pesquisa.Rows(e.RowIndex).
                                    DefaultCellStyle.BackColor = SystemColors.ButtonFace
                        Case "4"
                            dgv_Pesquisa.Rows(e.RowIndex).
                                    DefaultCellStyle.BackColor = Color.MistyRose
                    End Select
                End If
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Enter on the grid picks the current row, the same as a double-click or the selection button.
    ''' </summary>
    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown

        Try
            If e.KeyCode = Keys.Return Then
                Call Selecionar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Fires while Pesquisar is binding. The Produtos branch waits for X_Pesquisou, while the
    ''' Serviços branch queries on every change.
    ''' </summary>
    Private Sub dgv_Pesquisa_SelectionChanged(sender As Object, e As EventArgs) Handles dgv_Pesquisa.SelectionChanged

        If dgv_Pesquisa.RowCount <= 0 Then
            Exit Sub
        End If

        Select Case tab_Principal.SelectedTab.Text

            Case "Produtos"
                If Me.X_Pesquisou = True Then
                    Call Pesquisar_Itens()
                End If

            Case "Serviços"
                Call Pesquisar_Servicos()

        End Select

    End Sub

    ''' <summary>
    ''' Reloads the detail for the newly shown tab, under the same X_Pesquisou rule as the selection
    ''' handler.
    ''' </summary>
    Private Sub tab_Principal_Click(sender As Object, e As EventArgs) Handles tab_Principal.Click

        If dgv_Pesquisa.RowCount <= 0 Then
            Exit Sub
        End If

        Select Case tab_Principal.SelectedTab.Text

            Case "Produtos"
                If Me.X_Pesquisou = True Then
                    Call Pesquisar_Itens()
                End If

            Case "Serviços"
                Call Pesquisar_Servicos()

        End Select

    End Sub

End Class

''' <summary>
''' Search dialog that lists document-library records (code, file name, folder) from
''' SEL_BIBLIOTECA_DOCUMENTOS, limited to those linked to the record open on the calling form, and
''' hands the chosen code back. On Shown it loads images and saved settings, defaults frm_Chamou to
''' frm_Nome and sets both combos from Codigo_Campo and X_Metodo. Pesquisar builds a WHERE filter
''' from the caller's code and the typed text, fills a DataSet and binds it to the grid and the
''' navigator through one BindingSource. Selecionar writes the current row's CD_ARQUIVO into
''' Codigo_Pesquisado and closes. FormClosed clears frm_Nome and frm_Chamou, so frm_Nome has to be
''' set again before each opening.
''' </summary>
Public Class frm_PesqImportar_Arquivos

    Private Sub Carrega_Imagens()
        Try
            'IMAGENS DA TOOLBAR
            Nav_Bar.ImageList = frm_Principal.img_Menus

            ' The numbers are positions in frm_Principal.img_Menus; if an index is outside the
            ' list, the exception goes to Trata_Erros and the remaining buttons keep no image.
            btn_Pesquisar.Image = frm_Principal.img_Menus.Images.Item(3)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images.Item(7)
            btn_MultiSelecao.Image = frm_Principal.img_Menus.Images.Item(11)

            btn_Informacao.Image = frm_Principal.img_Menus.Images.Item(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images.Item(9)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


    Private Sub Pesquisar()
        Try

            ' Repeats the default that Shown applies, so frm_Chamou is filled even when a search
            ' runs first.
            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome

            End If

            Dim Ds_Pesquisa As New DataSet
            Dim StrSQL, FiltroSQL As String
            Dim Bs_Produto As New BindingSource

            ' Leaves without querying when Get_Texto_Pesquisa rejects the content of the text box.
            If Not Get_Texto_Pesquisa(txt_Texto, False) Then
                Exit Sub
            End If

            ' A base term that each later condition can follow with " AND ", with no check for
            ' which term comes first.
            FiltroSQL = "(CD_ARQUIVO > 0)"


            ' Each case keeps only rows whose CD_REFERENCIA is the code shown on the caller and
            ' whose DS_FORM is the caller's name. For example, frm_Clientes showing "125" adds
            ' "AND (CD_REFERENCIA = 125) AND (DS_FORM = 'frm_Clientes')". A non-numeric code
            ' becomes 0 through Val. A frm_Nome with no case adds no restriction.
            Select Case frm_Nome

                Case "frm_Orcamentos"
                    FiltroSQL += " AND (CD_REFERENCIA = " & CLng(Val(frm_Orcamentos.lbl_Cod.Text)) & ") AND (DS_FORM = '" & frm_Nome & "')"

                Case "frm_Orcamentos_Balcao"
                    FiltroSQL += " AND (CD_REFERENCIA = " & CLng(Val(frm_Orcamentos_Balcao.lbl_Cod.Text)) & ") AND (DS_FORM = '" & frm_Nome & "')"

                Case "frm_Clientes"
                    FiltroSQL += " AND (CD_REFERENCIA = " & CLng(Val(frm_Clientes.lbl_Cod.Text)) & ") AND (DS_FORM = '" & frm_Nome & "')"

                Case "frm_Notas_Faturamento"
                    FiltroSQL += " AND (CD_REFERENCIA = " & CLng(Val(frm_Notas_Faturamento.lbl_Cod.Text)) & ") AND (DS_FORM = '" & frm_Nome & "')"

                Case "frm_Outras_Notas"
                    FiltroSQL += " AND (CD_REFERENCIA = " & CLng(Val(frm_Outras_Notas.lbl_Cod.Text)) & ") AND (DS_FORM = '" & frm_Nome & "')"

                Case "frm_Ordem_Servico"
                    ' This caller's code is read from txt_Codigo, not from lbl_Cod as in the other
                    ' cases.
                    FiltroSQL += " AND (CD_REFERENCIA = " & CLng(Val(frm_Ordem_Servico.txt_Codigo.Text)) & ") AND (DS_FORM = '" & frm_Nome & "')"

                Case "frm_Pre_Venda"
                    FiltroSQL += " AND (CD_REFERENCIA = " & CLng(Val(frm_Pre_Venda.lbl_Cod.Text)) & ") AND (DS_FORM = '" & frm_Nome & "')"

            End Select

            ' Blank or whitespace-only text adds no field condition, so every row allowed by the
            ' caller filter is listed.
            If Trim(txt_Texto.Text) <> "" Then
                Select Case cmb_Campos.SelectedIndex
                    Case 0
                        ' Val reads leading digits, so "12a" searches code 12 and text with no
                        ' leading digits searches code 0.
                        FiltroSQL += " AND (CD_ARQUIVO =" & CLng(Val(txt_Texto.Text)) & ")"

                    Case 1
                        ' Method index 0 matches names that start with the text (text%), any other
                        ' index matches names that contain it (%text%). Quotes are doubled, so
                        ' O'Brien becomes O''Brien inside the SQL literal.
                        If cmb_Metodo.SelectedIndex = 0 Then
                            FiltroSQL += " AND (DS_ARQUIVO Like '" & Replace(txt_Texto.Text, "'", "''") & "%')"
                        Else
                            FiltroSQL += " AND (DS_ARQUIVO Like '%" & Replace(txt_Texto.Text, "'", "''") & "%')"
                        End If

                    Case 2
                        If cmb_Metodo.SelectedIndex = 0 Then
                            FiltroSQL += " AND (DS_PASTA Like '" & Replace(txt_Texto.Text, "'", "''") & "%')"
                        Else
                            FiltroSQL += " AND (DS_PASTA Like '%" & Replace(txt_Texto.Text, "'", "''") & "%')"
                        End If
                End Select

            End If

            ' Only the second method passes the filter built so far, together with the text box,
            ' through Monta_Filtro_Like. This also happens when the code field is selected.
            If cmb_Metodo.SelectedIndex = 1 Then
                FiltroSQL = Monta_Filtro_Like(FiltroSQL, txt_Texto)
            End If

            ' Filtro_Binding_Source_Pesquisa gets the last chance to change the filter before it
            ' is wrapped in WHERE (...).
            FiltroSQL = Filtro_Binding_Source_Pesquisa(FiltroSQL)

            StrSQL = "SELECT CD_ARQUIVO, DS_ARQUIVO, DS_PASTA" &
                     " FROM DBO.SEL_BIBLIOTECA_DOCUMENTOS" &
                     " WHERE (" & FiltroSQL & ")" &
                     " ORDER BY CD_ARQUIVO"

            st_Pesquisa.Text = "Aguarde... Pesquisando Dados."
            ' DoEvents lets the status bar repaint the waiting message before the query blocks the
            ' UI thread.
            System.Windows.Forms.Application.DoEvents()
            Loading_Inicia()

            ' The DataSet table is named SEL_BIBLIOTECA_DOCUMENTOS, and the DataMember lookup
            ' below uses that same name, so the two must match.
            Call Set_Data_Pesquisa(StrSQL, Ds_Pesquisa, "SEL_BIBLIOTECA_DOCUMENTOS", 0)

            Bs_Produto.DataSource = Ds_Pesquisa
            Bs_Produto.DataMember = Ds_Pesquisa.Tables("SEL_BIBLIOTECA_DOCUMENTOS").TableName
            ' The user's saved sort is applied before binding, so the grid and the navigator show
            ' the same order.
            Ordenar_Dados_Configuracao_Usuario(Bs_Produto)

            ' The grid and the navigator share this BindingSource, so moving with the navigator
            ' changes the grid's CurrentRow, which Selecionar reads.
            Nav_Bar.BindingSource = Bs_Produto

            dgv_Pesquisa.DataSource = Bs_Produto

            ' Checked after binding; zero rows keeps focus in the search area and shows the
            ' notice.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & Chr(13) &
                       "Verifique seus Critérios de Pesquisa.",
                       MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If

            Call Loading_Fim()

            FiltroSQL = ""
            StrSQL = ""

            st_Pesquisa.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Multi_Selecao()
        Try

            ' An empty grid has no CurrentRow to use, so the form stays open.
            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            st_Pesquisa.Text = "Aguarde... Selecionando Dados."

            Select Case frm_Chamou
                Case ""
            End Select

            Me.Close()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Selecionar()
        Try

            ' The check keeps CurrentRow from being read while the grid has no rows.
            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            st_Pesquisa.Text = "Aguarde... Selecionando Dados."

            ' The value stays in Codigo_Pesquisado for the code that opened this dialog.
            Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells("CD_ARQUIVO").Value

            Me.Close()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Alinha_Header()
        Try

            ' The CD_ARQUIVO column must already exist at Load. Turning AutoGenerateColumns off
            ' then stops binding from adding a column for every DataSet field, so only the
            ' designed columns are shown.
            dgv_Pesquisa.Columns.Item("CD_ARQUIVO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            dgv_Pesquisa.AutoGenerateColumns = False

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqImportar_Arquivos_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try

            ' Both are cleared so the next opening does not inherit this caller. Shown and
            ' Pesquisar rebuild frm_Chamou from frm_Nome.
            frm_Nome = ""
            frm_Chamou = ""

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Texto.KeyDown
        Try

            ' Enter in the text box searches at once; Enter on the grid selects instead.
            If e.KeyCode = Keys.Enter Then
                Call Pesquisar()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqImportar_Arquivos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try

            Select Case e.KeyCode
                ' Cd_Pesquisar is the configured search key, and it searches only without Shift.
                ' The search button also reaches this case through SendKeys.
                Case Cd_Pesquisar
                    If e.Shift = 0 Then
                        e.Handled = False
                        Call Pesquisar()
                    End If

            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqImportar_Arquivos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Character 13 (Enter) is marked handled so it does nothing further here. Character 27
            ' (Esc) closes the dialog.
            Select Case Asc(e.KeyChar)
                Case 13
                    e.Handled = True
                Case 27
                    Me.Close()
            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Metodo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try

            ' A method change searches again only when there is text, so an empty box does not
            ' trigger a query.
            If Trim(txt_Texto.Text) <> "" Then
                Call Pesquisar()
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Campos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try

            ' Index 0 is an exact numeric code match, so the like-method combo does not apply and
            ' is disabled.
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select

            ' The old text is cleared because it may break the character rule of the newly
            ' selected field.
            txt_Texto.Text = ""
            txt_Texto.Focus()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try

            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' Numeros works on the character code and returns a code, so the char is
                    ' converted both ways. Letras takes and returns the char itself.
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

                Case 1, 2
                    e.KeyChar = Letras(e.KeyChar)
            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Texto.GotFocus
        Try
            ' ComFocus and SemFocus form a pair for entering and leaving the text box.
            ComFocus(txt_Texto, "", 0)

            Select Case cmb_Campos.SelectedIndex
                Case 0
                    sta_Info.Text = "Código do Arquivo/Documento."

                Case 1
                    sta_Info.Text = "Nome do Arquivo/Documento."

                Case 2
                    sta_Info.Text = "Nome da Pasta."

            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqImportar_Arquivos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load runs before Shown, so the grid columns are fixed before any search can bind data.
        Call Alinha_Header()
    End Sub

    Private Sub frm_PesqImportar_Arquivos_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try

            Call Carrega_Imagens()

            Dicas_BarraMenu(Me, Nav_Bar)

            Call Carrega_Configuracoes_Formulario(Me)

            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            ' Setting cmb_Campos fires its handler, which clears the text and enables or disables
            ' the method combo. Setting cmb_Metodo then fires its own handler, which finds empty
            ' text and so does not search on opening.
            cmb_Campos.SelectedIndex = Codigo_Campo
            cmb_Metodo.SelectedIndex = X_Metodo

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Texto.LostFocus
        Try
            SemFocus(txt_Texto, 1)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Pesquisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Pesquisar.Click
        Try

            ' The button sends the configured key as a keystroke, so it goes through the form's
            ' KeyDown and its Shift check instead of calling Pesquisar directly.
            ' Busca_Descricao_Tecla turns the key code into the name SendKeys expects inside
            ' braces.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_MultiSelecao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_MultiSelecao.Click
        Try

            ' This button returns only the current row, the same as a double-click or Enter on the
            ' grid.
            Call Selecionar()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try

            Me.Close()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub dgv_Pesquisa_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgv_Pesquisa.DoubleClick
        ' No Try here, because Selecionar catches its own errors.
        Call Selecionar()
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try

            If e.KeyCode = Keys.Enter Then
                Call Selecionar()
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Informacao.Click
        Try

            ' Passes both the table name and the view name that the search queries.
            Call Informacao_Tabelas(Me,
                                    "TBL_BIBLIOTECA_DOCUMENTOS",
                                    "SEL_BIBLIOTECA_DOCUMENTOS")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
End Class

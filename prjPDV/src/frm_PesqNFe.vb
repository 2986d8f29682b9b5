''' <summary>
''' Searches NF-e records whose key is exactly 44 characters and links the chosen ones to the note
''' whose code is shown in frm_Outras_Notas.lbl_Cod. Pesquisar builds a WHERE filter from the chosen
''' field and the typed text, runs it over two views joined by UNION, and binds the result to
''' dgv_Pesquisa. Double-clicking a result inserts it into TBL_NOTAS_EMITIDAS_NFE_REFERENCIADA
''' unless that note already has that key, and a context menu deletes a link. Carrega_GridNF reloads
''' the linked list after each change. Nav_Bar follows whichever grid was bound last. The shared
''' frm_Chamou, frm_Nome, Codigo_Campo and X_Metodo values are read when the form is shown, and the
''' first two are cleared when it closes.
''' </summary>
Public Class frm_PesqNFe

    Private Sub Carrega_Imagens()
        Try

            ' The navigator takes its icons from the main form's image list, so the indexes below
            ' are positions in that shared list. An index past its end throws, and the handler
            ' below catches it.
            Me.Nav_Bar.ImageList = frm_Principal.img_Menus

            '**********************
            '*** Carrega Imagens ***
            '**********************
            Me.btn_Pesquisar.Image = frm_Principal.img_Menus.Images.Item(3)
            Me.btn_Ajuda.Image = frm_Principal.img_Menus.Images.Item(7)
            Me.btn_MultiSelecao.Image = frm_Principal.img_Menus.Images.Item(11)
            Me.btn_Informacao.Image = frm_Principal.img_Menus.Images.Item(8)
            Me.btn_Sair.Image = frm_Principal.img_Menus.Images.Item(9)
        Catch ex As Exception
            ' Each handler in this form passes the exception text plus the running method's name
            ' to Trata_Erros, so the error report shows which routine failed.
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Pesquisar()
        Try
            Dim Ky_Pesquisa As String

            ' Falls back to frm_Nome when no caller name was set, which is the same rule the Shown
            ' handler applies.
            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            Dim Ds_Registros As New DataSet
            Dim Bs_Barra_Nav As New BindingSource
            Dim Query_Sql As String

            ' Removes single quotes so the text cannot end the quoted literal built for the key
            ' search early.
            txt_Texto.Text = Replace(txt_Texto.Text, "'", "")

            ' When Get_Texto_Pesquisa returns False the search stops here, before any query runs
            ' or the grid is rebound.
            If Not Get_Texto_Pesquisa(txt_Texto, False) Then
                Exit Sub
            End If

            ' The base condition NR_DOCUMENTO > 0 is always present, so any extra condition can be
            ' appended with a plain " AND".
            Query_Sql = "(NR_DOCUMENTO > 0)"
            If Trim(txt_Texto.Text) <> "" Then
                Select Case cmb_Campos.SelectedIndex
                    Case 0
                        Dim Nr_Documento As Long
                        ' Parses with the invariant culture and allows surrounding spaces. For
                        ' example, " 123 " gives "(NR_DOCUMENTO > 0) AND (NR_DOCUMENTO =123)".
                        If Long.TryParse(txt_Texto.Text, System.Globalization.NumberStyles.AllowLeadingWhite Or System.Globalization.NumberStyles.AllowTrailingWhite, System.Globalization.CultureInfo.InvariantCulture, Nr_Documento) Then
                            Query_Sql = Query_Sql & " AND (NR_DOCUMENTO =" & Nr_Documento.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"
                        Else
                            ' Text that is not a whole number, such as "12a", adds a condition
                            ' that is never true. The query then returns no rows instead of
                            ' failing on bad SQL.
                            Query_Sql = Query_Sql & " AND (1 = 0)"
                        End If
                    Case 1
                        ' Matches keys that begin with the typed text. For example, typing "3519"
                        ' finds every stored key starting with those four characters.
                        Query_Sql = Query_Sql & " AND (NR_CHAVE_NFE Like '" & txt_Texto.Text & "%')"
                End Select
            End If

            ' cmb_Metodo is disabled for fields 0 and 1, but its index still counts here. A value
            ' of 1 restored in the Shown handler therefore still sends the filter through
            ' Monta_Filtro_Like.
            If Me.cmb_Metodo.SelectedIndex = 1 Then
                Query_Sql = Monta_Filtro_Like(Query_Sql, Me.txt_Texto)
            End If

            ' The same filter is applied to both views, and each row is tagged 'NFV' or 'NFO' by
            ' its source. UNION drops rows that are identical in all five columns, and the ORDER
            ' BY sorts the combined result by document number.
            Dim sql_txt As String = "SELECT 'NFV' AS DS_ORIGEM, DS_CLIENTE AS DS_ENTIDADE, " _
                                  & " DT_EMISSAO, NR_DOCUMENTO, NR_CHAVE_NFE" _
                                  & " FROM DBO.SEL_NOTAS_FATURAMENTO WHERE (" & Query_Sql & ")" _
                                  & " AND LEN(NR_CHAVE_NFE) = 44" _
                                  & " UNION" _
                                  & " SELECT 'NFO' AS DS_ORIGEM, DS_ENTIDADE,               " _
                                  & " DT_EMISSAO, NR_DOCUMENTO, NR_CHAVE_NFE" _
                                  & " FROM DBO.SEL_NOTAS_EMITIDAS    WHERE (" & Query_Sql & ")" _
                                  & " AND LEN(NR_CHAVE_NFE) = 44" _
                                  & " ORDER BY NR_DOCUMENTO"

            st_Pesquisa.Text = "Aguarde... Pesquisando Dados."
            ' DoEvents lets the status text repaint before the query blocks the UI thread.
            System.Windows.Forms.Application.DoEvents()

            Call Loading_Inicia()

            ' Set_Data_Pesquisa fills Ds_Registros from the built SQL. The binding below reads the
            ' first table by position, so it does not depend on the name passed here.
            Call Set_Data_Pesquisa(sql_txt, Ds_Registros, "SEL_NOTAS_FATURAMENTO", 0)

            Bs_Barra_Nav.DataSource = Ds_Registros
            Bs_Barra_Nav.DataMember = Ds_Registros.Tables(0).TableName
            ' Points the navigator at the search results. Carrega_GridNF later rebinds it to the
            ' linked-notes table.
            Me.Nav_Bar.BindingSource = Bs_Barra_Nav

            dgv_Pesquisa.DataSource = Bs_Barra_Nav

            ' RowCount is checked after binding, so zero means the query matched nothing and the
            ' user is told to change the criteria.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr & _
                       "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If

            Call Loading_Fim()

            Query_Sql = String.Empty

            Ky_Pesquisa = String.Empty

            st_Pesquisa.Text = "Pronto."

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the NF-e keys already linked to the current note into the lower grid. It is called on
    ''' form load and again after every insert or delete.
    ''' </summary>
    Private Sub Carrega_GridNF()
        Try

            Dim Ds_Registros As New DataSet
            Dim Bs_Barra_Nav As New BindingSource
            Dim query_sql As String
            Dim Sql_txt As String

            ' OleDb parameters are positional, so the single ? is filled by the one parameter
            ' added below, whatever name it is given.
            query_sql = "SELECT * FROM DBO.TBL_NOTAS_EMITIDAS_NFE_REFERENCIADA" _
                      & " WHERE CD_NOTA  = ?"

            st_Pesquisa.Text = "Aguarde... Pesquisando Dados."

            Call Loading_Inicia()

            ' The adapter is built from the connection string rather than from CnBanco itself.
            ' Fill opens and closes its own connection for this read.
            Dim Dta_Registros = New OleDb.OleDbDataAdapter(query_sql, CnBanco.ConnectionString)
            ' The note code comes from the label on frm_Outras_Notas, so that form must already
            ' hold the code before this form loads.
            Dta_Registros.SelectCommand.Parameters.AddWithValue("CD_NOTA", frm_Outras_Notas.lbl_Cod.Text)

            Dta_Registros.Fill(Ds_Registros, "TBL_NOTAS_EMITIDAS_NFE_REFERENCIADA")

            Bs_Barra_Nav.DataSource = Ds_Registros
            Bs_Barra_Nav.DataMember = Ds_Registros.Tables("TBL_NOTAS_EMITIDAS_NFE_REFERENCIADA").TableName

            ' Rebinding here moves the navigator from the search results to the linked list. After
            ' an insert or delete it therefore pages this grid.
            Me.Nav_Bar.BindingSource = Bs_Barra_Nav

            dgv_Detalhamento_NFReferenciada.DataSource = Bs_Barra_Nav

            Call Loading_Fim()

            Sql_txt = String.Empty
            query_sql = String.Empty

            st_Pesquisa.Text = "Pronto."

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form when the search grid has rows. The caller name is checked, but no case
    ''' performs any extra action.
    ''' </summary>
    Private Sub Multi_Selecao()
        Try

            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If
            'Seleciona os Registros de acordo com as
            'Opções Selecionadas no Formulário

            st_Pesquisa.Text = "Aguarde... Selecionando Dados."

            Select Case frm_Chamou
                Case ""
            End Select

            Me.Close()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same steps as Multi_Selecao: it does nothing when the grid is empty and otherwise
    ''' closes the form. Both the toolbar button and the Enter key in the grid use it.
    ''' </summary>
    Private Sub Selecionar()
        Try

            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If
            'Seleciona um Registro de acordo com as
            'Opções Selecionadas no Formulário

            st_Pesquisa.Text = "Aguarde... Selecionando Dados."

            Select Case frm_Chamou
                Case ""
            End Select

            Me.Close()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Alinha_Header()
        Try

            ' This needs column 0 to exist already, so it relies on designer-defined columns,
            ' since no data is bound yet when Load calls it.
            dgv_Pesquisa.Columns.Item(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            ' With auto-generation off, later binding fills only the columns defined in the
            ' designer and adds none for the other query fields.
            dgv_Pesquisa.AutoGenerateColumns = False

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Texto.GotFocus
        Try

            ' ComFocus receives the box when it gets focus, and the status bar then shows a hint
            ' for the selected search field.
            Call ComFocus(txt_Texto, "", 0)

            Select Case cmb_Campos.SelectedIndex
                Case 0
                    st_Pesquisa.Text = "Número da Nota Fiscal."
                Case 1
                    st_Pesquisa.Text = "Chave da NF-e."
            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqNFe_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try

            ' Clears the shared caller names so the next opening of a search form starts with no
            ' leftover caller.
            frm_Nome = String.Empty
            frm_Chamou = String.Empty

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqNFe_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try

            ' Asc returns the character code, which equals the Keys values for Enter (13) and
            ' Escape (27). Enter is swallowed and Escape closes the form.
            Select Case Asc(e.KeyChar)
                Case System.Windows.Forms.Keys.Enter
                    e.Handled = True
                Case System.Windows.Forms.Keys.Escape
                    Me.Close()
            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Texto.KeyDown
        Try

            ' Enter in the search box runs the query directly, without using the toolbar button.
            If e.KeyCode = Keys.Enter Then
                Pesquisar()
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try

            ' For both search fields, each typed character is replaced by the character whose code
            ' Numeros returns for it.
            Select Case cmb_Campos.SelectedIndex
                Case 0, 1
                    e.KeyChar = ChrW(Numeros(AscW(e.KeyChar)))
            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Metodo_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try

            ' Changing the method repeats the search only when there is text, so an empty box does
            ' not trigger a query.
            If Trim(txt_Texto.Text) <> "" Then
                Pesquisar()
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try

            ' Fields 0 and 1 lock the method combo. Any other index unlocks it.
            Select Case cmb_Campos.SelectedIndex
                Case 0, 1
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select

            ' Clearing the text here matters in the Shown handler, which sets the field before the
            ' method. The method change that follows then finds an empty box and does not search.
            txt_Texto.Text = ""
            txt_Texto.Focus()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Texto.LostFocus
        Try

            ' SemFocus is called with the box and the value 1 when focus leaves it.
            Call SemFocus(txt_Texto, 1)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqNFe_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' The header is set up before any binding, and the linked list is loaded at once, so it
        ' shows before the user searches.
        Call Alinha_Header()

        Call Carrega_GridNF()

    End Sub

    Private Sub frm_PesqNFe_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        Try

            Call Carrega_Imagens()

            ' Images are assigned before Dicas_BarraMenu and the saved form settings run, so those
            ' two calls see the final toolbar.
            Call Dicas_BarraMenu(Me, Nav_Bar)

            Call Carrega_Configuracoes_Formulario(Me)

            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            ' Setting these indexes raises the two SelectedIndexChanged handlers in this order.
            ' The field change runs first and clears the text.
            cmb_Campos.SelectedIndex = Codigo_Campo
            cmb_Metodo.SelectedIndex = CInt(X_Metodo)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(sender As System.Object, e As System.EventArgs) Handles btn_Pesquisar.Click
        Try

            Call Pesquisar()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_MultiSelecao_Click(sender As System.Object, e As System.EventArgs) Handles btn_MultiSelecao.Click
        Try

            ' The multi-selection button runs the single-selection routine.
            Call Selecionar()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As System.Object, e As System.EventArgs) Handles btn_Sair.Click
        Try

            Me.Close()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As System.EventArgs) Handles dgv_Pesquisa.DoubleClick
        Try

            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            st_Pesquisa.Text = "Aguarde... Selecionando Dados."
            System.Windows.Forms.Application.DoEvents()

            ' Counts existing links between the current note code and the selected key, with
            ' quotes in the key doubled. A count of zero or less allows the insert.
            Dim Sel_Count As Long = Busca_Count("TBL_NOTAS_EMITIDAS_NFE_REFERENCIADA", "CD_NOTA = " & frm_Outras_Notas.lbl_Cod.Text & " AND NR_CHAVE_NFE = '" & Replace("" & dgv_Pesquisa.CurrentRow.Cells("NR_CHAVE_NFE").Value, "'", "''") & "'")

            If Sel_Count <= 0 Then
                Dim Cmd_Sql As New ADODB.Command
                Cmd_Sql.ActiveConnection = CnBanco
                ' The three values go in as ADODB input parameters, which ADODB fills in order of
                ' appending to match the three ? marks.
                Cmd_Sql.CommandText = "INSERT INTO DBO.TBL_NOTAS_EMITIDAS_NFE_REFERENCIADA (CD_NOTA, NR_DOCUMENTO, NR_CHAVE_NFE) VALUES" & _
                                      " (?, ?, ?)"
                Cmd_Sql.Parameters.Append(Cmd_Sql.CreateParameter("CD_NOTA", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 50, frm_Outras_Notas.lbl_Cod.Text))
                ' Prefixing the cell value with "" turns it into a string before it is passed as a
                ' parameter.
                Cmd_Sql.Parameters.Append(Cmd_Sql.CreateParameter("NR_DOCUMENTO", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 50, "" & dgv_Pesquisa.CurrentRow.Cells("NR_DOCUMENTO").Value))
                Cmd_Sql.Parameters.Append(Cmd_Sql.CreateParameter("NR_CHAVE_NFE", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, "" & dgv_Pesquisa.CurrentRow.Cells("NR_CHAVE_NFE").Value))
                Cmd_Sql.Execute()
            Else
                MsgBox("NF-e já está Referenciada ao Lançamento Atual", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If

            ' Reloads the linked list whether the insert ran or the duplicate warning was shown.
            Call Carrega_GridNF()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try

            If e.KeyCode = Keys.Enter Then
                ' Enter on a result row only runs Selecionar, which closes the form. Unlike a
                ' double-click, it adds no link.
                Call Selecionar()
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub mnu_ExcluirNFeReferenciada_Click(sender As Object, e As System.EventArgs) Handles mnu_ExcluirNFeReferenciada.Click
        Try

            If dgv_Detalhamento_NFReferenciada.RowCount <= 0 Then
                Exit Sub
            End If

            ' Cells are read by position: column 1 is shown as the note number in the prompt and
            ' column 2 is used as the key. DefaultButton2 makes No the default answer.
            If MsgBox("Confirma Excluir Referência da Nota Nr.: " & dgv_Detalhamento_NFReferenciada.CurrentRow.Cells.Item(1).Value & "?", _
                      MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.No Then
                Exit Sub
            End If

            st_Pesquisa.Text = "Aguarde... Excluindo NF-e Referenciada."
            System.Windows.Forms.Application.DoEvents()

            Dim Cmd_Sql As New ADODB.Command
            Cmd_Sql.ActiveConnection = CnBanco
            ' Deletes every row matching both the note code and the key, so any duplicates of that
            ' pair go together.
            Cmd_Sql.CommandText = "DELETE FROM DBO.TBL_NOTAS_EMITIDAS_NFE_REFERENCIADA" _
                                & " WHERE (CD_NOTA = ?)" _
                                & " AND (NR_CHAVE_NFE = ?)"
            Cmd_Sql.Parameters.Append(Cmd_Sql.CreateParameter("CD_NOTA", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 50, frm_Outras_Notas.lbl_Cod.Text))
            Cmd_Sql.Parameters.Append(Cmd_Sql.CreateParameter("NR_CHAVE_NFE", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, "" & dgv_Detalhamento_NFReferenciada.CurrentRow.Cells.Item(2).Value))
            Cmd_Sql.Execute()

            ' Refreshes the linked list so the deleted row disappears and the navigator is bound
            ' to it again.
            Call Carrega_GridNF()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(sender As System.Object, e As System.EventArgs) Handles btn_Informacao.Click
        Try

            ' Informacao_Tabelas receives this form and two empty strings.
            Call Informacao_Tabelas(Me, "", "")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
End Class

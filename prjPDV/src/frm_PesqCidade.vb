''' <summary>
''' Lets the user look up cities by code, name or state abbreviation, then hands the chosen row back
''' to the form that opened the search. On Shown, the field and match method come from the shared
''' values Codigo_Campo and X_Metodo. The caller comes from Frm_Chamou, or from Frm_Nome when
''' Frm_Chamou is empty. Pesquisar builds a WHERE filter from the text box, queries
''' SEL_ENDERECO_CIDADES and binds the result to both the grid and the navigation bar through one
''' BindingSource. Selecionar reads the current grid row and writes its values into the caller's
''' controls, then closes the form, and closing clears Frm_Chamou and Frm_Nome.
''' </summary>
Public Class frm_PesqCidade

    ''' <summary>
    ''' Borrows icons from the main form's image list by fixed position, so reordering that list
    ''' changes these buttons. Errors here show only a message box instead of going through
    ''' Trata_Erros.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            Nav_Bar.ImageList = My.Forms.frm_Principal.img_Menus
            btn_Pesquisar.Image = My.Forms.frm_Principal.img_Menus.Images(3)
            btn_Ajuda.Image = My.Forms.frm_Principal.img_Menus.Images(7)
            btn_MultiSelecao.Image = My.Forms.frm_Principal.img_Menus.Images(11)
            btn_Sair.Image = My.Forms.frm_Principal.img_Menus.Images(9)
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the search for the chosen field and method. A non-numeric code, a query failure or a
    ''' missing result table all land in the Catch, which resets the status text and reports through
    ''' Trata_Erros.
    ''' </summary>
    Private Sub Pesquisar()

        Try

            Dim X_Filtro As String
            Dim X_SQL As String
            Dim X_Data_Set As New DataSet
            Dim X_Source As New BindingSource

            ' Get_Texto_Pesquisa decides whether the search may go ahead. When it returns False,
            ' nothing is queried and the grid keeps its previous result.
            If Get_Texto_Pesquisa(txt_Texto, False) = False Then
                Exit Sub
            End If

            ' The base condition always holds a clause, so each added criterion can start with
            ' AND. It also drops rows whose code is zero or negative.
            X_Filtro = "(CD_CIDADE > 0)"

            If Trim(txt_Texto.Text) <> "" Then
                Select Case cmb_Campos.SelectedIndex
                    Case 0
                        ' Code search is an exact match. For example, text 42 gives "(CD_CIDADE >
                        ' 0) AND (CD_CIDADE =42)". CLng throws on text that is not a number.
                        X_Filtro = X_Filtro & " AND (CD_CIDADE =" & CLng(txt_Texto.Text) & ")"
                    Case 1
                        If cmb_Metodo.SelectedIndex = 0 Then
                            ' Method 0 is a starts-with match. For example, name Sao gives
                            ' "DS_CIDADE Like 'Sao%'". Single quotes are doubled so a name like
                            ' D'Oeste stays inside the SQL literal.
                            X_Filtro = X_Filtro & " AND (DS_CIDADE Like '" & txt_Texto.Text.Replace("'", "''") & "%')"
                        Else
                            X_Filtro = X_Filtro & " AND (DS_CIDADE Like '%" & txt_Texto.Text.Replace("'", "''") & "%')"
                        End If
                    Case 2
                        If cmb_Metodo.SelectedIndex = 0 Then
                            X_Filtro = X_Filtro & " AND (DS_UF Like '" & txt_Texto.Text.Replace("'", "''") & "%')"
                        Else
                            X_Filtro = X_Filtro & " AND (DS_UF Like '%" & txt_Texto.Text.Replace("'", "''") & "%')"
                        End If
                End Select
            End If


            ' The method index is checked again regardless of field, and the filter built so far
            ' is replaced by whatever Monta_Filtro_Like returns for the same text box.
            If cmb_Metodo.SelectedIndex = 1 Then
                X_Filtro = Monta_Filtro_Like(X_Filtro, txt_Texto)
            End If

            X_SQL = "SELECT CD_CIDADE, DS_CIDADE, DS_UF, X_ESTRANGEIRA FROM DBO.SEL_ENDERECO_CIDADES WHERE (" & X_Filtro & ") ORDER BY CD_CIDADE"

            sta_Info.Text = "Aguarde... Pesquisando Dados."

            Loading_Inicia()

            ' The table name passed here must match the name looked up just below. If no table by
            ' that name exists, Tables returns Nothing and reading TableName throws.
            Set_Data_Pesquisa(X_SQL, X_Data_Set, "SEL_ENDERECO_CIDADES", 0)

            X_Source.DataSource = X_Data_Set
            X_Source.DataMember = X_Data_Set.Tables("SEL_ENDERECO_CIDADES").TableName
            ' One BindingSource feeds both the navigation bar and the grid, so moving in either
            ' keeps them on the same current row.
            Nav_Bar.BindingSource = X_Source
            dgv_Pesquisa.DataSource = X_Source

            ' RowCount is read after binding, so it reflects the new result and not the previous
            ' search.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr &
                       "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If

            Loading_Fim()

            X_Filtro = String.Empty
            X_SQL = String.Empty

            sta_Info.Text = "Pronto."

        Catch ex As Exception
            sta_Info.Text = "Pronto."
            Trata_Erros(ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub Multi_Selecao()

        Try

            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            sta_Info.Text = "Aguarde... Selecionando Dados."


            Select Case Frm_Chamou
                Case ""
                Case Else
            End Select

            Me.Close()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the current grid row to the caller named in Frm_Chamou. The name picks which form
    ''' and controls receive the city code, the "name / UF" label and, for the two client forms, the
    ''' X_ESTRANGEIRA value. Cells are read by column name, so the grid must have columns named
    ''' CD_CIDADE, DS_CIDADE, DS_UF and X_ESTRANGEIRA.
    ''' </summary>
    Private Sub Selecionar()

        Try

            ' An empty grid has no CurrentRow, so selection stops here instead of failing on the
            ' cell reads below.
            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            sta_Info.Text = "Aguarde... Selecionando Dados."

            Select Case Frm_Chamou
                Case "frm_Cidades"
                    ' Cell 0 is used instead of a name. It holds the code only while CD_CIDADE
                    ' stays the first grid column.
                    Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells(0).Value
                Case "frm_Clientes"
                    My.Forms.frm_Clientes.txt_Cidade.Text = dgv_Pesquisa.CurrentRow.Cells("CD_CIDADE").Value
                    My.Forms.frm_Clientes.lbl_Cidade.Text = dgv_Pesquisa.CurrentRow.Cells("DS_CIDADE").Value & " / " & dgv_Pesquisa.CurrentRow.Cells("DS_UF").Value
                    My.Forms.frm_Clientes.X_ESTRANGEIRA = dgv_Pesquisa.CurrentRow.Cells("X_ESTRANGEIRA").Value
                    ' Clearing the error text on the caller's code box removes any earlier
                    ' invalid-city mark now that a valid code was written.
                    Provider_Erro(My.Forms.frm_Principal.ErrorProvider, My.Forms.frm_Clientes.txt_Cidade, "")
                    ' Queues a Tab key press so focus moves on once this form closes. The cheque
                    ' branch below does not send one.
                    SendKeys.Send("{TAB}")
                Case "frm_Clientes_Simplificado"
                    My.Forms.frm_Clientes_Simplificado.txt_Cidade.Text = dgv_Pesquisa.CurrentRow.Cells("CD_CIDADE").Value
                    My.Forms.frm_Clientes_Simplificado.lbl_Cidade.Text = dgv_Pesquisa.CurrentRow.Cells("DS_CIDADE").Value & " / " & dgv_Pesquisa.CurrentRow.Cells("DS_UF").Value
                    My.Forms.frm_Clientes_Simplificado.X_ESTRANGEIRA = dgv_Pesquisa.CurrentRow.Cells("X_ESTRANGEIRA").Value
                    Provider_Erro(My.Forms.frm_Principal.ErrorProvider, My.Forms.frm_Clientes_Simplificado.txt_Cidade, "")
                    SendKeys.Send("{TAB}")
                Case "frm_Clientes_Cobranca"
                    My.Forms.frm_Clientes.txt_Cidade_Cobranca.Text = dgv_Pesquisa.CurrentRow.Cells("CD_CIDADE").Value
                    My.Forms.frm_Clientes.lbl_Cidade_Cobranca.Text = dgv_Pesquisa.CurrentRow.Cells("DS_CIDADE").Value & " / " & dgv_Pesquisa.CurrentRow.Cells("DS_UF").Value
                    Provider_Erro(My.Forms.frm_Principal.ErrorProvider, My.Forms.frm_Clientes.txt_Cidade_Cobranca, "")
                    SendKeys.Send("{TAB}")
                Case "frm_Clientes_Entrega"
                    My.Forms.frm_Clientes.txt_Cidade_Entrega.Text = dgv_Pesquisa.CurrentRow.Cells("CD_CIDADE").Value
                    My.Forms.frm_Clientes.lbl_Cidade_Entrega.Text = dgv_Pesquisa.CurrentRow.Cells("DS_CIDADE").Value & " / " & dgv_Pesquisa.CurrentRow.Cells("DS_UF").Value
                    Provider_Erro(My.Forms.frm_Principal.ErrorProvider, My.Forms.frm_Clientes.txt_Cidade_Entrega, "")
                    SendKeys.Send("{TAB}")
                Case "frm_Clientes_Trabalho"
                    My.Forms.frm_Clientes.txt_Cidade_Trabalho.Text = dgv_Pesquisa.CurrentRow.Cells("CD_CIDADE").Value
                    My.Forms.frm_Clientes.lbl_Cidade_Trabalho.Text = dgv_Pesquisa.CurrentRow.Cells("DS_CIDADE").Value & " / " & dgv_Pesquisa.CurrentRow.Cells("DS_UF").Value
                    Provider_Erro(My.Forms.frm_Principal.ErrorProvider, My.Forms.frm_Clientes.txt_Cidade_Trabalho, "")
                    SendKeys.Send("{TAB}")
                Case "frm_Clientes_Trabalho_Conjuge"
                    My.Forms.frm_Clientes.txt_Cidade_Trabalho_Conjuge.Text = dgv_Pesquisa.CurrentRow.Cells("CD_CIDADE").Value
                    My.Forms.frm_Clientes.lbl_Cidade_Trabalho_Conjuge.Text = dgv_Pesquisa.CurrentRow.Cells("DS_CIDADE").Value & " / " & dgv_Pesquisa.CurrentRow.Cells("DS_UF").Value
                    Provider_Erro(My.Forms.frm_Principal.ErrorProvider, My.Forms.frm_Clientes.txt_Cidade_Trabalho_Conjuge, "")
                    SendKeys.Send("{TAB}")
                Case "frm_Financeiro_Cheques_Recebidos"
                    My.Forms.frm_Financeiro_Cheques_Recebidos.txt_Praca.Text = dgv_Pesquisa.CurrentRow.Cells("CD_CIDADE").Value
                    My.Forms.frm_Financeiro_Cheques_Recebidos.lbl_Praca.Text = dgv_Pesquisa.CurrentRow.Cells("DS_CIDADE").Value & "/" & dgv_Pesquisa.CurrentRow.Cells("DS_UF").Value
                    Provider_Erro(My.Forms.frm_Principal.ErrorProvider, My.Forms.frm_Financeiro_Cheques_Recebidos.txt_Praca, "")
            End Select

            ' The form closes even when Frm_Chamou matches no case. In that case nothing is
            ' written back, and FormClosed still clears the caller names.
            Me.Close()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Runs from Load, before any binding. With AutoGenerateColumns off, Pesquisar fills only the
    ''' grid's own columns instead of adding one per query field. Columns(0) must already exist on
    ''' the grid.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            dgv_Pesquisa.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.AutoGenerateColumns = False
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a hint for the field currently chosen, so the status text matches what the text box
    ''' accepts.
    ''' </summary>
    Private Sub txt_Texto_GotFocus(sender As Object, e As EventArgs) Handles txt_Texto.GotFocus
        Try
            ComFocus(txt_Texto, "", 0)
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    st_Pesquisa.Text = "Código da Cidade."
                Case 1
                    st_Pesquisa.Text = "Nome da Cidade."
                Case 2
                    st_Pesquisa.Text = "Nome da UF - Abreviada. Exemplo SC."
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing both names stops the next opening from reusing this caller. Shown then falls back
    ''' to Frm_Nome again.
    ''' </summary>
    Private Sub frm_PesqCidade_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        Try
            Frm_Nome = String.Empty
            Frm_Chamou = String.Empty
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub frm_PesqCidade_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress

        Try

            ' Enter is swallowed and Escape closes the form. Any other key passes through
            ' unchanged.
            Select Case Asc(e.KeyChar)
                Case 13
                    e.Handled = True 'Retirar o BEEP
                Case 27
                    Me.Close()
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Texto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Texto.KeyDown
        Try

            ' Enter in the text box searches, while Enter in the grid selects, so the same key
            ' acts on whichever control has focus.
            If e.KeyCode = Keys.Enter Then
                Pesquisar()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Assigning KeyChar replaces the typed character. Code search passes it through Numeros and
    ''' text fields through Letras, which keeps the text in line with the field Pesquisar will
    ''' filter on.
    ''' </summary>
    Private Sub txt_Texto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Texto.KeyPress

        Try
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    e.KeyChar = ChrW(Numeros(AscW(e.KeyChar)))
                Case 1, 2
                    e.KeyChar = Letras(e.KeyChar)
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub cmb_Metodo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try
            ' Switching between starts-with and contains repeats the search only when there is
            ' text. An empty box would just rerun the base filter.
            If Trim(txt_Texto.Text) <> "" Then
                Pesquisar()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Campos.SelectedIndexChanged

        Try

            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' The method combo is disabled for code search because code is always matched
                    ' with equality.
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select

            ' The old text may not suit the new field, for example letters left over for a code
            ' search would make CLng throw in Pesquisar.
            txt_Texto.Text = ""

            txt_Texto.Focus()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Texto_LostFocus(sender As Object, e As EventArgs) Handles txt_Texto.LostFocus
        Try
            SemFocus(txt_Texto, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqCidade_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Alinha_Header()
    End Sub

    Private Sub frm_PesqCidade_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try

            Carrega_Imagens()

            Dicas_BarraMenu(Me, Nav_Bar)

            ' Form settings load before the combos are set, so the shared values below decide the
            ' starting field and method.
            Carrega_Configuracoes_Formulario(Me)

            If Frm_Chamou = "" Then
                Frm_Chamou = Frm_Nome
            End If

            ' Setting the field index fires cmb_Campos_SelectedIndexChanged, which clears the text
            ' first. Because of this order, the method change on the next line sees empty text and
            ' triggers no search on opening.
            cmb_Campos.SelectedIndex = Codigo_Campo
            cmb_Metodo.SelectedIndex = X_Metodo

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            Pesquisar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The multi-select button runs the same single-row Selecionar as double-click and Enter.
    ''' </summary>
    Private Sub btn_MultiSelecao_Click(sender As Object, e As EventArgs) Handles btn_MultiSelecao.Click
        Try
            Selecionar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' No Try is needed here because Selecionar handles its own errors.
    ''' </summary>
    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        Selecionar()
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                Selecionar()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

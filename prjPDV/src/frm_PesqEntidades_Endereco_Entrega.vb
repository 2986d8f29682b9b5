' Lets the user search delivery addresses in the SEL_ENTIDADES_ENDERECO_ENTREGA view and copy the
' chosen one into the txt_OBS box of the form that opened this one. The shared variable frm_Chamou
' selects the caller. Pesquisar uses it to limit rows to the entity code typed on that form, and
' Selecionar uses it to pick which form's txt_OBS receives the text. Shown must run before any
' search, because it fills frm_Chamou from frm_Nome when empty and sets the starting field and
' method indexes from Codigo_Campo and X_Metodo. Closing the form clears frm_Nome and frm_Chamou,
' so each opening must set them again.
Imports System.Windows.Forms

Public Class frm_PesqEntidades_Endereco_Entrega

    ''' <summary>
    ''' Uses the image list of frm_Principal for the navigation bar and buttons; images are picked
    ''' by position, so reordering that list changes the icons shown here.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try

            Nav_Bar.ImageList = frm_Principal.img_Menus

            btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_MultiSelecao.Image = frm_Principal.img_Menus.Images(11)
            btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a WHERE clause from fixed conditions plus the typed text and loads the result through
    ''' Set_Data_Pesquisa. The grid and the navigation bar are then bound to one BindingSource, so
    ''' they share the same current row.
    ''' </summary>
    Private Sub Pesquisar()
        Try

            ' When no caller was recorded, the name in frm_Nome is used instead; if it is neither
            ' caller name below, no entity condition is added.
            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            Dim wSQL As String

            Dim _Dados As New DataSet
            Dim _Grid As New BindingSource

            ' Single quotes are removed because the text is pasted inside quoted SQL literals
            ' below; for example "D'Avila" becomes "DAvila".
            txt_Texto.Text = Replace(txt_Texto.Text, "'", "")

            ' Get_Texto_Pesquisa decides whether the search may go on; a False result ends it
            ' before any query runs.
            If Get_Texto_Pesquisa(txt_Texto, False) = False Then
                Exit Sub
            End If

            ' This base condition is always present, so every later part can start with " AND".
            ' Rows whose CD_CIDADE_ENTREGA is zero or less never appear.
            wSQL = "(CD_CIDADE_ENTREGA > 0)"

            ' Limits rows to the entity code typed on the calling form. Val reads leading digits
            ' and gives 0 for non-numeric text: "12A" gives 12 and "" gives 0.
            Select Case frm_Chamou

                Case "frm_Notas_Faturamento"
                    wSQL = wSQL & " AND (CD_ENTIDADE = " & Val(frm_Notas_Faturamento.txt_Cliente.Text) & ")"
                Case "frm_Outras_Notas"
                    wSQL = wSQL & " AND (CD_ENTIDADE = " & Val(frm_Outras_Notas.txt_Entidade.Text) & ")"
            End Select

            ' With blank text only the base and entity conditions apply, so every address of the
            ' entity is listed.
            If Not Trim(txt_Texto.Text) = "" Then

                ' The field index maps to a column in the order noted on each case. Method index 0
                ' matches from the start (text then %), and any other index matches anywhere (% on
                ' both sides); for example "SAO" with field 1 and method 0 gives DS_CIDADE_ENTREGA
                ' Like 'SAO%'.
                Select Case cmb_Campos.SelectedIndex
                    Case 0 'DS_ENDERECO_ENTREGA
                        If cmb_Metodo.SelectedIndex = 0 Then
                            wSQL = wSQL & " AND (DS_ENDERECO_ENTREGA Like '" & txt_Texto.Text & "%')"
                        Else
                            wSQL = wSQL & " AND (DS_ENDERECO_ENTREGA Like '%" & txt_Texto.Text & "%')"
                        End If
                    Case 1 ' DS_CIDADE_ENTREGA
                        If cmb_Metodo.SelectedIndex = 0 Then
                            wSQL = wSQL & " AND (DS_CIDADE_ENTREGA Like '" & txt_Texto.Text & "%')"
                        Else
                            wSQL = wSQL & " AND (DS_CIDADE_ENTREGA Like '%" & txt_Texto.Text & "%')"
                        End If
                    Case 2 'DS_UF_ENTREGA
                        If cmb_Metodo.SelectedIndex = 0 Then
                            wSQL = wSQL & " AND (DS_UF_ENTREGA Like '" & txt_Texto.Text & "%')"
                        Else
                            wSQL = wSQL & " AND (DS_UF_ENTREGA Like '%" & txt_Texto.Text & "%')"
                        End If
                    Case 3 'DS_BAIRRO_ENTREGA
                        If cmb_Metodo.SelectedIndex = 0 Then
                            wSQL = wSQL & " AND (DS_BAIRRO_ENTREGA Like '" & txt_Texto.Text & "%')"
                        Else
                            wSQL = wSQL & " AND (DS_BAIRRO_ENTREGA Like '%" & txt_Texto.Text & "%')"
                        End If

                End Select

            End If

            ' For method 1 the clause returned by Monta_Filtro_Like replaces the one built so far,
            ' so its return value is what the query uses.
            If cmb_Metodo.SelectedIndex = 1 Then
                wSQL = Monta_Filtro_Like(wSQL, txt_Texto)
            End If

            ' The whole clause is wrapped in parentheses, and the rows with the highest
            ' CD_CIDADE_ENTREGA come first.
            Dim msql As String = "SELECT * FROM DBO.SEL_ENTIDADES_ENDERECO_ENTREGA WHERE (" & wSQL & ") ORDER BY CD_CIDADE_ENTREGA DESC"

            st_Pesquisa.Text = "Aguarde... Pesquisando Dados."
            ' DoEvents lets the status bar repaint with the waiting text before the query blocks
            ' the UI thread.
            Application.DoEvents()

            Loading_Inicia()

            ' The table name given here must match the one read back two lines below; otherwise
            ' Tables(...) returns Nothing and setting DataMember throws into the Catch.
            Set_Data_Pesquisa(msql, _Dados, "SEL_ENTIDADES_ENDERECO_ENTREGA", 0&)

            _Grid.DataSource = _Dados
            _Grid.DataMember = _Dados.Tables("SEL_ENTIDADES_ENDERECO_ENTREGA").TableName

            Nav_Bar.BindingSource = _Grid
            dgv_Pesquisa.DataSource = _Grid

            ' When rows were found, focus moves to the grid so that Enter selects the current row
            ' through dgv_Pesquisa_KeyDown.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If

            Loading_Fim()

            wSQL = String.Empty
            msql = String.Empty

            st_Pesquisa.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub Multi_Selecao()
        Try

            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            st_Pesquisa.Text = "Aguarde... Selecionando Dados."

            Select Case frm_Chamou

                Case ""

            End Select

            Me.Close()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Appends the parts of the current grid row to the caller's txt_OBS and then closes. With an
    ''' empty txt_OBS, address "RUA A", district "CENTRO", number 10, city "X" and UF "SP", the
    ''' frm_Notas_Faturamento case gives "Endereço de Entrega: RUA A, CENTRO Nr.: 10 X/SP". A null
    ''' part is skipped.
    ''' </summary>
    Private Sub Selecionar()
        Try

            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            st_Pesquisa.Text = "Aguarde... Selecionando Dados."
            Application.DoEvents()

            Select Case frm_Chamou

                Case "frm_Notas_Faturamento"

                    ' Existing notes are kept and the address is added after a comma; an empty box
                    ' starts with the label alone.
                    If frm_Notas_Faturamento.txt_OBS.Text <> "" Then

                        If IsDBNull(dgv_Pesquisa.CurrentRow.Cells("DS_ENDERECO_ENTREGA").Value) = False Then
                            frm_Notas_Faturamento.txt_OBS.Text = frm_Notas_Faturamento.txt_OBS.Text & ", Endereço de Entrega: " & dgv_Pesquisa.CurrentRow.Cells("DS_ENDERECO_ENTREGA").Value
                        End If

                    Else

                        If IsDBNull(dgv_Pesquisa.CurrentRow.Cells("DS_ENDERECO_ENTREGA").Value) = False Then
                            frm_Notas_Faturamento.txt_OBS.Text = "Endereço de Entrega: " & dgv_Pesquisa.CurrentRow.Cells("DS_ENDERECO_ENTREGA").Value
                        End If

                    End If

                    If IsDBNull(dgv_Pesquisa.CurrentRow.Cells("DS_BAIRRO_ENTREGA").Value) = False Then
                        frm_Notas_Faturamento.txt_OBS.Text = frm_Notas_Faturamento.txt_OBS.Text & ", " & dgv_Pesquisa.CurrentRow.Cells("DS_BAIRRO_ENTREGA").Value
                    End If

                    If IsDBNull(dgv_Pesquisa.CurrentRow.Cells("NR_NUMERO_ENTREGA").Value) = False Then
                        frm_Notas_Faturamento.txt_OBS.Text = frm_Notas_Faturamento.txt_OBS.Text & " Nr.: " & dgv_Pesquisa.CurrentRow.Cells("NR_NUMERO_ENTREGA").Value
                    End If

                    If IsDBNull(dgv_Pesquisa.CurrentRow.Cells("DS_CIDADE_ENTREGA").Value) = False Then
                        ' Only the city is checked for null here; the UF is appended after a slash
                        ' whenever the city is present.
                        frm_Notas_Faturamento.txt_OBS.Text = frm_Notas_Faturamento.txt_OBS.Text & " " & dgv_Pesquisa.CurrentRow.Cells("DS_CIDADE_ENTREGA").Value & "/" & dgv_Pesquisa.CurrentRow.Cells("DS_UF_ENTREGA").Value
                    End If

                Case "frm_Outras_Notas"

                    If frm_Outras_Notas.txt_OBS.Text <> "" Then

                        If IsDBNull(dgv_Pesquisa.CurrentRow.Cells("DS_ENDERECO_ENTREGA").Value) = False Then
                            frm_Outras_Notas.txt_OBS.Text = frm_Outras_Notas.txt_OBS.Text & ", Endereço de Entrega: " & dgv_Pesquisa.CurrentRow.Cells("DS_ENDERECO_ENTREGA").Value
                        End If

                    Else

                        If IsDBNull(dgv_Pesquisa.CurrentRow.Cells("DS_ENDERECO_ENTREGA").Value) = False Then
                            frm_Outras_Notas.txt_OBS.Text = "Endereço de Entrega: " & dgv_Pesquisa.CurrentRow.Cells("DS_ENDERECO_ENTREGA").Value
                        End If

                    End If

                    ' In this caller the district follows the address after a space, not the comma
                    ' used for frm_Notas_Faturamento.
                    If IsDBNull(dgv_Pesquisa.CurrentRow.Cells("DS_BAIRRO_ENTREGA").Value) = False Then
                        frm_Outras_Notas.txt_OBS.Text = frm_Outras_Notas.txt_OBS.Text & " " & dgv_Pesquisa.CurrentRow.Cells("DS_BAIRRO_ENTREGA").Value
                    End If

                    If IsDBNull(dgv_Pesquisa.CurrentRow.Cells("NR_NUMERO_ENTREGA").Value) = False Then
                        frm_Outras_Notas.txt_OBS.Text = frm_Outras_Notas.txt_OBS.Text & " Nr.: " & dgv_Pesquisa.CurrentRow.Cells("NR_NUMERO_ENTREGA").Value
                    End If

                    If IsDBNull(dgv_Pesquisa.CurrentRow.Cells("DS_CIDADE_ENTREGA").Value) = False Then
                        frm_Outras_Notas.txt_OBS.Text = frm_Outras_Notas.txt_OBS.Text & " " & dgv_Pesquisa.CurrentRow.Cells("DS_CIDADE_ENTREGA").Value & "/" & dgv_Pesquisa.CurrentRow.Cells("DS_UF_ENTREGA").Value
                    End If

            End Select

            ' Closing fires FormClosed, which clears frm_Nome and frm_Chamou.
            Me.Close()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs from Load, before any binding. Turning off AutoGenerateColumns keeps the grid to its
    ''' existing columns, so Selecionar can read cells by names such as DS_ENDERECO_ENTREGA instead
    ''' of the grid adding a column for each field of the view.
    ''' </summary>
    Private Sub Alinha_Header()

        Try

            dgv_Pesquisa.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.AutoGenerateColumns = False

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' The status bar names the field that the typed text will be searched in, using the same index
    ''' order as Pesquisar.
    ''' </summary>
    Private Sub txt_Texto_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Texto.GotFocus

        Try

            ComFocus(txt_Texto, "", 0)

            Select Case cmb_Campos.SelectedIndex

                Case 0 'DS_ENDERECO_ENTREGA
                    st_Pesquisa.Text = "Endereço."
                Case 1 ' DS_CIDADE_ENTREGA
                    st_Pesquisa.Text = "Cidade."
                Case 2 'DS_UF_ENTREGA
                    st_Pesquisa.Text = "UF/Estado."
                Case 3 'DS_BAIRRO_ENTREGA
                    st_Pesquisa.Text = "Bairro."
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Clears the shared caller state so that the next opener must set it again.
    ''' </summary>
    Private Sub frm_PesqEntidades_Endereco_Entrega_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed

        Try

            frm_Nome = String.Empty
            frm_Chamou = String.Empty

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Enter is marked handled here, while the search runs from txt_Texto_KeyDown; Esc closes the
    ''' form.
    ''' </summary>
    Private Sub frm_PesqEntidades_Endereco_Entrega_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Me.KeyPress

        Try

            Select Case Asc(e.KeyChar)
                Case 13 'ENTER
                    e.Handled = True
                Case 27 ' ESC
                    Me.Close()
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Texto_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txt_Texto.KeyDown

        Try
            If e.KeyCode = Keys.Enter Then
                Pesquisar()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Every key is passed through Letras, except at field index 9999, where Numeros filters the
    ''' character code and the result is turned back into a character.
    ''' </summary>
    Private Sub txt_Texto_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Texto.KeyPress

        Try
            Select Case cmb_Campos.SelectedIndex
                Case 9999
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                Case Else
                    e.KeyChar = Letras(e.KeyChar)
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Changing the method searches again only when there is text to search for.
    ''' </summary>
    Private Sub cmb_Metodo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmb_Metodo.SelectedIndexChanged

        Try
            If Not Trim(txt_Texto.Text) = "" Then
                Pesquisar()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Each field change clears the text and returns focus to it; the method combo is turned off
    ''' only for index 9999.
    ''' </summary>
    Private Sub cmb_Campos_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmb_Campos.SelectedIndexChanged

        Try

            Select Case cmb_Campos.SelectedIndex

                Case 9999
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True

            End Select

            txt_Texto.Text = ""
            txt_Texto.Focus()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Texto_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Texto.LostFocus
        SemFocus(txt_Texto, 1)
    End Sub

    Private Sub frm_PesqEntidades_Endereco_Entrega_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Alinha_Header()
    End Sub

    ''' <summary>
    ''' Order matters here. Setting cmb_Campos.SelectedIndex fires its handler when the index
    ''' changes, which clears txt_Texto. Setting cmb_Metodo afterwards fires a handler that searches
    ''' only for non-blank text, so no search runs when the form opens.
    ''' </summary>
    Private Sub frm_PesqEntidades_Endereco_Entrega_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown

        Try
            Carrega_Imagens()
            Dicas_BarraMenu(Me, Nav_Bar)
            Carrega_Configuracoes_Formulario(Me)

            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            cmb_Campos.SelectedIndex = Codigo_Campo
            ' X_Metodo must convert to an integer within the combo's item range; otherwise the
            ' exception goes to the Catch and the method stays unset.
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#Region "MENUS"

    Private Sub btn_Pesquisar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Pesquisar.Click
        Try
            Pesquisar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Acts on the single current row, the same as a double click or Enter in the grid.
    ''' </summary>
    Private Sub btn_MultiSelecao_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_MultiSelecao.Click
        Try
            Selecionar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Sair.Click
        Try
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "DUPLO CLICK CLASSIFICA"

    Private Sub dgv_Pesquisa_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        ' Selecionar catches its own errors, so this handler needs no Try.
        Selecionar()
    End Sub

    ''' <summary>
    ''' Enter in the grid picks the current row, which matches the focus move to the grid after a
    ''' successful search.
    ''' </summary>
    Private Sub dgv_Pesquisa_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown

        Try
            If e.KeyCode = Keys.Enter Then
                Selecionar()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

    Private Sub btn_Informacao_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Informacao.Click

        Try
            Informacao_Tabelas(Me, "TBL_FINANCEIRO_RECIBO", "SEL_ENTIDADES_ENDERECO_ENTREGA")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
End Class

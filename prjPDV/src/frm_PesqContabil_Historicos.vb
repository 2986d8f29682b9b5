''' <summary>
''' Lets the user search the rows of DBO.SEL_CONTABIL_HISTORICOS by code or by description, then
''' hands the chosen row back to the form named in the shared frm_Chamou. On Shown the form loads
''' icons and settings, falls back from frm_Chamou to frm_Nome, and restores the field and method
''' selections from Codigo_Campo and X_Metodo. Pesquisar builds a WHERE expression from the two
''' combos and the text box, runs it through Procedures.Set_Data_Pesquisa, and binds the result to
''' both the grid and the navigation bar through one BindingSource. Selecionar writes the current
''' row into the caller and closes the form. FormClosed then clears frm_Nome and frm_Chamou for the
''' next caller.
''' </summary>
Public Class frm_PesqContabil_Historicos

    ''' <summary>
    ''' Icons are picked by fixed index from the main form's shared image list. An index past the
    ''' list's count throws, and that error goes to a plain message box rather than Trata_Erros.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            Nav_Bar.ImageList = frm_Principal.img_Menus
            btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_MultiSelecao.Image = frm_Principal.img_Menus.Images(11)
            btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)
        Catch ex As System.Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub Pesquisar()
        Try

            ' With no caller recorded, frm_Nome is used instead, so Selecionar still has a name to
            ' dispatch on.
            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            Dim Expressao As String
            Dim Campos As String
            Dim Pesquisa As String

            Dim Dados As New DataSet
            Dim Objeto As New BindingSource

            ' Single quotes are removed because the text is concatenated inside SQL string
            ' literals below, so "O'Neil" is searched as "ONeil".
            txt_Texto.Text = Replace(txt_Texto.Text, "'", "")

            ' Get_Texto_Pesquisa acts as a gate: when it returns False, no query is run and the
            ' grid keeps its previous contents.
            If Not Funcoes.Get_Texto_Pesquisa(txt_Texto, False) Then
                Exit Sub
            End If

            'Campos da tabela principal
            Expressao = "(CD_HISTORICO > 0)"

            'Adicionando expressão da pesquisa
            If Trim(txt_Texto.Text) <> "" Then

                ' The base condition CD_HISTORICO > 0 lets each clause be appended with " AND ".
                ' Index 0 matches the code exactly and index 1 matches the description.
                Select Case cmb_Campos.SelectedIndex

                    Case 0
                        ' Val reads only the leading number, so "12a" becomes 12. Text with no
                        ' leading digits becomes 0, which the base condition can never match. A
                        ' value beyond Long's range makes CLng throw, and the Catch reports it.
                        Expressao = Expressao & " AND (CD_HISTORICO =" & CStr(CLng(Val(txt_Texto.Text))) & ")"

                    Case 1
                        ' Method index 0 is a prefix match ("AB" gives LIKE 'AB%'). Any other
                        ' index is a contains match (LIKE '%AB%').
                        If cmb_Metodo.SelectedIndex = 0 Then
                            Expressao = Expressao & " AND (DS_HISTORICO Like '" & txt_Texto.Text & "%')"
                        Else
                            Expressao = Expressao & " AND (DS_HISTORICO Like '%" & txt_Texto.Text & "%')"
                        End If

                End Select

            End If

            ' Whenever the contains method is selected, the return of Monta_Filtro_Like replaces
            ' the whole expression. This happens even for the code field or empty text, because
            ' cmb_Metodo keeps its index while disabled.
            If cmb_Metodo.SelectedIndex = 1 Then
                Expressao = Funcoes.Monta_Filtro_Like(Expressao, txt_Texto)
            End If

            'SELEÇÃO DE DADOS-------------------------------
            Pesquisa = "SELECT CD_HISTORICO, DS_HISTORICO " &
                       "FROM DBO.SEL_CONTABIL_HISTORICOS " &
                       "WHERE (" & Expressao & ") " &
                       "ORDER BY CD_HISTORICO"
            '-----------------------------------------------

            sta_Info.Text = "Aguarde... Pesquisando Dados."

            Procedures.Loading_Inicia()

            ' Set_Data_Pesquisa must fill a table named SEL_CONTABIL_HISTORICOS, because the
            ' DataMember lookup below finds the table by that exact name.
            Procedures.Set_Data_Pesquisa(Pesquisa, Dados, "SEL_CONTABIL_HISTORICOS", 0)

            'INFORMAÇÕES PARA PREENCHER O GRID---------------------
            Objeto.DataSource = Dados
            Objeto.DataMember = Dados.Tables("SEL_CONTABIL_HISTORICOS").TableName
            ' Sharing one BindingSource keeps the navigator position and the grid's current row in
            ' step.
            Nav_Bar.BindingSource = Objeto
            dgv_Pesquisa.DataSource = Objeto
            '------------------------------------------------------

            If (dgv_Pesquisa.RowCount = 0) Then
                MsgBox("Nenhum Registro Localizado." & Chr(13) &
                       "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                ' Focusing the grid lets Enter select the current row straight away through
                ' dgv_Pesquisa_KeyDown.
                dgv_Pesquisa.Focus()
            End If

            Procedures.Loading_Fim()

            Expressao = String.Empty
            Campos = String.Empty

            sta_Info.Text = "Pronto."

        Catch ex As System.Exception
            ' The current method's name is appended to the message so Trata_Erros can report where
            ' the error happened. Every handler in this form uses the same pattern.
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Multi_Selecao()
        Try

            ' With an empty grid the method returns before closing, so the form stays open.
            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            sta_Info.Text = "Aguarde... Selecionando Dados."

            Dim Formulario_Nome As String

            Formulario_Nome = frm_Chamou

            Select Case Formulario_Nome

                Case ""

            End Select

            Me.Close()

        Catch ex As System.Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the grid's current row to the form named in frm_Chamou, then closes this form. With
    ''' no rows it returns and the form stays open. A caller name that matches no case still closes
    ''' the form without passing anything back.
    ''' </summary>
    Private Sub Selecionar()
        Try

            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            sta_Info.Text = "Aguarde... Selecionando Dados."

            Dim Formulario_Nome As String

            Formulario_Nome = frm_Chamou

            Select Case Formulario_Nome

                Case "frm_Contabil_Historicos"
                    ' Column 0 is CD_HISTORICO, given the SELECT's column order. CLng throws if
                    ' the cell holds DBNull.
                    Codigo_Pesquisado = CLng(dgv_Pesquisa.CurrentRow.Cells.Item(0).Value)

                Case "frm_Financeiro_Baixa_Titulos_Baixa"

                    ' Code and description are written into the caller's default form instance,
                    ' and any error marker on its code box is cleared. A TAB keystroke is then
                    ' queued so focus moves on from that box.
                    frm_Financeiro_Baixa_Titulos_Baixa.txt_Historico.Text = dgv_Pesquisa.CurrentRow.Cells.Item("CD_HISTORICO").Value
                    frm_Financeiro_Baixa_Titulos_Baixa.lbl_Historico.Text = dgv_Pesquisa.CurrentRow.Cells.Item("DS_HISTORICO").Value
                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Baixa_Titulos_Baixa.txt_Historico, "")
                    SendKeys.Send("{TAB}")

                ' Same hand-off as above, but for the other title-settlement form's controls.
                Case "frm_Financeiro_Baixa_Titulos"
                    frm_Financeiro_Baixa_Titulos.txt_Historico.Text = dgv_Pesquisa.CurrentRow.Cells.Item("CD_HISTORICO").Value
                    frm_Financeiro_Baixa_Titulos.lbl_Historico.Text = dgv_Pesquisa.CurrentRow.Cells.Item("DS_HISTORICO").Value
                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Baixa_Titulos.txt_Historico, "")
                    SendKeys.Send("{TAB}")


            End Select

            Me.Close()

        Catch ex As System.Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on Load, before any data is bound. Turning off AutoGenerateColumns makes the binding in
    ''' Pesquisar fill the grid's existing columns instead of adding one per table column. Column 0
    ''' must already exist or this throws.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            dgv_Pesquisa.Columns.Item(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.AutoGenerateColumns = False
        Catch ex As System.Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_GotFocus(sender As Object, e As EventArgs) Handles txt_Texto.GotFocus
        Try

            Procedures.ComFocus(txt_Texto, "", 0)

            ' The status hint tells the user which field the typed text is matched against.
            Select Case cmb_Campos.SelectedIndex

                Case 0
                    st_Pesquisa.Text = "Código do Histórico."
                Case 1
                    st_Pesquisa.Text = "Nome do Histórico."

            End Select
        Catch ex As System.Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing both shared names stops the next opening of this form from sending its result to a
    ''' stale caller.
    ''' </summary>
    Private Sub frm_PesqContabil_Historicos_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            frm_Nome = String.Empty
            frm_Chamou = String.Empty
        Catch ex As System.Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqContabil_Historicos_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Esc (27) closes the form. Enter (13) is marked handled so the character goes no
            ' further; searching and selecting on Enter happen in the KeyDown handlers instead.
            Select Case Asc(e.KeyChar)

                Case 27

                    Me.Close()

                Case 13

                    e.Handled = True

            End Select
        Catch ex As System.Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                Pesquisar()
            End If
        Catch ex As System.Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try

            ' Each typed character is replaced by the filter's return: Funcoes.Numeros on its
            ' character code for the code field, Funcoes.Letras for the description field.
            Select Case cmb_Campos.SelectedIndex

                Case 0
                    e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))

                Case 1
                    e.KeyChar = Funcoes.Letras(e.KeyChar)

            End Select

        Catch ex As System.Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Metodo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try
            ' Changing the method searches again only when there is text, so clearing the text
            ' first avoids an empty query.
            If Trim(txt_Texto.Text) <> "" Then
                Pesquisar()
            End If
        Catch ex As System.Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            ' The method combo is disabled for the code field because a code search is always an
            ' exact match. The text is cleared so a value typed for one field is not reused for
            ' the other.
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select
            txt_Texto.Text = ""
            txt_Texto.Focus()
        Catch ex As System.Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_LostFocus(sender As Object, e As EventArgs) Handles txt_Texto.LostFocus
        Try
            Procedures.SemFocus(txt_Texto, 1)
        Catch ex As System.Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqContabil_Historicos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Alinha_Header()
    End Sub

    Private Sub frm_PesqContabil_Historicos_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try

            Carrega_Imagens()

            Procedures.Dicas_BarraMenu(Me, Nav_Bar)

            Procedures.Carrega_Configuracoes_Formulario(Me)

            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            ' Order matters here. Setting cmb_Campos first fires its handler, which clears the
            ' text, so the cmb_Metodo change that follows finds no text and does not search. An
            ' index outside either combo's item range throws, and the Catch reports it.
            cmb_Campos.SelectedIndex = Codigo_Campo
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)

        Catch ex As System.Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            Pesquisar()
        Catch ex As System.Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The multi-selection button goes through Selecionar, so it returns only the grid's current
    ''' row.
    ''' </summary>
    Private Sub btn_MultiSelecao_Click(sender As Object, e As EventArgs) Handles btn_MultiSelecao.Click
        Try
            Selecionar()
        Catch ex As System.Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            Me.Close()
        Catch ex As System.Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        ' There is no Try here because Selecionar catches its own errors.
        Selecionar()
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                Selecionar()
            End If
        Catch ex As System.Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click

    End Sub
End Class

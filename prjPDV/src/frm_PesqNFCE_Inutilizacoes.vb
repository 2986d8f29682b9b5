''' <summary>
''' Search dialog that lists voided NFC-e number ranges for the current branch and company and hands
''' the chosen record's code back to the calling screen through shared globals. Pesquisar builds a
''' WHERE clause from the field picked in cmb_Campos, the typed text and, for Justificativa, the
''' match mode in cmb_Metodo, then queries the SEL_NFCE_INUTILIZADAS view and binds the result to
''' both the grid and the navigator. Shown restores the last field and method, and Enter or a
''' double-click on the grid runs Selecionar, which stores the code in Codigo_Pesquisado when
''' Frm_Chamou is "frm_NFCe_Inutilizacao". FormClosed clears Frm_Nome and Frm_Chamou, so the next
''' search form starts without an inherited caller.
''' </summary>
Public Class frm_PesqNFCE_Inutilizacoes

#Region "Mapeamento de Teclas"

    Private Sub Carrega_Imagens()
        Try

            Nav_Bar.ImageList = frm_Principal.img_Menus

            ' Indexes refer to positions in the main form's shared image list, so reordering that
            ' list changes these icons.
            btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_MultiSelecao.Image = frm_Principal.img_Menus.Images(11)
            btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Pesquisar()
        Try

            ' Falls back to Frm_Nome when no caller was recorded, as Shown also does, so
            ' Selecionar can still match a caller if a search runs first.
            If Frm_Chamou = "" Then
                Frm_Chamou = Frm_Nome
            End If

            Dim Filtro As String
            Dim Sql As String
            Dim bds_Pesquisa As New BindingSource

            Dim ds_Dados As New DataSet
            ' When Get_Texto_Pesquisa reports False the search stops before any SQL is built.
            If Get_Texto_Pesquisa(txt_Texto, False) = False Then Exit Sub

            ' The base filter always limits rows to the current branch and company;
            ' CD_INUTILIZACAO > 0 lets each criterion below be joined with AND.
            Filtro = "(CD_INUTILIZACAO > 0)"
            Filtro &= " AND (CD_FILIAL = " & Codigo_Filial & ")"
            Filtro &= " AND (CD_EMPRESA = " & Codigo_Empresa & ")"

            If Trim(txt_Texto.Text) <> "" Then

                Select Case cmb_Campos.SelectedIndex
                    Case 0 'Código
                        ' Val reads leading digits, so "12abc" becomes 12 and gives
                        ' "CD_INUTILIZACAO = 12"; text with no leading digits gives 0, which the
                        ' base filter never matches.
                        Filtro &= " AND (CD_INUTILIZACAO = " & CLng(Val(txt_Texto.Text)) & ")"

                    Case 1 'Numero Inicial
                        Filtro &= " AND (NR_INICIAL = " & CLng(Val(txt_Texto.Text)) & ")"

                    Case 2 'Numero Final
                        Filtro &= " AND (NR_FINAL = " & CLng(Val(txt_Texto.Text)) & ")"

                    Case 3 'Ano
                        ' Text fields go in as quoted literals with each single quote doubled, so
                        ' "O'Neil" is written as 'O''Neil' and stays inside the literal.
                        Filtro &= " AND (NR_ANO = '" & Replace(txt_Texto.Text, "'", "''") & "')"

                    Case 4 'Serie
                        Filtro &= " AND (DS_SERIE = '" & Replace(txt_Texto.Text, "'", "''") & "')"

                    Case 5 'Justificativa

                        ' Method 0 is a prefix match ("abc" gives Like 'abc%'); any other method
                        ' matches anywhere in the text ('%abc%').
                        If cmb_Metodo.SelectedIndex = 0 Then
                            Filtro &= " AND (DS_JUSTIFICATIVA Like '" & Replace(txt_Texto.Text, "'", "''") & "%')"
                        Else
                            Filtro &= " AND (DS_JUSTIFICATIVA Like '%" & Replace(txt_Texto.Text, "'", "''") & "%')"
                        End If

                End Select

            End If

            Sql = "SELECT * FROM DBO.SEL_NFCE_INUTILIZADAS WHERE (" & Filtro & ") ORDER BY CD_INUTILIZACAO"

            st_Pesquisa.Text = "Aguarde... Pesquisando Dados."

            ' Lets the status bar repaint with the waiting message before the query blocks the UI
            ' thread.
            Application.DoEvents()

            Loading_Inicia()
            Set_Data_Pesquisa(Sql, ds_Dados, "SEL_NFCE_INUTILIZADAS", 0)

            bds_Pesquisa.DataSource = ds_Dados
            ' Looked up by the same table name passed to Set_Data_Pesquisa; if that table was not
            ' created, Tables returns Nothing, .TableName throws and the error goes to
            ' Trata_Erros.
            bds_Pesquisa.DataMember = ds_Dados.Tables("SEL_NFCE_INUTILIZADAS").TableName

            ' The navigator and grid share one BindingSource, so the navigator's buttons move the
            ' grid's current row.
            Nav_Bar.BindingSource = bds_Pesquisa
            dgv_Pesquisa.DataSource = bds_Pesquisa

            If dgv_Pesquisa.RowCount = 0 Then

                MsgBox("Nenhum Registro Localizado." & Chr(13) &
                       "Verifique seus Critérios de Pesquisa.", vbInformation, My.Application.Info.Title)

            Else

                ' Focus moves to the grid so Enter there selects the current row at once.
                dgv_Pesquisa.Focus()

            End If

            Loading_Fim()

            Filtro = String.Empty
            Sql = String.Empty

            st_Pesquisa.Text = "Pronto."

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Multi_Selecao()
        Try

            ' With an empty grid the form stays open and the status text is left unchanged.
            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

            st_Pesquisa.Text = "Aguarde... Selecionando Dados."

            Select Case Frm_Chamou

            End Select

            Me.Close()

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Selecionar()
        Try

            ' Exits without closing when nothing is listed, so Enter or a double-click on an empty
            ' grid does nothing.
            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

            st_Pesquisa.Text = "Aguarde... Selecionando Dados."

            Select Case Frm_Chamou

                Case "frm_NFCe_Inutilizacao"
                    ' Reads the grid's current row, not the selection, and needs a grid column
                    ' named CD_INUTILIZACAO; Codigo_Pesquisado is not cleared on close, so the
                    ' value stays available after the form is gone.
                    Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells("CD_INUTILIZACAO").Value

            End Select

            Me.Close()

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Funções"

    Private Sub Alinha_Header()
        Try
            ' Needs a designer-defined column named CD_INUTILIZACAO; turning off
            ' AutoGenerateColumns here, at Load and before any binding, means the grid shows only
            ' its designer columns.
            dgv_Pesquisa.Columns("CD_INUTILIZACAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.AutoGenerateColumns = False
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Texto.GotFocus
        Try

            ' Focus handling for the text box is delegated to ComFocus; the status bar then shows
            ' a hint for the field chosen in cmb_Campos.
            ComFocus(txt_Texto, "", 0)

            Select Case cmb_Campos.SelectedIndex
                Case 0 'Código
                    st_Pesquisa.Text = "Código da Inutilização."

                Case 1 ' Nr. Inicial
                    st_Pesquisa.Text = "Número do Documento Inicial."

                Case 2 'Nr. Final
                    st_Pesquisa.Text = "Número do Documento Final."

                Case 3 'Ano
                    st_Pesquisa.Text = "Ano da Inutilização."

                Case 4 'Serie
                    st_Pesquisa.Text = "Série do Documento Inutilizado."

                Case 5 'Justificativa
                    st_Pesquisa.Text = "Justificativa do Documento Inutilizado."

            End Select
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Funções e Controles do Formulário"

    Private Sub frm_PesqNFE_Inutilizacoes_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            Frm_Nome = String.Empty
            Frm_Chamou = String.Empty
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqNFCE_Inutilizacoes_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Runs the search on the configured search key only when Shift is not held.
            If e.KeyCode = Cd_Pesquisar And e.Shift = 0 Then
                e.Handled = False
                Pesquisar()
                Exit Sub
            End If
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqNFCE_Inutilizacoes_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Compares the character code with key codes; Enter (13) and Escape (27) have the same
            ' value as characters and as Keys.
            Select Case Asc(e.KeyChar)
                Case Keys.Enter
                    ' Marking Enter as handled stops the character from being processed further.
                    e.Handled = True

                Case Keys.Escape
                    Me.Close()
            End Select
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            Select Case e.KeyCode
                ' Enter in the text box runs the search directly, without going through the form's
                ' key handling.
                Case Keys.Enter
                    Pesquisar()
            End Select
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            Select Case cmb_Campos.SelectedIndex

                Case 0 ' Código - Aceita Somente Numeros
                    ' Each typed character is replaced by what Numeros returns for its code
                    ' (Letras for Nr. Inicial); other fields leave the keystroke unchanged.
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

                Case 1 ' Nr. Inicial
                    e.KeyChar = Letras(e.KeyChar)

            End Select
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Metodo_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try
            ' Re-runs the search only when there is text; Shown sets the method after the field
            ' change has cleared the text, so restoring settings does not start a query.
            If Trim(txt_Texto.Text) <> "" Then
                Pesquisar()
            End If
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Campos_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            ' The match method only affects the Justificativa branch of Pesquisar; here it is
            ' disabled only for Código.
            Select Case cmb_Campos.SelectedIndex
                Case 0 'Código
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select
            ' Clearing the text avoids applying a value typed for one field to another, and the
            ' focus call raises GotFocus, which updates the status hint for the new field.
            txt_Texto.Text = ""
            txt_Texto.Focus()
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Texto.LostFocus
        Try
            SemFocus(txt_Texto, 1)
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqNFCE_Inutilizacoes_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' Runs at Load, before Shown and before any search, so the column settings are in place
        ' before the first binding.
        Alinha_Header()
    End Sub

    Private Sub frm_PesqNFCE_Inutilizacoes_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        Try

            Carrega_Imagens()
            Dicas_BarraMenu(Me, Nav_Bar)
            Carrega_Configuracoes_Formulario(Me)

            If Frm_Chamou = "" Then
                Frm_Chamou = Frm_Nome
            End If

            ' Restores the saved field and method; setting a different index raises the
            ' SelectedIndexChanged handlers, which clear the text box.
            cmb_Campos.SelectedIndex = Codigo_Campo
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Botões de Comando da Barra de Menu"

    Private Sub btn_Pesquisar_Click(sender As System.Object, e As System.EventArgs) Handles btn_Pesquisar.Click
        Try
            ' Sends the search shortcut as a keystroke, wrapped in braces as SendKeys expects for
            ' named keys, so a click goes through the same key handling as the keyboard.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_MultiSelecao_Click(sender As System.Object, e As System.EventArgs) Handles btn_MultiSelecao.Click
        Try
            Selecionar()
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As System.EventArgs) Handles btn_Sair.Click
        Try
            Me.Close()
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Demais Eventos de Controles"

    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As System.EventArgs) Handles dgv_Pesquisa.DoubleClick
        ' No Try block is needed here because Selecionar handles its own errors.
        Selecionar()
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                Selecionar()
            End If
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(sender As System.Object, e As System.EventArgs) Handles btn_Informacao.Click
        Try
            ' Passes both the base table and the view the search reads from.
            Informacao_Tabelas(Me, "TBL_NFCE_INUTILIZADAS", "SEL_NFCE_INUTILIZADAS")
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

End Class

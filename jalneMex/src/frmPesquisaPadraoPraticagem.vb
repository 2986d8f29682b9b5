' Search form that FrmLocalidade, FrmTransmitirReceituarios and frm_Integracao_Mivorio_Tributario
' open with the ParametrosPesquisa they fill (title, grid columns, searchable fields, SQL and
' filter); no file of the first commit holds it. Written from those callers in the manner of
' frm_PesqMateriais_Grupo: the chosen row's first column goes back in Codigo_Pesquisado, and, for
' callers that keep the form (prjPDV's TransmissaoNFCe), in CodigosPesquisados with
' SelecionouRegistroPesquisa set (with multiple selection, the codes of every selected row joined by
' commas).
Public Class frmPesquisaPadraoPraticagem

    Private ReadOnly parametros As ParametrosPesquisa

    Public Property CodigosPesquisados As String = ""
    Public Property SelecionouRegistroPesquisa As Boolean

    Public Sub New(ByVal parametrosPesquisa As ParametrosPesquisa)
        InitializeComponent()
        parametros = parametrosPesquisa

        Text = parametros.tituloFormulario
        ' A column can belong to only one DataGridView, so each column is removed from the
        ' caller's grid before it is added here, which leaves that grid without them. ToList
        ' copies the collection first because removing items from it during the loop would disturb
        ' the enumeration.
        For Each coluna As DataGridViewColumn In parametros.GetGrid().Columns.Cast(Of DataGridViewColumn)().ToList()
            parametros.GetGrid().Columns.Remove(coluna)
            dgv_Pesquisa.Columns.Add(coluna)
        Next
        ' The position of an item in cmb_Campos is the index that Pesquisar passes to
        ' GetCampoTabela and GetMetodoPesquisaCampo, so this copy must keep the caller's order.
        cmb_Campos.Items.AddRange(parametros.GetComboBoxPesquisa().Items.Cast(Of Object)().ToArray())
        ' Selecionar reads the same flag to choose between SelectedRows and CurrentRow.
        dgv_Pesquisa.MultiSelect = parametros.habilitaMultSelecao
    End Sub

    Private Sub Pesquisar()
        Try
            ' The caller's fixed filter is the starting point, and the condition built from the
            ' typed text is ANDed onto it.
            Dim Filtro As String = parametros.filtroSqlPesquisa
            Dim Comando As String = parametros.sqlPesquisa
            Dim Dt_Pesquisa As DataSet = New DataSet
            Dim Bs_Pesquisa As BindingSource = New BindingSource

            ' When Get_Texto_Pesquisa returns False, the method returns before any SQL is built,
            ' and the grid keeps its previous rows.
            If Get_Texto_Pesquisa(txt_Texto, True) = False Then
                Exit Sub
            End If

            ' If the text is blank or no field is chosen, only the caller's filter applies, so
            ' every row that matches that filter is listed.
            If Trim(txt_Texto.Text) <> "" And cmb_Campos.SelectedIndex >= 0 Then
                Dim Campo As String = parametros.GetCampoTabela(cmb_Campos.SelectedIndex)
                Dim Condicao As String

                ' Text fields are matched by start or by content, as cmb_Metodo says; the others
                ' by the number typed.
                If parametros.GetMetodoPesquisaCampo(cmb_Campos.SelectedIndex) Then
                    If cmb_Metodo.SelectedIndex = 0 Then
                        ' Quotes are doubled so the text stays inside the literal. Typing O'Neil
                        ' with index 0 gives (Campo Like 'O''Neil%').
                        Condicao = "(" + Campo + " Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    Else
                        Condicao = "(" + Campo + " Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    End If
                Else
                    ' Val reads only the leading number, so "12ab" becomes 12 and "ab" becomes 0.
                    ' Str(12) returns " 12" with a leading space, which Trim removes, giving
                    ' (Campo = 12).
                    Condicao = "(" + Campo + " = " + Trim(Str(Val(txt_Texto.Text))) + ")"
                End If

                ' Example: filter "ATIVO = 1" and condition "(NOME Like 'A%')" give "(ATIVO = 1)
                ' AND (NOME Like 'A%')".
                Filtro = If(Trim(Filtro) = "", Condicao, "(" + Filtro + ") AND " + Condicao)
            End If

            ' The caller's SQL may already hold its own WHERE; the filter joins it.
            If Trim(Filtro) <> "" Then
                ' The test ignores case and counts WHERE at any position in the command text.
                If InStr(UCase(Comando), "WHERE") > 0 Then
                    Comando = Comando + " AND (" + Filtro + ")"
                Else
                    Comando = Comando + " WHERE (" + Filtro + ")"
                End If
            End If
            ' These clauses are appended after the WHERE part, which keeps the order SQL requires.
            If Trim(parametros.groupBy) <> "" Then Comando = Comando + " GROUP BY " + parametros.groupBy
            If Trim(parametros.orderBy) <> "" Then Comando = Comando + " ORDER BY " + parametros.orderBy

            st_Pesquisa.Text = "Aguarde... Pesquisando Dados."
            ' DoEvents lets the status label repaint before the query holds the UI thread.
            Application.DoEvents()

            Call Loading_Inicia()
            ' A new DataSet on each call makes every search replace the grid's rows. The table
            ' name "PESQUISA" must match the one used two lines below.
            Call Set_Data_Pesquisa(Comando, Dt_Pesquisa, "PESQUISA", 0)

            Bs_Pesquisa.DataSource = Dt_Pesquisa
            Bs_Pesquisa.DataMember = Dt_Pesquisa.Tables("PESQUISA").TableName

            Nav_Bar.BindingSource = Bs_Pesquisa
            dgv_Pesquisa.DataSource = Bs_Pesquisa

            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & Chr(13) & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            Else
                ' Focus moves to the grid so that Enter or a double-click picks a row straight
                ' away.
                dgv_Pesquisa.Focus()
            End If
            Call Loading_Fim()

            st_Pesquisa.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub Selecionar()
        Try
            ' With an empty grid nothing is set and the form stays open.
            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

            ' The callers read the code of the chosen row once the dialog closes.
            Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells(0).Value

            Dim Codigos As New List(Of String)
            ' Example: with codes 5 and 9 selected, CodigosPesquisados is "5,9", in the order
            ' SelectedRows yields them. Without multi-selection it holds only the current row's
            ' code. & "" turns Nothing into an empty string.
            If parametros.habilitaMultSelecao Then
                For Each Linha As DataGridViewRow In dgv_Pesquisa.SelectedRows
                    Codigos.Add(Linha.Cells(0).Value & "")
                Next
            Else
                Codigos.Add(dgv_Pesquisa.CurrentRow.Cells(0).Value & "")
            End If
            CodigosPesquisados = String.Join(",", Codigos)
            SelecionouRegistroPesquisa = True

            ' The values are set before Close, so they are ready for the caller once the form
            ' shuts.
            Me.Close()
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub Carrega_Imagens()
        Try
            ' These are fixed positions in img_Menus. A missing index raises an error, which the
            ' Catch reports, and the buttons after it get no image.
            Nav_Bar.ImageList = img_Menus
            btn_Pesquisar.Image = img_Menus.Images(3)
            btn_Ajuda.Image = img_Menus.Images(7)
            btn_MultiSelecao.Image = img_Menus.Images(11)
            btn_Informacao.Image = img_Menus.Images(8)
            btn_Sair.Image = img_Menus.Images(9)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub Alinha_Header()
        Try
            ' This is turned off on Load, before any binding, so the grid keeps only the columns
            ' moved in from the caller.
            dgv_Pesquisa.AutoGenerateColumns = False
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Texto_GotFocus(sender As Object, e As EventArgs) Handles txt_Texto.GotFocus
        Try
            Call ComFocus(txt_Texto, "", 0)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Texto_LostFocus(sender As Object, e As EventArgs) Handles txt_Texto.LostFocus
        Call SemFocus(txt_Texto, 1)
    End Sub

    Private Sub frmPesquisaPadraoPraticagem_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' These shared values are cleared on close, so the next form opened does not start with
        ' this one's names.
        frm_Nome = String.Empty
        frm_Chamou = String.Empty
    End Sub

    Private Sub frmPesquisaPadraoPraticagem_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' btn_Pesquisar sends this same key, so the button and the shortcut both run the
            ' search here. The search does not run while Shift is held.
            If e.KeyCode = Cd_Pesquisar And e.Shift = False Then
                e.Handled = False
                Call Pesquisar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frmPesquisaPadraoPraticagem_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Select Case Asc(e.KeyChar)
            Case 13
                ' The Enter character is swallowed here; txt_Texto_KeyDown has already run the
                ' search for it.
                e.Handled = True
            Case 27
                ' Esc closes the form without a selection, so SelecionouRegistroPesquisa stays
                ' False.
                Me.Close()
        End Select
    End Sub

    Private Sub txt_Texto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Texto.KeyDown
        If e.KeyCode = Keys.Enter Then Call Pesquisar()
    End Sub

    Private Sub txt_Texto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            e.KeyChar = Letras(e.KeyChar, False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub cmb_Metodo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        If Trim(txt_Texto.Text) <> "" Then Call Pesquisar()
    End Sub

    Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            ' The box is cleared because text typed for one field may not suit the next; on a
            ' numeric field, Val would read it as 0.
            txt_Texto.Text = ""
            txt_Texto.Focus()
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frmPesquisaPadraoPraticagem_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call Alinha_Header()
    End Sub

    Private Sub frmPesquisaPadraoPraticagem_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Call Carrega_Imagens()
            Call Dicas_BarraMenu(Me, Nav_Bar)
            Call Carrega_Configuracoes_Formulario(Me)
            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If
            ' Setting this index raises cmb_Campos_SelectedIndexChanged, which clears the text box
            ' and gives it focus.
            If cmb_Campos.Items.Count > 0 Then cmb_Campos.SelectedIndex = 0
            ' Pesquisar reads this index: 0 matches by start, and any other value matches by
            ' content.
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        ' The click is turned into the Cd_Pesquisar key so that it runs through the form's KeyDown
        ' handler.
        SendKeys.Send("{" + Busca_Descricao_Tecla(Cd_Pesquisar) + "}")
    End Sub

    Private Sub btn_MultiSelecao_Click(sender As Object, e As EventArgs) Handles btn_MultiSelecao.Click
        ' This button confirms the highlighted rows in the same way as a double-click or Enter on
        ' the grid.
        Call Selecionar()
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Me.Close()
    End Sub

    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        Call Selecionar()
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        If e.KeyCode = Keys.Enter Then Call Selecionar()
    End Sub

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try
            Call Informacao_Tabelas(Me, parametros.tabelaPesquisa, parametros.tabelaPesquisa)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

End Class

''' <summary>
''' Search dialog that lists service records from the SEL_SERVICOS_PESQUISA view and hands the
''' chosen one back to the form that opened it. The opener is identified by the shared frm_Chamou
''' value, with frm_Nome as the fallback; Shown, Pesquisar and Selecionar all branch on it, and
''' FormClosed clears it. Shown sets the field and match-mode combos from shared defaults and may
''' start a search at once from text typed in the order-of-service form. Pesquisar builds a WHERE
''' filter from the caller, the chosen field, the match mode and the typed text, then binds the
''' result through one BindingSource to the grid and the navigator. A double-click, Enter in the
''' grid or the selection button runs Selecionar, which copies the current row's values to the
''' caller and closes the dialog.
''' </summary>
Public Class frm_PesqServicos
#Region " Declarações de Variáveis"
    ''' <summary>
    ''' Names of the code and description controls that Selecionar_Relatorios and
    ''' Multi_Selecao_Relatorios look for inside the active report window; Shown resets both to
    ''' empty.
    ''' </summary>
    Dim txt_Relatorio As String
    Dim lbl_Relatorio As String
    ''' <summary>
    ''' Set by Shown when the order-of-service caller already holds typed non-numeric text; then the
    ''' search runs at once and Selecionar does not send the trailing Tab.
    ''' </summary>
    Dim X_Pesquisa_Nome_Digitado As Boolean = False
#End Region

#Region " Carrega Imagens nos Menus"
    ''' <summary>
    ''' Takes toolbar icons by fixed position from the main form's shared image list and gives the
    ''' navigator that same list; it runs from Shown, after the form is built.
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
            ' Every handler reports errors the same way: the exception text, the running method's
            ' name (found by reflection) and this form's name go to Trata_Erros, and the exception
            ' does not propagate.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region " Rotina de Pesquisa"
    ''' <summary>
    ''' Builds the filter in steps, each appended with AND: base rules, caller-specific
    ''' authorization, then the chosen field and match mode. It then runs the query and binds the
    ''' rows to the grid and the navigator.
    ''' </summary>
    Private Sub Pesquisar()
        Try
            Dim Dst_Dados As DataSet
            Dim Bsc_Dados As BindingSource
            Dim X_Sql As String

            ' Same fallback as in Shown, so the caller checks below still work if frm_Chamou was
            ' cleared.
            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            ' The typed text is later placed inside single-quoted SQL literals, so quotes are
            ' stripped first; the box itself is updated, so the user sees the cleaned text.
            txt_Texto.Text = Replace(txt_Texto.Text, "'", "")

            ' Get_Texto_Pesquisa decides whether the search goes on; a False result leaves the
            ' grid and the status as they were.
            If Get_Texto_Pesquisa(txt_Texto, False) = False Then Exit Sub

            ' Only positive codes flagged as services are listed. Every caller except frm_Servicos
            ' also gets only active rows, so that form can see inactive services too.
            X_Sql = "(CD_MATERIAL > 0) AND (X_SERVICO = 1)"

            If frm_Chamou <> "frm_Servicos" Then X_Sql += " AND (X_ATIVO = 1)"

            ' Six callers pass the outer test, but only the order, quote and invoice callers have
            ' an inner branch; the others add no authorization filter.
            Select Case frm_Chamou
                Case "frm_Ordem_Servico_Servicos", "frm_Orcamentos_Servicos", "frm_Notas_Faturamento_Servicos", "frm_Pedidos_Servicos", "frm_Pedidos_Balcao", "frm_Pedidos_Rapido"
                    Select Case frm_Chamou
                        Case "frm_Ordem_Servico_Servicos"
                            st_Pesquisa.Text = "Aguarde... Verificando Configurações Serviços Autorizados."
                            System.Windows.Forms.Application.DoEvents()
                            ' The client code is read from the caller's client box with Val, so
                            ' text that is not a number counts as client 0. When that client has
                            ' at least one authorized row, the list is limited to those services;
                            ' with none, every service stays visible. Example: client 42 with rows
                            ' adds "AND (CD_MATERIAL IN (SELECT CD_SERVICO ... WHERE CD_ENTIDADE =
                            ' 42))".
                            If Busca_Count("TBL_ENTIDADES_SERVICOS_AUTORIZADOS", "CD_ENTIDADE = " & Val(frm_Ordem_Servico.txt_Cliente.Text)) > 0 Then
                                X_Sql = X_Sql & " AND (CD_MATERIAL IN (SELECT CD_SERVICO FROM DBO.TBL_ENTIDADES_SERVICOS_AUTORIZADOS WHERE CD_ENTIDADE = " & Val(frm_Ordem_Servico.txt_Cliente.Text) & "))"
                            End If
                        Case "frm_Orcamentos_Servicos"
                            st_Pesquisa.Text = "Aguarde... Verificando Configurações Serviços Autorizados."
                            System.Windows.Forms.Application.DoEvents()
                            If Busca_Count("TBL_ENTIDADES_SERVICOS_AUTORIZADOS", "CD_ENTIDADE = " & Val(frm_Orcamentos.txt_Cliente.Text)) > 0 Then
                                X_Sql = X_Sql & " AND (CD_MATERIAL IN (SELECT CD_SERVICO FROM DBO.TBL_ENTIDADES_SERVICOS_AUTORIZADOS WHERE CD_ENTIDADE = " & Val(frm_Orcamentos.txt_Cliente.Text) & "))"
                            End If
                        Case "frm_Notas_Faturamento_Servicos"
                            st_Pesquisa.Text = "Aguarde... Verificando Configurações Serviços Autorizados."
                            System.Windows.Forms.Application.DoEvents()
                            If Busca_Count("TBL_ENTIDADES_SERVICOS_AUTORIZADOS", "CD_ENTIDADE = " & Val(frm_Notas_Faturamento.txt_Cliente.Text)) > 0 Then
                                X_Sql = X_Sql & " AND (CD_MATERIAL IN (SELECT CD_SERVICO FROM DBO.TBL_ENTIDADES_SERVICOS_AUTORIZADOS WHERE CD_ENTIDADE = " & Val(frm_Notas_Faturamento.txt_Cliente.Text) & "))"
                            End If
                    End Select
            End Select


            Dst_Dados = New DataSet
            Bsc_Dados = New BindingSource

            ' Blank text adds no field filter, so the search lists every row the earlier rules
            ' allow.
            If Trim(txt_Texto.Text) <> "" Then
                ' The combo index picks the column: 0 code, 1 name, 2 invoice name, 3
                ' identification code, 4 subgroup, 5 city. These match the hints shown in
                ' txt_Texto_GotFocus.
                Select Case cmb_Campos.SelectedIndex
                    Case 0
                        ' Code search is an exact match on the Val of the text, so "12" gives
                        ' "(CD_MATERIAL =12)"; the match-mode combo is disabled for this field.
                        X_Sql = X_Sql + " AND (CD_MATERIAL =" & Val(txt_Texto.Text) & ")"
                    Case 1
                        ' Match mode 0 is a prefix search ("LIMP" gives Like 'LIMP%'), and any
                        ' other mode is a contains search (Like '%LIMP%'); the same pattern
                        ' repeats for each text column.
                        If cmb_Metodo.SelectedIndex = 0 Then
                            X_Sql = X_Sql + " AND (DS_MATERIAL Like '" & txt_Texto.Text & "%')"
                        Else
                            X_Sql = X_Sql + " AND (DS_MATERIAL Like '%" & txt_Texto.Text & "%')"
                        End If
                    Case 2
                        If cmb_Metodo.SelectedIndex = 0 Then
                            X_Sql = X_Sql + " AND (DS_MATERIAL_NF Like '" & txt_Texto.Text & "%')"
                        Else
                            X_Sql = X_Sql + " AND (DS_MATERIAL_NF Like '%" & txt_Texto.Text & "%')"
                        End If
                    Case 3
                        If cmb_Metodo.SelectedIndex = 0 Then
                            X_Sql = X_Sql + " AND (CD_IDENTIFICACAO Like '" & txt_Texto.Text & "%')"
                        Else
                            X_Sql = X_Sql + " AND (CD_IDENTIFICACAO Like '%" & txt_Texto.Text & "%')"
                        End If
                    Case 4
                        If cmb_Metodo.SelectedIndex = 0 Then
                            X_Sql = X_Sql + " AND (DS_SUBGRUPO Like '" & txt_Texto.Text & "%')"
                        Else
                            X_Sql = X_Sql + " AND (DS_SUBGRUPO Like '%" & txt_Texto.Text & "%')"
                        End If
                    Case 5
                        If cmb_Metodo.SelectedIndex = 0 Then
                            X_Sql = X_Sql + " AND (DS_MUNICIPIO_SERVICO Like '" & txt_Texto.Text & "%')"
                        Else
                            X_Sql = X_Sql + " AND (DS_MUNICIPIO_SERVICO Like '%" & txt_Texto.Text & "%')"
                        End If
                End Select
            End If

            ' In contains mode, the whole filter built so far goes to Monta_Filtro_Like together
            ' with the text box, and its return value replaces the filter.
            If cmb_Metodo.SelectedIndex = 1 Then
                X_Sql = Monta_Filtro_Like(X_Sql, txt_Texto)
            End If

            ' The filter is wrapped in one pair of parentheses and the rows are ordered by name.
            Dim strsql As String = "SELECT * FROM DBO.SEL_SERVICOS_PESQUISA WHERE (" & X_Sql & ") ORDER BY DS_MATERIAL"
            st_Pesquisa.Text = "Aguarde... Pesquisando Dados."
            ' DoEvents lets the new status text paint before the query blocks the UI thread.
            System.Windows.Forms.Application.DoEvents()

            Call Loading_Inicia()

            ' Set_Data_Pesquisa fills the data set under the table name SEL_SERVICOS_PESQUISA; the
            ' DataMember below depends on that exact name.
            Call Set_Data_Pesquisa(strsql, Dst_Dados, "SEL_SERVICOS_PESQUISA", 0)

            Bsc_Dados.DataSource = Dst_Dados
            Bsc_Dados.DataMember = Dst_Dados.Tables("SEL_SERVICOS_PESQUISA").TableName

            ' The navigator and the grid share one BindingSource, so moving in either keeps the
            ' other's current row in step. With AutoGenerateColumns off, the grid shows only its
            ' own predefined columns.
            Nav_Bar.BindingSource = Bsc_Dados
            dgv_Pesquisa.DataSource = Bsc_Dados

            ' An empty result only shows a warning; otherwise focus goes to the grid, so Enter
            ' selects the highlighted row. The loading indicator is closed after the message box.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If

            Call Loading_Fim()

            X_Sql = String.Empty
            strsql = String.Empty

            st_Pesquisa.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Rotinas de Multi Seleção"
    ''' <summary>
    ''' Leaves without action on an empty grid; otherwise it shows a status, lets it paint and
    ''' closes the dialog.
    ''' </summary>
    Private Sub Multi_Selecao()
        Try
            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            Else
                st_Pesquisa.Text = "Aguarde... Selecionando Dados."
                System.Windows.Forms.Application.DoEvents()

                Select Case frm_Chamou
                    Case "frm_Rel_Financeiro"
                    Case Else
                End Select

                Me.Close()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Rotinas de Seleção"
    ''' <summary>
    ''' On an empty grid nothing happens and the dialog stays open. Otherwise the current row is
    ''' copied back according to frm_Chamou, and the dialog closes; a caller with no branch here
    ''' just sees the dialog close.
    ''' </summary>
    Private Sub Selecionar()
        Try
            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            Else
                st_Pesquisa.Text = "Aguarde... Selecionando Dados."

                Select Case frm_Chamou
                    Case "frm_Servicos"
                        ' For frm_Servicos only the code is handed back, through the shared
                        ' Codigo_Pesquisado value.
                        Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value
                    Case "frm_Orcamentos_Servicos"
                        ' Code, name and sale price go straight into the caller's fields, and
                        ' Provider_Erro gets an empty message for the service box.
                        frm_Orcamentos_Servicos.txt_Servico.Text = dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value
                        frm_Orcamentos_Servicos.lbl_Servico.Text = dgv_Pesquisa.CurrentRow.Cells("DS_MATERIAL").Value
                        frm_Orcamentos_Servicos.txt_VlUnitario.Text = dgv_Pesquisa.CurrentRow.Cells("VL_VENDA").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos_Servicos.txt_Servico, "")
                        ' SendKeys queues a Tab keystroke, so focus moves on from the service
                        ' field once control returns to the caller.
                        SendKeys.Send("{TAB}")
                    Case "frm_Ordem_Servico_Servicos"
                        frm_Ordem_Servico_Servicos.txt_Servico.Text = dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value
                        frm_Ordem_Servico_Servicos.lbl_Servico.Text = dgv_Pesquisa.CurrentRow.Cells("DS_MATERIAL").Value
                        frm_Ordem_Servico_Servicos.txt_VlUnitario.Text = dgv_Pesquisa.CurrentRow.Cells("VL_VENDA").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico_Servicos.txt_Servico, "")
                        ' When the search was started from typed text, no Tab is sent for this
                        ' caller.
                        If X_Pesquisa_Nome_Digitado = False Then SendKeys.Send("{TAB}")
                End Select
                Me.Close()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Rotinas de Seleção Relatórios"
    ''' <summary>
    ''' Runs only for callers whose name begins with "frm_Rel_". It walks the active MDI child's
    ''' Panels, the GroupBoxes inside them and their controls, writing the current row's code into
    ''' the control named txt_Relatorio and its name into the one named lbl_Relatorio.
    ''' </summary>
    Private Sub Selecionar_Relatorios()
        Try
            If Mid(frm_Chamou, 1, 8) = "frm_Rel_" Then
                For Each ctl2 In frm_Principal.ActiveMdiChild.Controls
                    If TypeName(ctl2) = "Panel" Then
                        ' Only controls nested exactly two levels deep, a panel and then a group
                        ' box, are searched; controls placed anywhere else are not reached.
                        For Each ctl In ctl2.Controls
                            If TypeName(ctl) = "GroupBox" Then
                                For Each ctl1 In ctl.Controls
                                    Dim X_Name = ctl1.Name
                                    Select Case X_Name
                                        Case txt_Relatorio
                                            ctl1.Text = dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value
                                            Call Provider_Erro(frm_Principal.ErrorProvider, ctl1, "")
                                        Case lbl_Relatorio
                                            ctl1.Text = dgv_Pesquisa.CurrentRow.Cells("DS_MATERIAL").Value
                                    End Select
                                Next
                            End If
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Rotinas de Multi Seleção Relatórios"
    ''' <summary>
    ''' Same walk as Selecionar_Relatorios, but the code control gets every selected row's code
    ''' joined by semicolons, and the label gets a fixed multiple-selection text.
    ''' </summary>
    Private Sub Multi_Selecao_Relatorios()
        Try
            If Mid(frm_Chamou, 1, 8) = "frm_Rel_" Then
                For Each ctl2 In frm_Principal.ActiveMdiChild.Controls
                    If TypeName(ctl2) = "Panel" Then
                        For Each ctl In ctl2.Controls
                            If TypeName(ctl) = "GroupBox" Then
                                For Each ctl1 In ctl.Controls
                                    Dim X_Name = ctl1.Name
                                    Select Case X_Name
                                        Case txt_Relatorio
                                            ctl1.Text = ""
                                            ' Rows are visited in grid order, so codes appear top
                                            ' to bottom, not in the order they were clicked.
                                            For i As Integer = 0 To dgv_Pesquisa.RowCount - 1
                                                If dgv_Pesquisa.Rows(i).Selected = True Then
                                                    ctl1.Text = ctl1.Text & dgv_Pesquisa.Rows(i).Cells("CD_MATERIAL").Value & ";"
                                                End If
                                            Next
                                            ' Drops the last character, the trailing separator:
                                            ' rows 5 and 9 give "5;9;" and then "5;9".
                                            ctl1.Text = Mid(ctl1.Text, 1, Len(ctl1.Text) - 1)
                                            Call Provider_Erro(frm_Principal.ErrorProvider, ctl1, "")
                                        Case lbl_Relatorio
                                            ctl1.Text = "SELEÇÃO MULTIPLA"
                                    End Select
                                Next
                            End If
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Centraliza Cabeçalho do DGV"
    ''' <summary>
    ''' Runs at Load, before any data is bound, so these columns must already exist in the grid; a
    ''' name that is not found stops the remaining lines, including the AutoGenerateColumns change.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            dgv_Pesquisa.Columns("CD_MATERIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("VL_VENDA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa.Columns("X_DS_REGRA_OBS_IMPOSTOS_SERVICOS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("X_DS_REGRA_BASE_INSS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("X_DS_REGRA_BASE_ISS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("X_DS_REGRA_VALOR_ISS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            ' Turned off before the first binding, so setting DataSource in Pesquisar adds no
            ' columns for the other fields of the view.
            dgv_Pesquisa.AutoGenerateColumns = False
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region " Controles do TextBox Período (GotFocus)"
    Private Sub txt_Texto_GotFocus(sender As Object, e As EventArgs) Handles txt_Texto.GotFocus
        Try
            Call ComFocus(txt_Texto, "", 0)

            ' Status hint for the chosen field, in the same index order Pesquisar uses for its
            ' columns.
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    st_Pesquisa.Text = "Código do Serviço."
                Case 1
                    st_Pesquisa.Text = "Nome do Serviço."
                Case 2
                    st_Pesquisa.Text = "Nome do Serviço NF."
                Case 3
                    st_Pesquisa.Text = "Código de Identificação do Serviço."
                Case 4
                    st_Pesquisa.Text = "Sub-Grupo do Serviço."
                Case 5
                    st_Pesquisa.Text = "Cidade do Serviço."
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region " Evento Form Closed"
    ''' <summary>
    ''' Clearing both caller names means the next opening picks its caller again from whatever the
    ''' opener sets, since Shown and Pesquisar fall back from frm_Chamou to frm_Nome.
    ''' </summary>
    Private Sub frm_PesqServicos_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            frm_Nome = String.Empty
            frm_Chamou = String.Empty
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region " Controles KeyPress do Formulário"
    Private Sub frm_PesqServicos_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' The character code is compared with Keys values; Enter and Escape have the same key
            ' code and character code (13 and 27), so the match works. Enter is swallowed, and
            ' Escape closes the dialog.
            Select Case Asc(e.KeyChar)
                Case Keys.Enter
                    e.Handled = True
                Case Keys.Escape
                    Me.Close()
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region " Controles KeyPress dos Textbox's"
    Private Sub txt_Texto_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                Call Pesquisar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' For the code field, each typed character goes through Numeros by its character code and back
    ''' to a Char; for every other field it goes through Letras. The returned character replaces the
    ''' typed one.
    ''' </summary>
    Private Sub txt_Texto_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                Case Else
                    e.KeyChar = Letras(e.KeyChar)
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region " Controles ComboBox"
    ''' <summary>
    ''' Changing the match mode re-runs the search at once, but only when there is text to match.
    ''' </summary>
    Private Sub cmb_Metodo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try
            If Trim(txt_Texto.Text) <> "" Then
                Call Pesquisar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            ' Code search is always exact, so the match-mode combo is enabled only for the text
            ' fields.
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select

            ' Clearing the text keeps a value meant for one field from being searched in another;
            ' this also runs whenever Shown sets the index.
            txt_Texto.Text = ""
            txt_Texto.Focus()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region " Controles do TextBox Período (LostFocus)"
    Private Sub txt_Texto_LostFocus(sender As Object, e As EventArgs) Handles txt_Texto.LostFocus
        Try
            Call SemFocus(txt_Texto, 1)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region " Controles do Form Load"
    ''' <summary>
    ''' Column headers are styled at Load; the rest of the setup waits for Shown.
    ''' </summary>
    Private Sub frm_PesqServicos_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call Alinha_Header()
    End Sub

    Private Sub frm_PesqServicos_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Call Carrega_Imagens()
            Call Dicas_BarraMenu(Me, Nav_Bar)
            Call Carrega_Configuracoes_Formulario(Me)

            ' The caller is fixed here, before anything below branches on it.
            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            ' Field and match mode start from shared defaults. Setting cmb_Campos can clear
            ' txt_Texto through its change handler, and a match-mode change with no text does not
            ' search.
            cmb_Campos.SelectedIndex = Codigo_Campo
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)

            Select Case frm_Chamou
                Case "frm_Ordem_Servico_Servicos"
                    ' Text typed in the order-of-service service box that is not a number is taken
                    ' as a name, and the dialog switches to a name search in contains mode with
                    ' that text. Example: "MANUT" searches Like '%MANUT%', while "123" or a blank
                    ' box leaves the defaults.
                    If Not IsNumeric(frm_Ordem_Servico_Servicos.txt_Servico.Text) AndAlso Trim(frm_Ordem_Servico_Servicos.txt_Servico.Text) <> "" Then
                        X_Pesquisa_Nome_Digitado = True

                        cmb_Campos.SelectedIndex = 1
                        cmb_Metodo.SelectedIndex = 1
                        ' The text is set after both combos because changing cmb_Campos clears it,
                        ' so a value assigned earlier would be lost.
                        txt_Texto.Text = frm_Ordem_Servico_Servicos.txt_Servico.Text
                    End If
            End Select

            txt_Relatorio = ""
            lbl_Relatorio = ""

            ' Only the typed-name path searches on open; otherwise the grid stays empty until the
            ' user searches.
            If X_Pesquisa_Nome_Digitado Then
                Call Pesquisar()
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region " Controles ToolStripButtons"
    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            Call Pesquisar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The multi-selection button runs the same single-row Selecionar as a double-click or Enter in
    ''' the grid.
    ''' </summary>
    Private Sub btn_MultiSelecao_Click(sender As Object, e As EventArgs) Handles btn_MultiSelecao.Click
        Try
            Call Selecionar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            Call Me.Close()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region " Controles do DataGridView"
    ''' <summary>
    ''' DoubleClick fires for any part of the grid, so the grid's current row is taken whatever was
    ''' clicked.
    ''' </summary>
    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        Call Selecionar()
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                Call Selecionar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region " Controles informações Tabelas"
    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try
            ' Information is requested for TBL_MATERIAIS and SEL_MATERIAIS, not for the search
            ' view used by Pesquisar.
            Call Informacao_Tabelas(Me, "TBL_MATERIAIS", "SEL_MATERIAIS")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region
End Class

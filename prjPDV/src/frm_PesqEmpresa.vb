''' <summary>
''' Searches the TBL_EMPRESAS table for companies and returns the chosen one to the form that opened
''' this search. The shared variable frm_Chamou names that caller. Shown falls back to frm_Nome when
''' frm_Chamou is empty, Pesquisar uses it to limit non-administrators to active companies, and
''' Selecionar uses it to decide which caller controls or shared codes receive the selected row.
''' FormClosed then clears both names. Pesquisar builds a WHERE clause from the field combo (code or
''' name), the method combo and the typed text, and loads the result into a BindingSource shared by
''' the grid and the navigator bar; Enter, double-click or the selection button then return the
''' current row.
''' </summary>
Public Class frm_PesqEmpresa

    ''' <summary>
    ''' Points the navigator bar at the main form's shared menu image list and picks each button's
    ''' icon by its position in that list (3, 7, 11, 9), so reordering those images changes these
    ''' buttons. Errors here show only a message box, while the other methods report through
    ''' Trata_Erros.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try

            '' Ícones da Barra de Menus.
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
    ''' Returns early when Get_Texto_Pesquisa gives False for the text box. The clause always starts
    ''' with CD_EMPRESA &gt; 0, so every added condition is joined with AND.
    ''' </summary>
    Private Sub Pesquisar()
        Try

            Dim Clausula_Where As String = "(TBL_EMPRESAS.CD_EMPRESA > 0)"
            Dim Ds_Sql As New DataSet
            Dim Bs_Sql As New BindingSource

            '' Verifica Texto para Pesquisa.
            If Funcoes.Get_Texto_Pesquisa(txt_Texto, False) = False Then Exit Sub

            '' Filtro na Empresa?
            Select Case frm_Chamou

                ' Only a caller named frm_Empresa_Selecao is filtered. User code 0 or an
                ' administrator keeps the clause as it is, and anyone else also gets X_ATIVA = 1,
                ' so only active companies appear. Other callers see every company with a positive
                ' code.
                Case "frm_Empresa_Selecao"

                    '' Verifica se o Usuário Logado é o Administrador do Sistema.
                    If Codigo_Usuario = 0 OrElse X_Usuario_Administrador Then

                        '' Não Aplica Filtro Algum.
                        Clausula_Where = If(String.IsNullOrEmpty(Clausula_Where), "", Clausula_Where)

                    Else

                        '' Filtra Apenas Empresas Ativas.
                        Clausula_Where = Clausula_Where & " AND X_ATIVA = 1 "

                    End If

            End Select

            '' Monta a Query de Pesquisa.
            If Not Trim(txt_Texto.Text) = "" Then
                '' Verifica o Tipo de Pesquisa e Opções de Pesquisa.
                Select Case cmb_Campos.SelectedIndex
                    Case 0 '' Código.
                        ' Val reads only the leading number of the text, and CLng makes it a whole
                        ' number. For example, "12ab" gives "AND (CD_EMPRESA =12)", while text
                        ' with no leading digits gives 0, which the CD_EMPRESA > 0 condition turns
                        ' into an empty result.
                        Clausula_Where = Clausula_Where & " AND (CD_EMPRESA =" & CLng(Val(txt_Texto.Text)) & ")"
                    Case 1 '' Nome da Empresa.
                        ' Doubling each apostrophe keeps the typed text inside the SQL string
                        ' literal. For example, D'Or becomes 'D''Or%', matching names that start
                        ' with D'Or, while method 1 wraps it as '%D''Or%' to match anywhere in the
                        ' name.
                        If cmb_Metodo.SelectedIndex = 0 Then '' Inicio por Qualquer Letra do Campo.
                            Clausula_Where = Clausula_Where & " AND (DS_EMPRESA Like '" & Replace(txt_Texto.Text, "'", "''") & "%')"
                        Else '' Contenha Qualquer Letra do Campo.
                            Clausula_Where = Clausula_Where & " AND (DS_EMPRESA Like '%" & Replace(txt_Texto.Text, "'", "''") & "%')"
                        End If
                End Select
            End If

            '' Verifica se Utiliza Curingas.
            If cmb_Metodo.SelectedIndex = 1 Then
                ' Only cmb_Metodo is checked, so this also runs for the code field when method 1
                ' was left selected. It receives the finished clause and the text box, and its
                ' result replaces the whole clause.
                Clausula_Where = Monta_Filtro_Like(Clausula_Where, txt_Texto)
            End If

            '' Script de Pesquisa Completo para Conferência.
            Dim str_SqlGrid = "SELECT CD_EMPRESA, DS_EMPRESA FROM DBO.TBL_EMPRESAS " &
                              "WHERE (" & Clausula_Where & ") ORDER BY CD_EMPRESA"

            ' For example, the name "Sol" with method 0, searched from frm_Empresa_Selecao by a
            ' non-administrator, yields WHERE ((TBL_EMPRESAS.CD_EMPRESA > 0) AND X_ATIVA = 1  AND
            ' (DS_EMPRESA Like 'Sol%')) ORDER BY CD_EMPRESA.
            sta_Info.Text = "Aguarde... Pesquisando Dados."

            '' Prepara SqlStatement para Pesquisa.
            Call Loading_Inicia()
            ' Loading_Inicia and Loading_Fim bracket the load. Set_Data_Pesquisa fills Ds_Sql
            ' under the table name TBL_EMPRESAS, the same name the DataMember lookup below reads,
            ' so the two must change together.
            Call Set_Data_Pesquisa(str_SqlGrid, Ds_Sql, "TBL_EMPRESAS", 0)

            '' Joga os Dados para o DataGridView.
            Bs_Sql.DataSource = Ds_Sql
            ' One BindingSource feeds both the navigator bar and the grid, so moving through
            ' records in either one moves the current row that Selecionar reads.
            Bs_Sql.DataMember = Ds_Sql.Tables("TBL_EMPRESAS").TableName

            '' Atualiza BindingNavigator.
            Nav_Bar.BindingSource = Bs_Sql

            '' Carrega Grid.
            dgv_Pesquisa.DataSource = Bs_Sql

            '' Conta Registros.
            If dgv_Pesquisa.RowCount = 0 Then
                ' An empty result only informs the user and leaves focus where it was. A non-empty
                ' result moves focus to the grid, so Enter there selects the row.
                MsgBox("Nenhum Registro Localizado." & vbCr &
                       "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                '' Seta Foco no DataGridView.
                dgv_Pesquisa.Focus()
            End If

            '' Finaliza Carga do Grid.
            Call Loading_Fim()

            '' Limpa Variáveis.
            Clausula_Where = String.Empty
            str_SqlGrid = String.Empty

            sta_Info.Text = "Pronto."
        Catch ex As Exception
            ' Every handler reports errors this way: the exception message plus the current
            ' method's name, read by reflection, are passed to Trata_Erros together with this
            ' form's name.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Multi_Selecao()
        Try
            '' Verifica se há Dados no Grid.
            If dgv_Pesquisa.RowCount > 0 Then

                sta_Info.Text = "Aguarde... Selecionando Dados."

                Select Case frm_Chamou
                    Case ""

                End Select

                '' Fecha Formulário.
                Me.Close()

            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' An empty grid does nothing and keeps the form open. A caller name matching no case writes
    ''' nothing, but the form still closes.
    ''' </summary>
    Private Sub Selecionar()
        Try
            '' Verifica se há Dados no Grid.
            If dgv_Pesquisa.RowCount > 0 Then

                sta_Info.Text = "Aguarde... Selecionando Dados."

                Select Case frm_Chamou
                    ' For frm_Empresa only the shared Codigo_Pesquisado receives the code; no
                    ' control on the caller is touched.
                    Case "frm_Empresa"

                        '' Seta Binário para Codigo de Retorno.
                        Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells.Item("CD_EMPRESA").Value

                    ' For this caller the code and name go into its controls and Codigo_Empresa is
                    ' also set. Provider_Erro is called with an empty message on the filled field,
                    ' and the queued TAB then moves focus on from that field.
                    Case "frm_Empresa_Selecao" '' Chamado do Formulário de Login.

                        '' Joga Dados Selecionados para Formulário de Origem.
                        frm_Empresa_Selecao.txt_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells.Item("CD_EMPRESA").Value
                        frm_Empresa_Selecao.lbl_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells.Item("DS_EMPRESA").Value
                        Codigo_Empresa = dgv_Pesquisa.CurrentRow.Cells.Item("CD_EMPRESA").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, frm_Empresa_Selecao.txt_Empresa, "")

                        '' Simula Tecla 'TAB' para Disparar Validação.
                        SendKeys.Send("{TAB}")

                    ' Follows the same pattern as frm_Empresa_Selecao, and so does
                    ' frm_Interface_Rede below, each writing its own company field and label.
                    ' Neither sets Codigo_Empresa.
                    Case "frm_Financeiro_Baixa_Titulos" '' Chamado do Formulário de Baixa de Títulos.

                        '' Joga Dados Selecionados para Formulário de Origem.
                        frm_Financeiro_Baixa_Titulos.ed_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells.Item("CD_EMPRESA").Value
                        frm_Financeiro_Baixa_Titulos.lbl_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells.Item("DS_EMPRESA").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Baixa_Titulos.ed_Empresa, "")

                        '' Simula Tecla 'TAB' para Disparar Validação.
                        SendKeys.Send("{TAB}")

                    Case "frm_Interface_Rede" '' Chamado do Formulário de Interfaces de Rede.

                        '' Joga Dados Selecionados para Formulário de Origem.
                        frm_Interface_Rede.txt_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells.Item("CD_EMPRESA").Value
                        frm_Interface_Rede.lbl_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells.Item("DS_EMPRESA").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, frm_Interface_Rede.txt_Empresa, "")

                        '' Simula Tecla 'TAB' para Disparar Validação.
                        SendKeys.Send("{TAB}")

                End Select

                '' Fecha Formulário.
                Me.Close()

            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Alinha_Header()
        Try
            '' Centraliza o Header da Coluna Código.
            dgv_Pesquisa.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            dgv_Pesquisa.AutoGenerateColumns = False
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Both shared names must be cleared because Shown falls back to frm_Nome only when frm_Chamou
    ''' is empty. A leftover value would send the next selection, and the active-company filter, to
    ''' the wrong caller.
    ''' </summary>
    Private Sub frm_PesqEmpresa_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try

            '' Limpa Variáveis.
            frm_Nome = String.Empty
            frm_Chamou = String.Empty
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqEmpresa_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try

            ' Keys.Enter and Keys.Escape equal the character codes 13 and 27, so comparing them
            ' with Asc of the typed character works. Enter is marked handled so it goes no
            ' further, and Escape closes the form.
            Select Case Asc(e.KeyChar)
                Case Keys.Enter
                    e.Handled = True
                Case Keys.Escape
                    Me.Close()
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Reruns the search only when text has been typed, so switching between prefix and contains
    ''' matching refreshes the grid at once.
    ''' </summary>
    Private Sub cmb_Metodo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try

            If Not Trim(txt_Texto.Text) = "" Then
                '' Executa Pesquisa.
                Call Pesquisar()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The method combo applies only to names, so it is disabled for the code field. Clearing the
    ''' text means a field change never reuses text typed for the other field.
    ''' </summary>
    Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            Select Case cmb_Campos.SelectedIndex

                Case 0 '' Código da Empresa.
                    cmb_Metodo.Enabled = False

                Case Else '' Nome da Empresa.
                    cmb_Metodo.Enabled = True

            End Select

            '' Limpa Texto.
            txt_Texto.Text = ""

            '' Seta Foco.
            txt_Texto.Focus()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            ' Enter in the text box searches, while Enter in the grid selects through
            ' dgv_Pesquisa_KeyDown.
            If e.KeyCode = Keys.Enter Then
                '' Executa Pesquisa.
                Call Pesquisar()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces each typed character with what Numeros returns for the code field or what Letras
    ''' returns for the name field. Any other index leaves the character unchanged.
    ''' </summary>
    Private Sub txt_Texto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try

            Select Case cmb_Campos.SelectedIndex
                Case 0
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                Case 1
                    e.KeyChar = Letras(e.KeyChar)
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' ComFocus runs first, then the status strip shows which field the text will be matched
    ''' against.
    ''' </summary>
    Private Sub txt_Texto_GotFocus(sender As Object, e As EventArgs) Handles txt_Texto.GotFocus
        Try
            Call ComFocus(txt_Texto, "", 0)

            Select Case cmb_Campos.SelectedIndex

                Case 0
                    st_Pesquisa.Text = "Código da Empresa."
                Case 1
                    st_Pesquisa.Text = "Nome da Empresa."

            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loads icons, menu tips and form settings, resolves the caller, and then restores the last
    ''' field and method from Codigo_Campo and X_Metodo.
    ''' </summary>
    Private Sub frm_PesqEmpresa_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try

            '' Carrega Imagens nos Botões.
            Call Carrega_Imagens()

            '' Carrega Dicas da Barra de Menus.
            Call Dicas_BarraMenu(Me, Nav_Bar)

            '' Carrega Configurações do Formulário.
            Call Carrega_Configuracoes_Formulario(Me)

            ' When the form is opened directly from the system screen, frm_Chamou is empty, so the
            ' form name in frm_Nome becomes the caller.
            If frm_Chamou = "" Then
                '' Chamado Diretamente pela Tela do Sistema.
                frm_Chamou = frm_Nome
            End If

            '' Inicializa Campos com Valor Previamente Selecionado.
            cmb_Campos.SelectedIndex = Codigo_Campo
            ' The order matters. When setting cmb_Campos.SelectedIndex changes it, its handler
            ' clears the text, so the method handler triggered here finds no text and no search
            ' runs as the form opens.
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_LostFocus(sender As Object, e As EventArgs) Handles txt_Texto.LostFocus
        Try
            Call SemFocus(txt_Texto, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_MultiSelecao_Click(sender As Object, e As EventArgs) Handles btn_MultiSelecao.Click
        Try

            ' The multi-selection button runs the same single-row Selecionar as Enter or
            ' double-click in the grid.
            Selecionar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' No Try is needed here because Selecionar catches its own errors; the same holds for
    ''' btn_Pesquisar_Click with Pesquisar.
    ''' </summary>
    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        '' Executa Ação.
        Call Selecionar()
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                '' Executa Ação.
                Call Selecionar()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Call Pesquisar()
    End Sub
End Class

' Shows the financial pendencies in two grids, both filtered from the shared list
' Lista_Pendencias_Financeiras: the own-pendencies grid takes items with X_Grupo False, and the
' group grid takes items with X_Grupo True. Load aligns headers, sets up images and hints, and
' removes the group tab when X_Verificar_Pendencias_Financeiras_Grupo_Entidade is False. Shown
' then fills the own grid. If that grid ends up empty while group checking is on, the own tab is
' removed and the group grid is loaded instead. Clicking a tab reloads the matching grid, and both
' loads share Nav_Bar, ed_VlTotal and the status bar text.
Imports System.Reflection

Public Class frm_Pendencias_Financeiras
    Private Cod_Grupo_Entidade As String = ""

    Private Lista_Pendencias_Financeiras_Grupo As List(Of Pendencias_Financeiras)

    ''' <summary>
    ''' Takes the toolbar and button icons by fixed index from the main form's image list, so the
    ''' indexes must match that list's order.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            Nav_Bar.ImageList = frm_Principal.img_Menus
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Binds the items with X_Grupo False to dgv_Pendencias and writes their total. If the grid
    ''' stays empty, it either falls back to the group grid or tells the user nothing was found.
    ''' </summary>
    Private Sub Carrega_Grid_Pendencias()

        Try

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."

            ' Lets the status bar repaint with the waiting message before the query runs on the UI
            ' thread.
            Application.DoEvents()

            Dim Dt As New BindingSource

            Dim Pendencias = From lista In Lista_Pendencias_Financeiras
                             Where lista.X_Grupo = False
                             Select lista

            ' When nothing matches, the grid keeps whatever DataSource it had and ed_VlTotal is
            ' left unchanged; the RowCount check below decides what to do next.
            If Pendencias.Count > 0 Then
                ' The query results are copied into a list, so the grid binds to fixed items
                ' rather than re-running the LINQ query.
                Dim Lista_Ordenado = New SortableBindingList(Of Pendencias_Financeiras)(Pendencias)

                Dt.DataSource = Lista_Ordenado
                Nav_Bar.BindingSource = Dt
                dgv_Pendencias.DataSource = Dt

                ' The sum of Valor is shown with the "Standard" format (thousand separators, two
                ' decimals, culture-dependent), so 1234.5 shows as 1,234.50 in en-US or 1.234,50
                ' in pt-BR.
                ed_VlTotal.Text = Format(Convert.ToDouble(Pendencias.Sum(Function(item) item.Valor)), "Standard")
            End If

            ' An empty own grid with group checking on removes the own tab and shows the group
            ' pendencies in its place.
            If dgv_Pendencias.RowCount = 0 Then
                If X_Verificar_Pendencias_Financeiras_Grupo_Entidade Then
                    tab_Principal.TabPages.Remove(tab_Pendencias)

                    Carrega_Grid_Pendencias_Grupo()
                Else
                    MsgBox("Nenhum Registro Localizado!", MsgBoxStyle.Information, My.Application.Info.Title)
                End If
            Else
                dgv_Pendencias.Focus()
            End If

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Works the same way for items with X_Grupo True, bound to dgv_Pendencias_Grupo and wrapped in
    ''' the loading indicator. It has no empty-result fallback and no focus change.
    ''' </summary>
    Private Sub Carrega_Grid_Pendencias_Grupo()

        Try

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."

            Application.DoEvents()

            Loading_Inicia()

            Dim Dt As New BindingSource

            Dim Pendencias = From lista In Lista_Pendencias_Financeiras
                             Where lista.X_Grupo = True
                             Select lista

            If Pendencias.Count > 0 Then
                Dim Lista_Ordenado = New SortableBindingList(Of Pendencias_Financeiras)(Pendencias)

                Dt.DataSource = Lista_Ordenado
                Nav_Bar.BindingSource = Dt
                dgv_Pendencias_Grupo.DataSource = Dt

                ed_VlTotal.Text = Format(Convert.ToDouble(Pendencias.Sum(Function(item) item.Valor)), "Standard")
            End If

            Loading_Fim()

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Each column name must exist in the designer grids. A missing name throws, and every step
    ''' after it, including the AutoGenerateColumns settings, is skipped.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            dgv_Pendencias.Columns("NR_DOCUMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pendencias.Columns("NR_PARCELA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pendencias.Columns("DT_VENCIMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pendencias.Columns("VL_VALOR").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pendencias.Columns("Origem").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            dgv_Pendencias_Grupo.Columns("NR_DOCUMENTO_GRUPO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pendencias_Grupo.Columns("NR_PARCELA_GRUPO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pendencias_Grupo.Columns("DT_VENCIMENTO_GRUPO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pendencias_Grupo.Columns("VL_VALOR_GRUPO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pendencias_Grupo.Columns("Origem_Grupo").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            ' Turning auto-generation off keeps binding limited to the designer columns instead of
            ' adding one column per property.
            dgv_Pendencias.AutoGenerateColumns = False
            dgv_Pendencias_Grupo.AutoGenerateColumns = False
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the shared strings that track the open form and its caller.
    ''' </summary>
    Private Sub frm_Conferencias_Produtos_Quantidades_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            frm_Nome = String.Empty
            frm_Chamou = String.Empty
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Conferencias_Produtos_Quantidades_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try

            ' The exit key closes the form only when Shift is not held.
            If e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                Close()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Conferencias_Produtos_Quantidades_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Enter (13) moves focus forward through Enter_Tab, and Esc (27) closes the form.
            Select Case Asc(e.KeyChar)
                Case Is = 13
                    Enter_Tab(Me, e)
                Case Is = 27
                    Close()
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Conferencias_Produtos_Quantidades_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Alinha_Header()

            Carrega_Imagens()

            Dicas_BarraMenu(Me, Nav_Bar)

            Carrega_Configuracoes_Formulario(Me)

            ' The group tab is removed before the first load, so the user never sees it when group
            ' checking is off.
            If X_Verificar_Pendencias_Financeiras_Grupo_Entidade = False Then
                tab_Principal.TabPages.Remove(tab_Pendencias_Grupo)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loading in Shown rather than Load lets the form appear before the query and the possible "no
    ''' records" message.
    ''' </summary>
    Private Sub frm_Conferencias_Produtos_Quantidades_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Carrega_Grid_Pendencias()
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            ' Sends the configured exit key wrapped in braces, so the click follows the same path
            ' as the KeyDown handler.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub tab_Principal_Click(sender As Object, e As EventArgs) Handles tab_Principal.Click
        ' Chooses the grid by the caption of the selected tab. The caption must match the text
        ' exactly, and any other tab reloads the own-pendencies grid.
        Dim aba As String = tab_Principal.SelectedTab.Text

        Select Case aba
            Case "PENDÊNCIAS DO GRUPO DA ENTIDADE"
                Carrega_Grid_Pendencias_Grupo()
            Case Else
                Carrega_Grid_Pendencias()
        End Select
    End Sub

    Private Sub cmd_Fechar_Click(sender As Object, e As EventArgs) Handles cmd_Fechar.Click
        Close()
    End Sub
End Class

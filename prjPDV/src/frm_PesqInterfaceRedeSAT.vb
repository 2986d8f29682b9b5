' Searches the network configuration records of the SEL_SAT_CONFIGURACOES_REDE view and hands the
' chosen record's code back through the shared Codigo_Pesquisado. On Shown the form loads images,
' tooltips and settings, then preselects the search field and match method from the shared
' Codigo_Campo and X_Metodo. Pesquisar builds a WHERE clause from the field, method and typed
' text, fills a DataSet and binds it through one BindingSource to both the grid and the navigator.
' Selecionar is reached by button, double click or Enter in the grid; it reads the current row and
' closes the form. FormClosed then clears frm_Nome and frm_Chamou.
Imports System.Reflection
Public Class frm_PesqInterfaceRedeSAT

#Region "Variaveis Pesquisa Pré-Venda"


    ''' <summary>
    ''' Load runs before Shown, so the header alignment and the switch-off of AutoGenerateColumns
    ''' are in place before Pesquisar binds any data.
    ''' </summary>
    Private Sub frm_PesqInterfaceRedeSAT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Alinha_Header()
    End Sub

    Private Sub frm_PesqInterfaceRedeSAT_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        Try
            '________________________________________________________________________________
            '
            ' Carrega o ImageList de Imagens da MDI
            '________________________________________________________________________________
            '
            Call Carrega_Imagens()
            '
            '________________________________________________________________________________
            '
            ' Este Método é responsável por Carregar os ToolTips com Dicas de Teclas de Atalho
            '________________________________________________________________________________
            '
            Call Dicas_BarraMenu(Me, Nav_Bar)
            '
            '________________________________________________________________________________
            '
            ' Este Método é responsavel Por Carregar as Variaveis de Configurações do Programa
            '________________________________________________________________________________
            '
            Call Carrega_Configuracoes_Formulario(Me)

            ' When no caller name was set, the form's own name from frm_Nome is used instead.
            ' Selecionar only writes Codigo_Pesquisado when frm_Chamou equals
            ' "frm_Interface_Rede"; for any other value it just closes.
            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            ' Assigning SelectedIndex fires cmb_Campos_SelectedIndexChanged, which enables or
            ' disables cmb_Metodo, clears txt_Texto and focuses it. An index outside the list
            ' (other than -1) throws ArgumentOutOfRangeException, which the Catch below reports.
            cmb_Campos.SelectedIndex = Codigo_Campo
            ' This runs after the field change has emptied txt_Texto, so
            ' cmb_Metodo_SelectedIndexChanged fires but starts no search. In Pesquisar, index 0
            ' means a prefix match and any other index means a contains match.
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub


#End Region

#Region "Rotinas Pesquisa Pré-Venda"

    ''' <summary>
    ''' Each button image is taken by a fixed index from frm_Principal.img_Menus, and the navigator
    ''' shares the same ImageList. If an index is missing, the buttons after it keep no image, and
    ''' the error is shown with MsgBox rather than Trata_Erros.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            ' -------------------------------------------------------
            ' Carrega o ImageList de Imagens da MDI na Barra de Ferramentas
            ' -------------------------------------------------------
            '
            Me.Nav_Bar.ImageList = frm_Principal.img_Menus
            '
            ' -------------------------------------------------------
            ' Carrega as Imagens dos Botões
            ' -------------------------------------------------------
            '
            Me.btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            Me.btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            Me.btn_CancelaPreVenda.Image = frm_Principal.img_Menus.Images(12)
            Me.btn_Sair.Image = frm_Principal.img_Menus.Images(9)
            '
        Catch Ex As Exception
            '
            MsgBox(Err.Description)
            '
        End Try
    End Sub

    ''' <summary>
    ''' Nothing is queried unless Get_Texto_Pesquisa returns True. The filter always starts with
    ''' CD_ID &gt; 0, and blank text adds no field condition, so every permitted row is listed. Only
    ''' Empresa and Filial text is quoted, with each ' doubled. For example, field 1, method 1 and
    ''' text A'B give "(CD_ID &gt; 0) AND (DS_EMPRESA Like '%A''B%')". For field 0, CLng rejects
    ''' non-numeric text with an exception that goes to Trata_Erros.
    ''' </summary>
    Private Sub Pesquisar()
        '
        Dim Sql As String
        ' A fresh DataSet and BindingSource are created on each call, so rows from an earlier
        ' search are not merged into the new result.
        Dim ds_Produtos As New DataSet
        Dim dt_Produtos As New BindingSource
        '
        Try
            '
            Dim STR_Where As String
            '
            ' _________________________________________________________________________________________
            '
            ' Pesquisar Configurações de Rede
            ' _________________________________________________________________________________________
            '
            If Get_Texto_Pesquisa(txt_Texto, False) = False Then Exit Sub
            '
            STR_Where = "(CD_ID > 0)"
            '
            If Codigo_Usuario <> 0 Then
                ' The branch and company filter is added only when Codigo_Usuario is non-zero. The
                ' codes are concatenated as numbers, so Codigo_Filial 2 and Codigo_Empresa 1
                ' append " AND (CD_FILIAL = 2) AND (CD_EMPRESA = 1)".
                STR_Where = STR_Where & " AND (CD_FILIAL = " & Codigo_Filial & ") AND (CD_EMPRESA = " & Codigo_Empresa & ")"
            End If
            '
            If Trim(txt_Texto.Text) <> "" Then
                '
                Select Case cmb_Campos.SelectedIndex
                    '
                    Case 0 'Configuração
                        '
                        STR_Where = STR_Where & " AND (CD_ID =" & CLng(txt_Texto.Text) & ")"
                        '
                    Case 1 'Empresa
                        '
                        If cmb_Metodo.SelectedIndex = 0 Then
                            '
                            STR_Where = STR_Where & " AND (DS_EMPRESA Like '" & Replace(txt_Texto.Text, "'", "''") & "%')"
                            '
                        Else
                            '
                            STR_Where = STR_Where & " AND (DS_EMPRESA Like '%" & Replace(txt_Texto.Text, "'", "''") & "%')"
                            '
                        End If
                        '
                    Case 2 'Filial
                        '
                        If cmb_Metodo.SelectedIndex = 0 Then
                            '
                            STR_Where = STR_Where & " AND (DS_FILIAL Like '" & Replace(txt_Texto.Text, "'", "''") & "%')"
                            '
                        Else
                            '
                            STR_Where = STR_Where & " AND (DS_FILIAL Like '%" & Replace(txt_Texto.Text, "'", "''") & "%')"
                            '
                        End If
                        '
                End Select

            End If
            '
            Sql = "SELECT * FROM DBO.SEL_SAT_CONFIGURACOES_REDE WHERE (" & STR_Where & ") ORDER BY CD_ID"
            '
            sta_Info.Text = "Aguarde... Pesquisando Dados."
            '
            Call Loading_Inicia()
            '
            Call Set_Data_Pesquisa(Sql, ds_Produtos, "SEL_SAT_CONFIGURACOES_REDE", 0)
            '
            dt_Produtos.DataSource = ds_Produtos
            ' This relies on Set_Data_Pesquisa having created a table named
            ' SEL_SAT_CONFIGURACOES_REDE in ds_Produtos. If that table is absent, Tables returns
            ' Nothing, and reading TableName throws into the Catch.
            dt_Produtos.DataMember = ds_Produtos.Tables("SEL_SAT_CONFIGURACOES_REDE").TableName
            ' The navigator and the grid share one BindingSource, so moving with the navigator
            ' changes dgv_Pesquisa.CurrentRow, which is the row Selecionar reads.
            Me.Nav_Bar.BindingSource = dt_Produtos
            ' RowCount is checked right after binding to choose between the "no records" message
            ' and moving focus to the grid, where Enter selects.
            dgv_Pesquisa.DataSource = dt_Produtos
            '
            If dgv_Pesquisa.RowCount = 0 Then
                '
                MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", vbInformation, My.Application.Info.Title)
                '
            Else
                '
                dgv_Pesquisa.Focus()
                '
            End If
            '
            Call Loading_Fim()
            '
            STR_Where = String.Empty
            Sql = String.Empty
            '
            sta_Info.Text = "Pronto."
            '
        Catch ex As Exception
            '
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
            '
        End Try
    End Sub

    Private Sub Multi_Selecao()
        Try
            '
            ' Verifica se algum Registro foi Localizado
            '
            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub
            '
            sta_Info.Text = "Aguarde... Selecionando Dados."
            '
            Select Case frm_Chamou
                '
                Case ""
                    '
            End Select
            '
            Me.Close()
            '
        Catch ex As Exception
            '
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
            '
        End Try
    End Sub

    ''' <summary>
    ''' If the grid has no rows, this returns without closing, so the user can search again.
    ''' Otherwise it takes the first cell of the current row, not the clicked cell, and closes the
    ''' form, which runs FormClosed.
    ''' </summary>
    Private Sub Selecionar()
        Try
            '
            ' Verifica se algum Registro foi Localizado
            '
            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub
            '
            sta_Info.Text = "Aguarde... Selecionando Dados."
            '
            Select Case frm_Chamou
                '
                Case "frm_Interface_Rede"
                    '
                    Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells(0).Value
                    '
            End Select
            '
            Me.Close()
            '
        Catch ex As Exception
            '
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
            '
        End Try
    End Sub

    ''' <summary>
    ''' The columns are looked up by name before any data is bound, so they must already exist on
    ''' the grid. A missing name throws and skips the lines after it, including the
    ''' AutoGenerateColumns switch. With AutoGenerateColumns False, binding the view adds no column
    ''' for each of its fields.
    ''' </summary>
    Private Sub Alinha_Header()
        '
        Try
            '
            dgv_Pesquisa.Columns("CD_ID").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("CD_EMPRESA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("CD_FILIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.AutoGenerateColumns = False
            '
        Catch ex As Exception
            '
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
            '
        End Try

    End Sub

#End Region

#Region "Fechando Tela"

    ''' <summary>
    ''' The status text tells the user what to type for the current field. For an index with no Case
    ''' here (3 or -1), the previous text stays.
    ''' </summary>
    Private Sub txt_Texto_GotFocus(sender As Object, e As EventArgs) Handles txt_Texto.GotFocus
        Try
            Call ComFocus(txt_Texto, "", 0)

            Select Case cmb_Campos.SelectedIndex
                Case 0
                    st_Pesquisa.Text = "Código da Configuração."
                Case 1
                    st_Pesquisa.Text = "Nome da Empresa."
                Case 2
                    st_Pesquisa.Text = "Nome da Filial."
            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Emptying the shared names means the next time this form is shown, frm_Chamou starts blank
    ''' and is replaced by frm_Nome in Shown.
    ''' </summary>
    Private Sub frm_PesqInterfaceRedeSAT_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        Try
            frm_Nome = String.Empty
            frm_Chamou = String.Empty
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' The Cd_Pesquisar shortcut starts a search only when Shift is not held; Shift plus the same
    ''' key does nothing here.
    ''' </summary>
    Private Sub frm_PesqInterfaceRedeSAT_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        '___________________________________________________________________________________
        '
        ' Monitora as Teclas de Atalho
        '___________________________________________________________________________________
        '
        Try
            '
            If e.KeyCode = Cd_Pesquisar And e.Shift = 0 Then
                '
                e.Handled = False
                '
                Call Pesquisar()
                '
            End If
            '
        Catch ex As Exception
            '
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
            '
        End Try
    End Sub

    ''' <summary>
    ''' Enter (13) is marked handled at form level. Esc (27) closes the form, which goes through
    ''' FormClosed and clears the shared names.
    ''' </summary>
    Private Sub frm_PesqInterfaceRedeSAT_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

        Try
            Select Case Asc(e.KeyChar)
                '
                Case 13 'Teclou Enter
                    '
                    e.Handled = True
                    '
                Case 27 'Tecla Esc - Fechar Formulário
                    Me.Close()
            End Select
            '

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Enter in the text box runs the same search as the button and the shortcut key.
    ''' </summary>
    Private Sub txt_Texto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                ' Realiza a Consulta
                Call Pesquisar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The typed character is replaced by the result of a filter. Indices 0 and 3 pass its
    ''' character code through Numeros, and index 1 passes the character through Letras. Index 2
    ''' (Filial) is left unfiltered.
    ''' </summary>
    Private Sub txt_Texto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            Select Case cmb_Campos.SelectedIndex
                Case Is = 0, 3 'Apenas numeros
                    '
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                    '
                Case 1 'Apenas Letras
                    '
                    e.KeyChar = Letras(e.KeyChar)
                    '
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Changing between prefix and contains matching repeats the search at once, but only when
    ''' there is text to match.
    ''' </summary>
    Private Sub cmb_Metodo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try
            If Trim(txt_Texto.Text) <> "" Then
                '
                Call Pesquisar()
                '
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Code fields (0 and 3) disable the method combo because Pesquisar compares CD_ID with "=",
    ''' where prefix or contains has no meaning. The text is cleared so that input typed for one
    ''' field, such as letters, is not sent to a numeric field where CLng would reject it.
    ''' </summary>
    Private Sub cmb_Campos_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try

            Select Case cmb_Campos.SelectedIndex
                Case 0, 3 ' Código
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select

            txt_Texto.Text = ""

            txt_Texto.Focus()


        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_LostFocus(sender As Object, e As EventArgs) Handles txt_Texto.LostFocus
        Try
            Call SemFocus(txt_Texto, 1)


        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Botões da Barra Comandos"

    ' ---------------------------------------------------------
    '
    ' Barra de Botões
    '
    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            Call Pesquisar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Clicking btn_CancelaPreVenda runs Selecionar, returning the first cell of the current row
    ''' and closing the form.
    ''' </summary>
    Private Sub btn_MultiSelecao_Click(sender As Object, e As EventArgs) Handles btn_CancelaPreVenda.Click
        Try
            Call Selecionar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Closing here also goes through FormClosed, so the shared caller names are cleared without a
    ''' selection being written.
    ''' </summary>
    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try

            ' Fecha o Formulario de Pesquisa
            Me.Close()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ' Fim Barra de Butões ---------------------------------------
    ' ---------------------------------------------------------
    '
    ' Grid de Retorno Pesquisa
    '
    Private Sub dgv_Pesquisa_Click(sender As Object, e As EventArgs) Handles dgv_Pesquisa.Click
        If dgv_Pesquisa.RowCount > 0 Then

        End If
    End Sub

    ''' <summary>
    ''' A double click anywhere on the grid selects CurrentRow, which the shared BindingSource keeps
    ''' in step with the navigator.
    ''' </summary>
    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        Call Selecionar()
    End Sub

    ''' <summary>
    ''' Enter on the grid selects the current row; Selecionar itself exits when the grid is empty.
    ''' </summary>
    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            ' Aciona a Tecla Enter
            If e.KeyCode = Keys.Enter Then
                ' Busca as Informações da LInha Selecionada
                Call Selecionar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub dgv_Pesquisa_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgv_Pesquisa.CellFormatting


    End Sub

    ' Fim Grid de Retorno Pesquisa
#End Region

End Class

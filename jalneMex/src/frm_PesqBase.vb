' Search window that the search forms of this part (frm_PesqCME, frm_PesqCidade, ...) inherit: it holds
' their common controls and event plumbing; each form gives its SQL, its columns, its status texts and
' the screens it hands the chosen row back to.
Public MustInherit Class frm_PesqBase

    ''' <summary>The view or table searched, also the name of the loaded table.</summary>
    Protected MustOverride ReadOnly Property Visao As String

    ''' <summary>The table shown by the information button.</summary>
    Protected MustOverride ReadOnly Property Tabela As String

    ''' <summary>The code column, centred in the header and handed back to the caller's code field.</summary>
    Protected MustOverride ReadOnly Property Coluna_Codigo As String

    ''' <summary>The column handed back to the caller's name label.</summary>
    Protected Overridable ReadOnly Property Coluna_Descricao As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>Builds the search command from the chosen field, method and text.</summary>
    Protected MustOverride Function Comando_Pesquisa() As String

    ''' <summary>Hands the chosen row back to the screen named by frm_Chamou.</summary>
    Protected Overridable Sub Retornar_Chamador()
    End Sub

    ''' <summary>Shows in the status bar what the chosen field is.</summary>
    Protected MustOverride Sub Mostra_Dica_Campo()

    ''' <summary>Filters a key typed in the text: digits for the code field, letters for the others.</summary>
    Protected Overridable Sub Filtra_Tecla(e As KeyPressEventArgs)
        Select Case cmb_Campos.SelectedIndex
            Case 0
                e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
            Case Else
                e.KeyChar = Letras(e.KeyChar, False)
        End Select
    End Sub

    ''' <summary>Enables the starts-with or contains choice for the chosen field.</summary>
    Protected Overridable Sub Habilita_Metodo()
        ' A code is matched by equality, so the starts-with or contains choice does not apply.
        cmb_Metodo.Enabled = (cmb_Campos.SelectedIndex <> 0)
    End Sub

    Private Sub Pesquisar()
        Try
            Dim Comando As String
            Dim Dt_Pesquisa As DataSet = New DataSet
            Dim Bs_Pesquisa As BindingSource = New BindingSource

            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            If Get_Texto_Pesquisa(txt_Texto, True) = False Then
                Exit Sub
            End If

            Comando = Comando_Pesquisa()

            st_Pesquisa.Text = "Aguarde... Pesquisando Dados."
            Application.DoEvents()

            Call Loading_Inicia()
            Call Set_Data_Pesquisa(Comando, Dt_Pesquisa, Visao, 0)

            Bs_Pesquisa.DataSource = Dt_Pesquisa
            Bs_Pesquisa.DataMember = Dt_Pesquisa.Tables(Visao).TableName
            Ordenar_Dados_Configuracao_Usuario(Bs_Pesquisa)

            Nav_Bar.BindingSource = Bs_Pesquisa
            dgv_Pesquisa.DataSource = Bs_Pesquisa

            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & Chr(13) & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If
            Call Loading_Fim()

            st_Pesquisa.Text = "Pronto."
        Catch ex As Exception
            Call Loading_Fim()
            st_Pesquisa.Text = "Pronto."
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub Selecionar()
        Try
            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

            st_Pesquisa.Text = "Aguarde... Selecionando Dados."

            Call Retornar_Chamador()

            Me.Close()
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Hands the chosen row back to the screen that opened the search: its code field gets the code
    ''' column and its name label the description column. The screen is found among the open forms by name.
    ''' </summary>
    Protected Sub Retornar(Formulario As String, Campo_Codigo As String, Campo_Descricao As String)
        Dim Tela As Form = Application.OpenForms(Formulario)
        If Tela Is Nothing Then Exit Sub

        For Each Campo As Control In Tela.Controls.Find(Campo_Codigo, True)
            Campo.Text = dgv_Pesquisa.CurrentRow.Cells(Coluna_Codigo).Value.ToString
            Call Provider_Erro(ErrorProvider, Campo, "")
        Next
        For Each Campo As Control In Tela.Controls.Find(Campo_Descricao, True)
            Campo.Text = dgv_Pesquisa.CurrentRow.Cells(Coluna_Descricao).Value.ToString
        Next
        SendKeys.Send("{TAB}")
    End Sub

    Private Sub Carrega_Imagens()
        Try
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
            dgv_Pesquisa.Columns(Coluna_Codigo).HeaderCell.Style.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.AutoGenerateColumns = False
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Texto_GotFocus(sender As Object, e As EventArgs) Handles txt_Texto.GotFocus
        Try
            Call ComFocus(txt_Texto, "", 0)
            Call Mostra_Dica_Campo()
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Texto_LostFocus(sender As Object, e As EventArgs) Handles txt_Texto.LostFocus
        Call SemFocus(txt_Texto, 1)
    End Sub

    Private Sub frm_PesqBase_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        frm_Nome = String.Empty
        frm_Chamou = String.Empty
    End Sub

    Private Sub frm_PesqBase_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Cd_Pesquisar And e.Shift = False Then
                e.Handled = False
                Call Pesquisar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_PesqBase_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Select Case Asc(e.KeyChar)
            Case 13
                e.Handled = True
            Case 27
                Me.Close()
        End Select
    End Sub

    Private Sub txt_Texto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Texto.KeyDown
        If e.KeyCode = Keys.Enter Then Call Pesquisar()
    End Sub

    Private Sub txt_Texto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            Call Filtra_Tecla(e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub cmb_Metodo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        If Trim(txt_Texto.Text) <> "" Then Call Pesquisar()
    End Sub

    Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            Call Habilita_Metodo()
            txt_Texto.Text = ""
            txt_Texto.Focus()
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_PesqBase_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call Alinha_Header()
    End Sub

    Private Sub frm_PesqBase_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Call Carrega_Imagens()
            Call Dicas_BarraMenu(Me, Nav_Bar)
            Call Carrega_Configuracoes_Formulario(Me)
            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If
            cmb_Campos.SelectedIndex = Codigo_Campo
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        SendKeys.Send("{" + Busca_Descricao_Tecla(Cd_Pesquisar) + "}")
    End Sub

    Private Sub btn_MultiSelecao_Click(sender As Object, e As EventArgs) Handles btn_MultiSelecao.Click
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
            Call Informacao_Tabelas(Me, Tabela, Visao)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

End Class

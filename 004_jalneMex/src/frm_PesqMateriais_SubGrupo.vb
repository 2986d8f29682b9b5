' Search form of this part that its callers open (Centra_Pesquisa) and no file of the first commit
' holds; written from those callers in the manner of frm_PesqMateriais_Grupo.
Public Class frm_PesqMateriais_SubGrupo

    Private Sub Pesquisar()
        Try
            Dim Filtro As String
            Dim Comando As String
            Dim Dt_Pesquisa As DataSet = New DataSet
            Dim Bs_Pesquisa As BindingSource = New BindingSource

            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            If Get_Texto_Pesquisa(txt_Texto, True) = False Then
                Exit Sub
            End If

            Filtro = "(CD_SUBGRUPO > 0)"

            If Trim(txt_Texto.Text) <> "" Then
                Select Case cmb_Campos.SelectedIndex
                    Case 0
                        Filtro = Filtro + " AND (CD_SUBGRUPO =" + Trim(Str(Val(txt_Texto.Text))) + ")"
                    Case 1
                        If cmb_Metodo.SelectedIndex = 0 Then
                            Filtro = Filtro + " AND (DS_SUBGRUPO Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                        Else
                            Filtro = Filtro + " AND (DS_SUBGRUPO Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                        End If
                    Case 2
                        If cmb_Metodo.SelectedIndex = 0 Then
                            Filtro = Filtro + " AND (DS_GRUPO Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                        Else
                            Filtro = Filtro + " AND (DS_GRUPO Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                        End If
                End Select
            End If

            If cmb_Metodo.SelectedIndex = 1 Then
                Filtro = Monta_Filtro_Like(Filtro, txt_Texto)
            End If

            Filtro = Filtro_Binding_Source_Pesquisa(Filtro)

            Comando = "SELECT * FROM DBO.SEL_MATERIAIS_SUBGRUPO WHERE (" + Filtro + ") ORDER BY CD_SUBGRUPO"

            st_Pesquisa.Text = "Aguarde... Pesquisando Dados."
            Application.DoEvents()

            Call Loading_Inicia()
            Call Set_Data_Pesquisa(Comando, Dt_Pesquisa, "SEL_MATERIAIS_SUBGRUPO", 0)

            Bs_Pesquisa.DataSource = Dt_Pesquisa
            Bs_Pesquisa.DataMember = Dt_Pesquisa.Tables("SEL_MATERIAIS_SUBGRUPO").TableName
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
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub Selecionar()
        Try
            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

            st_Pesquisa.Text = "Aguarde... Selecionando Dados."

            Select Case frm_Chamou
                Case "frm_Exportar_Outros_SubGrupos"
                    ' This caller takes several subgroups at once (Centra_Pesquisa allows it the
                    ' multiple selection), joined by ";" as frm_PesqMateriais_Grupo does for groups.
                    If dgv_Pesquisa.SelectedRows.Count > 1 Then
                        Call Retornar_Varios("frm_Exportar_Outros", "txt_SubGrupo", "lbl_SubGrupo")
                    ElseIf dgv_Pesquisa.SelectedRows.Count = 1 Then
                        Call Retornar("frm_Exportar_Outros", "txt_SubGrupo", "lbl_SubGrupo")
                    End If
                Case "frm_Importar_Arquivo_Entrada_MD_SubGrupo_MD"
                    Call Retornar("frm_Importar_Arquivo_Entrada_MD", "txt_SubGrupo", "lbl_SubGrupo")
                Case "frm_Importar_Arquivo_MFD_PDV_Cotepe_SubGrupo"
                    Call Retornar("frm_Importar_Arquivo_MFD_PDV_Cotepe", "txt_SubGrupo", "lbl_SubGrupo")
                Case "frm_Exportar_FCI"
                    Call Retornar("frm_Exportar_FCI", "txt_SubGrupo", "lbl_SubGrupo")
                Case "frm_Importar_Dados_Importar"
                    Call Retornar("frm_Importar_Dados", "txt_SubGrupo", "lbl_SubGrupo")
                Case "frm_Importar_SPED_Importar"
                    Call Retornar("frm_Importar_SPED", "txt_SubGrupo", "lbl_SubGrupo")
                Case "frm_Importar_NFCeSAT_SubGrupo"
                    Call Retornar("frm_Importar_NFCeSAT", "txt_SubGrupo", "lbl_SubGrupo")
            End Select

            Me.Close()
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Hands the chosen row back to the screen that opened the search: its code field gets CD_SUBGRUPO and
    ''' its name label DS_SUBGRUPO. The screen is found among the open forms by name.
    ''' </summary>
    Private Sub Retornar(Formulario As String, Campo_Codigo As String, Campo_Descricao As String)
        Dim Tela As Form = Application.OpenForms(Formulario)
        If Tela Is Nothing Then Exit Sub

        For Each Campo As Control In Tela.Controls.Find(Campo_Codigo, True)
            Campo.Text = dgv_Pesquisa.CurrentRow.Cells("CD_SUBGRUPO").Value.ToString
            Call Provider_Erro(ErrorProvider, Campo, "")
        Next
        For Each Campo As Control In Tela.Controls.Find(Campo_Descricao, True)
            Campo.Text = dgv_Pesquisa.CurrentRow.Cells("DS_SUBGRUPO").Value.ToString
        Next
        SendKeys.Send("{TAB}")
    End Sub

    Private Sub Retornar_Varios(Formulario As String, Campo_Codigo As String, Campo_Descricao As String)
        Dim Tela As Form = Application.OpenForms(Formulario)
        If Tela Is Nothing Then Exit Sub

        Dim Codigos As String = ""
        For i As Integer = 0 To dgv_Pesquisa.RowCount - 1
            If dgv_Pesquisa.Rows(i).Selected Then
                Codigos = Codigos & dgv_Pesquisa.Rows(i).Cells("CD_SUBGRUPO").Value & ";"
            End If
        Next
        For Each Campo As Control In Tela.Controls.Find(Campo_Codigo, True)
            Campo.Text = Mid(Codigos, 1, Len(Codigos) - 1)
            Call Provider_Erro(ErrorProvider, Campo, "")
        Next
        For Each Campo As Control In Tela.Controls.Find(Campo_Descricao, True)
            Campo.Text = "SELEÇÃO MULTIPLA"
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
            dgv_Pesquisa.Columns("CD_SUBGRUPO").HeaderCell.Style.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.AutoGenerateColumns = False
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Texto_GotFocus(sender As Object, e As EventArgs) Handles txt_Texto.GotFocus
        Try
            Call ComFocus(txt_Texto, "", 0)
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    st_Pesquisa.Text = "Código do SubGrupo."
                Case 1
                    st_Pesquisa.Text = "Nome do SubGrupo."
                Case 2
                    st_Pesquisa.Text = "Nome do Grupo."
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Texto_LostFocus(sender As Object, e As EventArgs) Handles txt_Texto.LostFocus
        Call SemFocus(txt_Texto, 1)
    End Sub

    Private Sub frm_PesqMateriais_SubGrupo_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        frm_Nome = String.Empty
        frm_Chamou = String.Empty
    End Sub

    Private Sub frm_PesqMateriais_SubGrupo_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Cd_Pesquisar And e.Shift = False Then
                e.Handled = False
                Call Pesquisar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_PesqMateriais_SubGrupo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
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
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                Case Else
                    e.KeyChar = Letras(e.KeyChar, False)
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub cmb_Metodo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        If Trim(txt_Texto.Text) <> "" Then Call Pesquisar()
    End Sub

    Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            ' A code is matched by equality, so the starts-with or contains choice does not apply.
            cmb_Metodo.Enabled = (cmb_Campos.SelectedIndex <> 0)
            txt_Texto.Text = ""
            txt_Texto.Focus()
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_PesqMateriais_SubGrupo_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call Alinha_Header()
    End Sub

    Private Sub frm_PesqMateriais_SubGrupo_Shown(sender As Object, e As EventArgs) Handles Me.Shown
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
            Call Informacao_Tabelas(Me, "TBL_MATERIAIS_SUBGRUPO", "SEL_MATERIAIS_SUBGRUPO")
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

End Class

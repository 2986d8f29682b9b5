' Lets the user search the managerial chart of accounts for the current company and passes the
' chosen account to whichever form opened the search. The shared values frm_Chamou and frm_Nome
' identify that caller. Shown and Pesquisar copy frm_Nome into frm_Chamou when it is empty,
' Pesquisar uses it to restrict the classification, Selecionar uses it to decide where the
' selected row goes, and FormClosed clears both. Pesquisar builds a WHERE clause from the field
' combo, the method combo and the search text, runs it through Set_Data_Pesquisa, and binds the
' result to the grid and the navigator through one BindingSource.
Imports System.Data
Imports System.Data.SqlClient

Imports nMivorio.Configuracoes
Imports nMivorio.Tools
Imports nMivorio.Tools.nMivorioTools
Imports Mivorio.Empresarial.Utilitarios
Public Class frm_PesqContabil_Plano_Contas_Gerencial
    ''' <summary>
    ''' Takes icons from the main form's shared image list by position, so each button's icon
    ''' depends on the order of that list. A failure here shows a message box instead of going
    ''' through Trata_Erros.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            Nav_Bar.ImageList = prj_PDV.frm_Principal.img_Menus
            btn_Pesquisar.Image = prj_PDV.frm_Principal.img_Menus.Images(3)
            btn_Ajuda.Image = prj_PDV.frm_Principal.img_Menus.Images(7)
            btn_MultiSelecao.Image = prj_PDV.frm_Principal.img_Menus.Images(11)
            btn_Informacao.Image = prj_PDV.frm_Principal.img_Menus.Images(8)
            btn_Sair.Image = prj_PDV.frm_Principal.img_Menus.Images(9)
        Catch Exc As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
    Private Sub Pesquisar()
        Try
            ' Repeats the fallback from Shown so the classification filter below always sees a
            ' caller name when one was set in frm_Nome.
            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If
            Dim ds_Consulta As New DataSet
            Dim strSQL As String
            Dim bs_Consulta As New BindingSource
            ' Single quotes are removed because the text is joined straight into SQL string
            ' literals, where a quote would end the literal early.
            txt_Texto.Text = Replace(txt_Texto.Text, "'", "")
            ' When Get_Texto_Pesquisa returns False the search stops before any query is built.
            If Not Get_Texto_Pesquisa(txt_Texto, False) Then Exit Sub
            'Aplica Filtros...
            strSQL = "(CD_CONTA_GERENCIAL > 0) AND (CD_EMPRESA = " & Codigo_Empresa & ")"
            ' The base filter skips code 0 and keeps only rows of Codigo_Empresa. The caller's
            ' name then narrows the classification prefix: '1%' or '2%' for the two entity forms.
            ' For the title settlement form, the first two characters of its lab_Origem label
            ' decide: "CR" adds '1%', "CP" adds '2%', and anything else adds nothing. Unknown
            ' callers get no extra filter.
            Select Case frm_Chamou
                Case "frm_Entidades_Conta_Contabil_Cliente"
                    strSQL = strSQL + " AND (DS_CLASSIFICACAO Like '1%')"
                Case "frm_Entidades_Conta_Contabil_Fornecedor"
                    strSQL = strSQL + " AND (DS_CLASSIFICACAO Like '2%')"
                Case "frm_Financeiro_Baixa_Titulos_Baixa"
                    Select Case Mid(frm_Financeiro_Baixa_Titulos_Baixa.lab_Origem.Text, 1, 2)
                        Case "CR"
                            strSQL = strSQL + " AND (DS_CLASSIFICACAO Like '1%')"
                        Case "CP"
                            strSQL = strSQL + " AND (DS_CLASSIFICACAO Like '2%')"
                    End Select
                Case Else
            End Select

            ' Text filters apply only to non-blank text. For the code field, CLng converts the
            ' text, so "007" becomes "CD_CONTA_GERENCIAL =7", and non-numeric text raises an error
            ' that ends in Trata_Erros. For the name field, method 0 gives a prefix match such as
            ' 'CAIXA%', and any other method gives a contains match such as '%CAIXA%'.
            If Trim(txt_Texto.Text) <> "" Then
                Select Case cmb_Campos.SelectedIndex
                    Case 0 'Código
                        strSQL = strSQL + " AND (CD_CONTA_GERENCIAL =" + CStr(CLng(txt_Texto.Text)) + ")"
                    Case 1 'Nome
                        Select Case cmb_Metodo.SelectedIndex
                            Case 0
                                strSQL = strSQL + " AND (DS_CONTA_GERENCIAL Like '" + txt_Texto.Text + "%')"
                            Case Else
                                strSQL = strSQL + " AND (DS_CONTA_GERENCIAL Like '%" + txt_Texto.Text + "%')"
                        End Select
                End Select
            End If
            ' This extra pass through Monta_Filtro_Like depends only on the method index. It runs
            ' even when the code field is selected or the text is blank.
            If cmb_Metodo.SelectedIndex = 1 Then
                strSQL = Monta_Filtro_Like(strSQL, txt_Texto)
            End If
            ' The finished filter is wrapped in parentheses, so its AND terms stay grouped, and
            ' rows come back sorted by code.
            Dim strSQL_WHERE = "SELECT CD_CONTA_GERENCIAL, DS_CLASSIFICACAO, DS_CONTA_GERENCIAL " & _
                               "FROM DBO.SEL_CONTABIL_PLANO_CONTAS_GERENCIAL " & _
                               "WHERE (" & strSQL & ") ORDER BY CD_CONTA_GERENCIAL"
            sta_Info.Text = "Aguarde... Pesquisando Dados."
            ' Lets the status label repaint before the blocking query starts.
            Application.DoEvents()
            Loading_Inicia()
            ' The table name passed here must match the one looked up below. With another name,
            ' Tables(...) would find no table and the binding would fail.
            Set_Data_Pesquisa(strSQL_WHERE, ds_Consulta, "SEL_CONTABIL_PLANO_CONTAS_GERENCIAL", 0)
            bs_Consulta.DataSource = ds_Consulta
            bs_Consulta.DataMember = ds_Consulta.Tables("SEL_CONTABIL_PLANO_CONTAS_GERENCIAL").TableName
            ' The grid and the navigator share one BindingSource, so moving in either one moves
            ' the current row that Selecionar reads.
            Nav_Bar.BindingSource = bs_Consulta
            dgv_Pesquisa.DataSource = bs_Consulta
            ' With no rows the user is told and focus stays where it was. Otherwise the grid gets
            ' focus, so Enter selects straight away.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If
            Loading_Fim()
            strSQL = String.Empty
            strSQL_WHERE = String.Empty
            sta_Info.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub Multi_Selecao()
        Try
            If dgv_Pesquisa.RowCount > 0 Then
                sta_Info.Text = "Aguarde... Selecionando Dados."
                Select Case frm_Chamou
                    Case ""
                End Select
                Me.Close()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Acts only when the grid has rows. With zero rows the form stays open. For
    ''' frm_Plano_Contas_Gerencial the current row's code goes into the shared Codigo_Pesquisado.
    ''' For frm_Custos_Desdobramentos the code and the name are written into that form's controls,
    ''' its error marker is cleared and TAB is sent. Any other caller receives nothing, but the form
    ''' still closes.
    ''' </summary>
    Private Sub Selecionar()
        Try
            If dgv_Pesquisa.RowCount > 0 Then
                sta_Info.Text = "Aguarde... Selecionando Dados."
                Select Case frm_Chamou
                    Case "frm_Plano_Contas_Gerencial"
                        Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells("CD_CONTA_GERENCIAL").Value
                    Case "frm_Custos_Desdobramentos"
                        frm_Custos_Desdobramentos.txt_Conta_Gerencial.Text = dgv_Pesquisa.CurrentRow.Cells("CD_CONTA_GERENCIAL").Value
                        frm_Custos_Desdobramentos.lbl_Conta_Gerencial.Text = dgv_Pesquisa.CurrentRow.Cells("DS_CONTA_GERENCIAL").Value
                        Provider_Erro(frm_Principal.ErrorProvider, frm_Custos_Desdobramentos.txt_Conta_Gerencial, "")
                        SendKeys.Send("{TAB}")
                    Case Else
                End Select
                Me.Close()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub Alinha_Header()
        Try
            dgv_Pesquisa.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.AutoGenerateColumns = False
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' The status hint follows the field chosen in cmb_Campos.
    ''' </summary>
    Private Sub txt_Texto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Texto.GotFocus
        Try
            ComFocus(txt_Texto, "", 0)
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    st_Pesquisa.Text = "Código da Conta Gerencial."
                Case 1
                    st_Pesquisa.Text = "Nome da Conta Gerencial."
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Clearing both shared names stops the next search opened from another form from inheriting
    ''' this caller. Shown and Pesquisar refill frm_Chamou only when it is empty.
    ''' </summary>
    Private Sub frm_PesqContabil_Plano_Contas_Gerencial_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            frm_Nome = ""
            frm_Chamou = ""
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Esc (27) closes the form. Enter (13) is marked handled so the character is not passed on;
    ''' the search itself runs from the text box's KeyDown handler.
    ''' </summary>
    Private Sub frm_PesqContabil_Plano_Contas_Gerencial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            Select Case Asc(e.KeyChar)
                Case 27
                    Me.Close()
                Case 13
                    e.Handled = True
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Enter in the search box runs the same search as the button.
    ''' </summary>
    Private Sub txt_Texto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                Pesquisar()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' The typed key is replaced by what Numeros returns (the code field, given the character's
    ''' numeric value) or by what Letras returns (the name field).
    ''' </summary>
    Private Sub txt_Texto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            Select Case cmb_Campos.SelectedIndex
                Case 0 'Código
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                Case 1 'Nome
                    e.KeyChar = Letras(e.KeyChar)
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Changing the match method repeats the search only when there is text to search for.
    ''' </summary>
    Private Sub cmb_Metodo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try
            If Trim(txt_Texto.Text) <> "" Then
                Pesquisar()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' The method combo only matters for name searches, so it is disabled for the code field. The
    ''' text is cleared because text typed for one field may not suit the other; for example, a name
    ''' left in the code field would fail CLng.
    ''' </summary>
    Private Sub cmb_Campos_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select
            txt_Texto.Text = ""
            txt_Texto.Focus()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Pairs with ComFocus in the GotFocus handler.
    ''' </summary>
    Private Sub txt_Texto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Texto.LostFocus
        Try
            SemFocus(txt_Texto, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Images and saved form settings are loaded first, then the caller fallback runs, then the
    ''' combos are set from Codigo_Campo and X_Metodo. When cmb_Campos changes index, its handler
    ''' clears the search text, so the later cmb_Metodo change finds blank text and does not start a
    ''' search.
    ''' </summary>
    Private Sub frm_PesqContabil_Plano_Contas_Gerencial_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            Carrega_Imagens()
            Dicas_BarraMenu(Me, Nav_Bar)
            Carrega_Configuracoes_Formulario(Me)
            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If
            cmb_Campos.SelectedIndex = Codigo_Campo
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Pesquisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Pesquisar.Click
        Try
            Pesquisar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' The multi-select button performs the same single-row selection as a double-click or Enter in
    ''' the grid.
    ''' </summary>
    Private Sub btn_MultiSelecao_Click(sender As Object, e As EventArgs) Handles btn_MultiSelecao.Click
        Try
            Selecionar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        ' No Try block is needed here because Selecionar catches its own errors.
        Selecionar()
    End Sub
    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then Selecionar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Passes both the table name and the view name that Pesquisar reads from.
    ''' </summary>
    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try
            Informacao_Tabelas(Me, "TBL_CONTABIL_PLANO_CONTAS_GERENCIAL", "SEL_CONTABIL_PLANO_CONTAS_GERENCIAL")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

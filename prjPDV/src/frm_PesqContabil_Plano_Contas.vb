' Runs a search over chart-of-accounts rows from SEL_CONTABIL_PLANO_CONTAS for the current
' company, shows them in a grid, and hands the chosen row back to the form that opened it.
' Pesquisar builds a WHERE clause in three layers: a base company filter, a classification prefix
' that depends on the calling form, then the user's text filter. It runs the query through
' Set_Data_Pesquisa and binds the result to both the grid and Nav_Bar. The shared globals frm_Nome
' and frm_Chamou record who opened the form and steer both the filter and Selecionar, and
' FormClosed clears them.
Imports System.ComponentModel
Public Class frm_PesqContabil_Plano_Contas
    ''' <summary>
    ''' Takes every button image by fixed index from frm_Principal.img_Menus, and Nav_Bar uses that
    ''' same list. An index beyond the list's size raises an error, which is shown in a message box
    ''' instead of being logged through Trata_Erros.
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
            MsgBox(Err.Description)
        End Try
    End Sub
    Private Sub Pesquisar()
        Try
            ' frm_Chamou is overwritten from frm_Nome on every search, so the caller check below
            ' always uses the current frm_Nome, not the value set in Shown.
            frm_Chamou = frm_Nome

            Dim _Filtro As String

            Dim ds As New DataSet
            Dim bs As New BindingSource

            ' The text is later placed inside single-quoted Like literals, so apostrophes are
            ' removed first to keep them from closing the literal early.
            txt_Texto.Text = Replace(txt_Texto.Text, "'", "")

            ' If Get_Texto_Pesquisa returns False, the search stops before any filter is built or
            ' query is run.
            If Not Get_Texto_Pesquisa(txt_Texto, False) Then Exit Sub

            ' Base filter shared by every caller. For example, with Codigo_Empresa = 5, the caller
            ' frm_Materiais, field index 1, method 0 and the text "caixa", the final clause is
            ' "(CD_CONTA > 0) AND (CD_EMPRESA = 5) AND (DS_CLASSIFICACAO Like '3%') AND (DS_CONTA
            ' Like 'caixa%')".
            _Filtro = "(CD_CONTA > 0) " &
                      "AND (CD_EMPRESA = " & Codigo_Empresa & ")"

            'Verifica quem chamou o formulário, para filtrar de acordo com o formulário que chamou
            Select Case frm_Chamou
                Case "frm_Entidades_Conta_Contabil_Cliente"
                    _Filtro = _Filtro &
                              " AND (DS_CLASSIFICACAO Like '1%')"
                Case "frm_Entidades_Conta_Contabil_Fornecedor"
                    _Filtro = _Filtro &
                              " AND (DS_CLASSIFICACAO Like '2%')"
                Case "frm_Financeiro_Baixa_Titulos_Baixa"
                    ' For this caller, the first two characters of its lab_Origem label choose the
                    ' prefix. "CR" gives '1%', "CP" gives '2%', and any other origin adds no
                    ' classification filter.
                    Select Case Mid(frm_Financeiro_Baixa_Titulos_Baixa.lab_Origem.Text, 1, 2)
                        Case "CR"
                            _Filtro = _Filtro &
                                      " AND (DS_CLASSIFICACAO Like '1%')"
                        Case "CP"
                            _Filtro = _Filtro &
                                      " AND (DS_CLASSIFICACAO Like '2%')"
                    End Select
                Case "frm_Plano_Contas_Configuracao_Conta_Cliente"
                    _Filtro = _Filtro &
                              " AND (DS_CLASSIFICACAO Like '1%')"
                Case "frm_Plano_Contas_Configuracao_Conta_Fornecedor"
                    _Filtro = _Filtro &
                              " AND (DS_CLASSIFICACAO Like '2%')"
                Case "frm_Materiais", "frm_Materiais_SubGrupo"
                    _Filtro = _Filtro &
                                    " AND (DS_CLASSIFICACAO Like '3%')"
            End Select

            ' With empty text, only the base and caller filters apply, so the search lists every
            ' account the caller is allowed to see.
            If Not Trim(txt_Texto.Text) = "" Then
                Select Case cmb_Campos.SelectedIndex
                    Case 0 ' Código
                        ' Val reads only the leading digits, so "12a" gives 12. Text with no
                        ' leading digits gives 0, which can never match because of CD_CONTA > 0.
                        _Filtro = _Filtro &
                                  " AND (CD_CONTA =" & Val(txt_Texto.Text) & ")"
                    Case 1
                        ' Method 0 matches names that start with the text. Any other method
                        ' matches the text anywhere in the name.
                        If cmb_Metodo.SelectedIndex = 0 Then
                            _Filtro = _Filtro &
                                      " AND (DS_CONTA Like '" & txt_Texto.Text & "%')"
                        Else
                            _Filtro = _Filtro &
                                      " AND (DS_CONTA Like '%" & txt_Texto.Text & "%')"
                        End If
                End Select
            End If

            ' cmb_Metodo keeps its index even while it is disabled for code searches, so this step
            ' runs whenever method 1 is selected, whatever the field.
            If cmb_Metodo.SelectedIndex = 1 Then
                _Filtro = Monta_Filtro_Like(_Filtro, txt_Texto)
            End If

            ' X_TIPO is returned as 'A' when the stored value is 0 and 'S' for any other value.
            ' Rows are ordered by classification.
            Dim _SQL As String =
                      "SELECT CD_CONTA, " &
                              "DS_CLASSIFICACAO, " &
                              "DS_CONTA, " &
                              "NR_CPFCNPJ, " &
                              "CASE X_TIPO WHEN 0 then 'A' ELSE 'S' END AS X_TIPO " &
                        "FROM DBO.SEL_CONTABIL_PLANO_CONTAS " &
                       "WHERE (" & _Filtro & ") " &
                    "ORDER BY DS_CLASSIFICACAO"

            sta_Info.Text = "Aguarde... Pesquisando Dados."

            Loading_Inicia()

            ' The table name passed here must match the one read back on the next lines. If no
            ' table of that name exists, TableName raises and the error goes to Trata_Erros.
            Set_Data_Pesquisa(_SQL, ds, "SEL_CONTABIL_PLANO_CONTAS", 0)

            bs.DataSource = ds
            bs.DataMember = ds.Tables("SEL_CONTABIL_PLANO_CONTAS").TableName

            ' The grid and the navigator share one BindingSource, so moving in either one moves
            ' the current row in both.
            Nav_Bar.BindingSource = bs

            dgv_Pesquisa.DataSource = bs

            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & Chr(13) &
                      "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                ' Focus goes to the grid so that Enter there runs Selecionar straight away.
                dgv_Pesquisa.Focus()
            End If

            Loading_Fim()

            _Filtro = String.Empty
            _SQL = String.Empty
            sta_Info.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                       "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub Multi_Selecao()
        Try
            Dim _frm_Chamou As String

            If Not dgv_Pesquisa.RowCount > 0 Then Exit Sub

            sta_Info.Text = "Aguarde... Selecionando Dados."

            _frm_Chamou = frm_Chamou
            If _frm_Chamou = "" Then

            End If

            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                       "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Sends the grid's current row back according to frm_Chamou. For frm_Plano_Contas, only the
    ''' global Codigo_Pesquisado is set. For the write-off form, the code and name are written into
    ''' its controls. Any other caller gets nothing before the form closes.
    ''' </summary>
    Private Sub Selecionar()
        Try
            Dim _frm_Chamou As String

            If Not dgv_Pesquisa.RowCount > 0 Then Exit Sub

            sta_Info.Text = "Aguarde... Selecionando Dados."

            _frm_Chamou = frm_Chamou
            Select Case _frm_Chamou
                Case "frm_Plano_Contas"
                    ' CLng raises if the cell is empty, and the Catch then keeps the form open.
                    Codigo_Pesquisado = CLng(dgv_Pesquisa.CurrentRow.Cells("CD_CONTA").Value)
                Case "frm_Financeiro_Baixa_Titulos_Baixa"
                    frm_Financeiro_Baixa_Titulos_Baixa.txt_Conta_CTB.Text = CStr(dgv_Pesquisa.CurrentRow.Cells("CD_CONTA").Value)
                    frm_Financeiro_Baixa_Titulos_Baixa.lbl_Conta_CTB.Text = CStr(dgv_Pesquisa.CurrentRow.Cells("DS_CONTA").Value)
                    ' Passing an empty message clears any error marker left on the caller's
                    ' account field after it has been filled.
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Baixa_Titulos_Baixa.txt_Conta_CTB, "")
                    ' The Tab keystroke is queued before this form closes, so it is processed
                    ' after the close and moves focus onward from the filled field.
                    SendKeys.Send("{TAB}")
            End Select

            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                       "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub Alinha_Header()
        Try
            dgv_Pesquisa.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.AutoGenerateColumns = False
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                       "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Texto_GotFocus(sender As Object, e As EventArgs) Handles txt_Texto.GotFocus
        Try
            ' The hint below tells the user what the text box expects for the selected field.
            ComFocus(txt_Texto, "", 0)

            Select Case cmb_Campos.SelectedIndex
                Case 0
                    st_Pesquisa.Text = "Código da Conta Contábil."
                Case 1
                    st_Pesquisa.Text = "Nome da Conta Contábil."
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                       "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqContabil_Plano_Contas_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Clearing both globals here keeps the next search form that opens from inheriting
            ' this caller's filter and return target.
            frm_Nome = String.Empty
            frm_Chamou = String.Empty
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                       "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqContabil_Plano_Contas_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Dim _Tecla As Integer = Asc(e.KeyChar)

            Select Case _Tecla
                ' Enter (13) is marked handled so the keystroke goes no further. Escape (27)
                ' closes the form without returning anything.
                Case 13
                    e.Handled = True
                Case 27
                    Me.Close()
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                       "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            If e.KeyCode = Keys.Return Then Pesquisar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                       "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' In code mode, each typed character is passed through Numeros as an integer
                    ' and converted back to a character. In name mode, it goes through Letras.
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                Case 1
                    e.KeyChar = Letras(e.KeyChar)
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                       "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Metodo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try
            ' Changing the match method re-runs the search only when there is text to match.
            If Not Trim(txt_Texto.Text) = "" Then Pesquisar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                       "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' Code searches compare by equality, so the method combo is disabled. Clearing
                    ' the text and focusing the box also fires GotFocus, which updates the hint
                    ' for the new field.
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select
            txt_Texto.Text = ""
            txt_Texto.Focus()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                       "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_LostFocus(sender As Object, e As EventArgs) Handles txt_Texto.LostFocus
        Try
            SemFocus(txt_Texto, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                       "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqContabil_Plano_Contas_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Carrega_Imagens()
            Call Dicas_BarraMenu(Me, Nav_Bar)
            Call Carrega_Configuracoes_Formulario(Me)

            ' Carrega alguns defaults no combobox
            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            ' Setting these indexes fires the two SelectedIndexChanged handlers above, so they run
            ' after the form configuration has loaded. Codigo_Campo and X_Metodo supply the
            ' starting field and method.
            cmb_Campos.SelectedIndex = Codigo_Campo
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                       "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            Pesquisar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                       "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_MultiSelecao_Click(sender As Object, e As EventArgs) Handles btn_MultiSelecao.Click
        Try
            ' Runs the same single-row selection as a double-click or Enter in the grid.
            Selecionar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                       "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                       "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        ' This handler has no Try block of its own, but Selecionar catches its own errors.
        Selecionar()
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            If e.KeyCode = Keys.Return Then Selecionar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                       "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click

    End Sub
End Class

''' <summary>
''' Search dialog for BACEN bank records, showing each row's code, bank name and bank number. The
''' user picks a field in cmb_Campos and a match method in cmb_Metodo, then types text, and
''' Pesquisar builds a WHERE filter and binds the result to the grid and the navigation bar through
''' one BindingSource. A double-click, Enter on the grid or the select button runs Selecionar, which
''' uses the shared frm_Chamou to choose which calling form gets the chosen row, then closes. Shown
''' restores the field and method from the shared Codigo_Campo and X_Metodo, and FormClosed clears
''' frm_Nome and frm_Chamou.
''' </summary>
Public Class frm_PesqFinanceiro_Conta_Corrente_Bacen

    Private Sub Carrega_Imagens()
        Try
            ' The navigation bar takes the main form's image list, and each button takes an image
            ' from that same list by fixed index.
            Nav_Bar.ImageList = frm_Principal.img_Menus

            btn_Pesquisar.Image = frm_Principal.img_Menus.Images.Item(3)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images.Item(7)
            btn_MultiSelecao.Image = frm_Principal.img_Menus.Images.Item(11)
            btn_Informacao.Image = frm_Principal.img_Menus.Images.Item(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images.Item(9)
        Catch
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub Pesquisar()
        Try
            ' If no caller was recorded, the form's own name is used, so the Select Case in
            ' Selecionar can still be reached.
            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            Dim Filtro As String
            Dim QueryBusca As String
            Dim ds_Pesquisa As New DataSet
            Dim bs_Pesquisa As New BindingSource

            ' Single quotes are removed because the text is placed inside quoted SQL literals
            ' below, so "D'Ávila" becomes "DÁvila".
            txt_Texto.Text = Replace(txt_Texto.Text, "'", "")
            If Not Get_Texto_Pesquisa(txt_Texto, False) Then Exit Sub

            ' This base condition keeps the WHERE clause from being empty, so blank search text
            ' returns every row with a positive code.
            Filtro = "(CD_BACEN > 0)"
            If Not Trim(txt_Texto.Text) = "" Then
                Select Case cmb_Campos.SelectedIndex
                    Case 0 ' CÓDIGO
                        ' Val reads only the leading number, so "341abc" gives CD_BACEN =341,
                        ' while text with no leading digits gives 0, which the base condition then
                        ' excludes, so no rows come back.
                        Filtro += " AND (CD_BACEN =" & CLng(Val(txt_Texto.Text)) & ")"
                    Case 1 ' BANCO
                        If cmb_Metodo.SelectedIndex = 0 Then
                            ' For example, "ITA" with method index 0 adds DS_BANCO Like 'ITA%',
                            ' matching names that start with ITA.
                            Filtro += " AND (DS_BANCO Like '" & txt_Texto.Text & "%')" ' INICIANDO COM
                        Else
                            Filtro += " AND (DS_BANCO Like '%" & txt_Texto.Text & "%')" ' CONTENDO
                        End If
                    Case 2 ' COD. BACEN
                        If cmb_Metodo.SelectedIndex = 0 Then
                            Filtro += " AND (NR_BANCO Like '" & txt_Texto.Text & "%')" ' INICIANDO COM
                        Else
                            Filtro += " AND (NR_BANCO Like '%" & txt_Texto.Text & "%')" ' CONTENDO
                        End If
                End Select
            End If

            ' Monta_Filtro_Like runs for method index 1 whatever field is chosen, and its result
            ' replaces the whole filter. cmb_Metodo keeps its index while disabled, so this also
            ' happens for the code field.
            If cmb_Metodo.SelectedIndex = 1 Then
                Filtro = Monta_Filtro_Like(Filtro, txt_Texto)
            End If

            ' With field 1, method 0 and text "ITA" the query ends WHERE ((CD_BACEN > 0) AND
            ' (DS_BANCO Like 'ITA%')) ORDER BY CD_BACEN.
            QueryBusca = "SELECT CD_BACEN, DS_BANCO, NR_BANCO FROM DBO.SEL_FINANCEIRO_CONTA_CORRENTE_BACEN WHERE (" & Filtro & ") ORDER BY CD_BACEN"

            sta_Info.Text = "Aguarde... Pesquisando Dados."
            ' DoEvents lets the status text repaint before the query blocks the UI thread.
            Application.DoEvents()

            Call Loading_Inicia()
            ' The table name passed here must match the one looked up on the next lines, or
            ' Tables() returns Nothing and the binding fails.
            Call Set_Data_Pesquisa(QueryBusca, ds_Pesquisa, "SEL_FINANCEIRO_CONTA_CORRENTE_BACEN", 0)

            bs_Pesquisa.DataSource = ds_Pesquisa
            bs_Pesquisa.DataMember = ds_Pesquisa.Tables("SEL_FINANCEIRO_CONTA_CORRENTE_BACEN").TableName
            ' The grid and the navigation bar share one BindingSource, so moving with the bar
            ' changes the grid's CurrentRow, which Selecionar reads.
            Nav_Bar.BindingSource = bs_Pesquisa
            dgv_Pesquisa.DataSource = bs_Pesquisa

            ' Focusing the grid when rows exist lets a following Enter go to dgv_Pesquisa_KeyDown
            ' and select the row.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & Chr(13) & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If

            Call Loading_Fim()

            Filtro = String.Empty
            QueryBusca = String.Empty

            sta_Info.Text = "Pronto."
        Catch ex As Exception
            ' The reported text adds the name of the running method, found through reflection.
            Call Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Multi_Selecao()
        Try
            ' When the grid has rows this sets the status and closes the form; its Select Case
            ' runs no statements, so no data is passed back.
            If dgv_Pesquisa.RowCount > 0 Then
                sta_Info.Text = "Aguarde... Selecionando Dados."

                If dgv_Pesquisa.RowCount > 0 Then
                    sta_Info.Text = "Aguarde... Selecionando Dados."

                    Select Case frm_Chamou
                        Case ""
                    End Select
                    Me.Close()
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Selecionar()
        Try
            ' With an empty grid nothing is written and the form stays open.
            If dgv_Pesquisa.RowCount > 0 Then
                sta_Info.Text = "Aguarde... Selecionando Dados."

                Select Case frm_Chamou
                    Case "frm_Financeiro_Conta_Corrente_Bacen"
                        ' For this caller the chosen code goes back only through the shared
                        ' Codigo_Pesquisado.
                        Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells.Item("CD_BACEN").Value
                    Case "frm_Financeiro_Cheques_Recebidos"
                        frm_Financeiro_Cheques_Recebidos.txt_Bacen.Text = dgv_Pesquisa.CurrentRow.Cells.Item("CD_BACEN").Value
                        ' The label reads "NR_BANCO - DS_BANCO", for example "341 - Banco Exemplo"
                        ' for a row with number 341.
                        frm_Financeiro_Cheques_Recebidos.lbl_Bacen.Text = dgv_Pesquisa.CurrentRow.Cells.Item("NR_BANCO").Value & " - " & dgv_Pesquisa.CurrentRow.Cells.Item("DS_BANCO").Value
                        ' Provider_Erro is called with empty text for the field just filled.
                        Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Cheques_Recebidos.txt_Bacen, "")
                        ' The TAB keystroke is sent to whichever window has input focus when it is
                        ' processed.
                        SendKeys.Send("{TAB}")
                    ' The "frm_Clientes" caller writes into frm_Analise_Credito, the same as the
                    ' next case.
                    Case "frm_Clientes"
                        frm_Analise_Credito.txt_Bacen.Text = dgv_Pesquisa.CurrentRow.Cells.Item("CD_BACEN").Value
                        frm_Analise_Credito.lbl_Bacen.Text = dgv_Pesquisa.CurrentRow.Cells.Item("NR_BANCO").Value & " - " & dgv_Pesquisa.CurrentRow.Cells.Item("DS_BANCO").Value
                        Provider_Erro(frm_Principal.ErrorProvider, frm_Analise_Credito.txt_Bacen, "")
                        SendKeys.Send("{TAB}")
                    Case "frm_Analise_Credito"
                        frm_Analise_Credito.txt_Bacen.Text = dgv_Pesquisa.CurrentRow.Cells.Item("CD_BACEN").Value
                        frm_Analise_Credito.lbl_Bacen.Text = dgv_Pesquisa.CurrentRow.Cells.Item("NR_BANCO").Value & " - " & dgv_Pesquisa.CurrentRow.Cells.Item("DS_BANCO").Value
                        Provider_Erro(frm_Principal.ErrorProvider, frm_Analise_Credito.txt_Bacen, "")
                        SendKeys.Send("{TAB}")
                End Select
                ' The form closes after any match, and also when frm_Chamou matches no case.
                Me.Close()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ' ************** REGRA PARA TRATAMENTO DE ALINHAMENTO DE CABEÇAS DO GRID **************************************

    Private Sub Alinha_Header()
        Try
            ' The first column's header is centred, and AutoGenerateColumns is turned off before
            ' Pesquisar binds data, so binding adds no columns beyond those in the designer and
            ' the named cells read in Selecionar stay available.
            dgv_Pesquisa.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.AutoGenerateColumns = False
        Catch ex As Exception
            Call Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ' *************************************************************************************************************

    Private Sub txt_Texto_GotFocus(sender As Object, e As EventArgs) Handles txt_Texto.GotFocus
        Try
            ' The hint text in st_Pesquisa follows the chosen field, so it changes each time the
            ' box gets focus.
            Call ComFocus(txt_Texto, "", 0)

            Select Case cmb_Campos.SelectedIndex
                Case 0
                    st_Pesquisa.Text = "Código do Banco."
                Case 1
                    st_Pesquisa.Text = "Nome do Banco."
                Case 2
                    st_Pesquisa.Text = "Número do Bacen."
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqFinanceiro_Conta_Corrente_Bacen_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Both shared names are cleared so the next search form opened does not inherit this
            ' caller.
            frm_Nome = String.Empty
            frm_Chamou = String.Empty
        Catch ex As Exception
            Call Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqFinanceiro_Conta_Corrente_Bacen_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Asc returns the character code, which is compared with Keys.Enter (13) and
            ' Keys.Escape (27). Enter is marked handled, and Escape closes the dialog.
            Select Case Asc(e.KeyChar)
                Case Keys.Enter
                    e.Handled = True
                Case Keys.Escape
                    Me.Close()
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            ' Enter in the text box starts a search; Enter in the grid selects a row instead.
            If e.KeyCode = Keys.Enter Then
                Pesquisar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            ' DIRECIONA O DADO INFORMADO NO TEXTO COM BASE NO CAMPO SELECIONADO
            Select Case cmb_Campos.SelectedIndex
                ' For the code and BACEN number fields each typed character goes through Numeros
                ' by its character code and is turned back into a char, and the name field goes
                ' through Letras.
                Case 0, 2 ' CÓDIGO
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                Case 1 ' NOMES
                    e.KeyChar = Letras(e.KeyChar)
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Metodo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try
            ' Changing the method searches again only when there is text, so clearing the box
            ' first avoids an unwanted full search.
            If Not Trim(txt_Texto.Text) = "" Then
                Pesquisar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' The code field is matched exactly, so the method choice is disabled for it;
                    ' switching fields also clears the text.
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select

            txt_Texto.Text = ""
            txt_Texto.Focus()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_LostFocus(sender As Object, e As EventArgs) Handles txt_Texto.LostFocus
        Try
            Call SemFocus(txt_Texto, 1)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqFinanceiro_Conta_Corrente_Bacen_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Load runs before Shown, so the header settings are in place before the combo boxes are
        ' set and any search binds data.
        Call Alinha_Header()
    End Sub

    Private Sub frm_PesqFinanceiro_Conta_Corrente_Bacen_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Call Carrega_Imagens()
            Call Dicas_BarraMenu(Me, Nav_Bar)

            ' The caller fallback is repeated here, after the form's settings are loaded, so
            ' frm_Chamou is set before any selection.
            Call Carrega_Configuracoes_Formulario(Me)

            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            ' Setting these indexes fires both SelectedIndexChanged handlers. The field handler
            ' clears the text first, so the method handler sees an empty box and does not search.
            cmb_Campos.SelectedIndex = Codigo_Campo
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            Call Pesquisar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_MultiSelecao_Click(sender As Object, e As EventArgs) Handles btn_MultiSelecao.Click
        Try
            ' This button calls Selecionar, the same single-row selection used by double-click and
            ' Enter.
            Call Selecionar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            Me.Close()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ' ************************************ SELEÇÃO VIA DOUBLECLICK OU PRESSIONAMENTO DA TECLA "ENTER" **************************************

    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        ' Selecionar catches its own errors, so this handler needs no Try block.
        Call Selecionar()
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                Call Selecionar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ' **********************************************************************************************************************************

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try
            ' The table and view names are passed to Informacao_Tabelas; the view is the same one
            ' Pesquisar queries.
            Call Informacao_Tabelas(Me, "TBL_FINANCEIRO_CONTA_CORRENTE_BACEN", "SEL_FINANCEIRO_CONTA_CORRENTE_BACEN")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

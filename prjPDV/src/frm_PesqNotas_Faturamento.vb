' Searches sales notes through the SEL_NOTAS_FATURAMENTO view and hands the chosen row back to
' whichever form opened this one. Pesquisar builds a WHERE clause from fixed conditions, the
' branch and company, the period shown in the main form's status bar and the typed text, then
' binds the result to the grid and navigator through one shared BindingSource. Selecionar reads
' the grid's current row and, by the shared Frm_Chamou name, stores CD_LANCAMENTO in
' Codigo_Pesquisado, writes into the caller's controls or fills a per-user temp table, then
' closes. Frm_Chamou falls back to Frm_Nome on Shown, and both are cleared on FormClosed, so each
' opener sets them before showing the form.
Imports System.Reflection
Public Class frm_PesqNotas_Faturamento

    ''' <summary>
    ''' Takes button images from the main form's shared ImageList by fixed position, so each index
    ''' used here must exist in that list. Called from Shown.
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
            ' Shows the text from the legacy Err object directly instead of passing it to
            ' Trata_Erros as the other handlers do.
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub Pesquisar()
        Try

            ' Same fallback as in Shown, so the caller-specific filter below still has a name to
            ' test against.
            If Frm_Chamou = "" Then
                Frm_Chamou = Frm_Nome
            End If

            Dim SQL_Statement As String
            Dim Ds_Pesquisa As New DataSet
            Dim Bind_DataSource As New BindingSource
            Dim Formatos_Data(3) As String

            Formatos_Data(0) = "MM/dd/yyyy"
            Formatos_Data(1) = "MM/dd/yy"
            Formatos_Data(2) = "ddMMyyyy"
            Formatos_Data(3) = "yyyyMMdd"

            ' The text is later joined into quoted SQL literals, and a single quote would end such
            ' a literal early; for example, O'Neil is searched as ONeil.
            txt_Texto.Text = Replace(txt_Texto.Text, "'", "")

            ' A False result stops the search before any query runs.
            If Get_Texto_Pesquisa(txt_Texto, False) = False Then Exit Sub

            ' Always-true seed condition, so every later condition can be appended as " AND (...)"
            ' without checking whether it comes first.
            SQL_Statement = "(CD_LANCAMENTO > 0)"

            ' With Codigo_Usuario equal to 0 no branch or company condition is added, so notes
            ' from all of them are listed.
            If Codigo_Usuario <> 0 Then
                SQL_Statement = SQL_Statement & " AND (CD_FILIAL = " & Codigo_Filial & ")" & _
                                                " AND (CD_EMPRESA = " & Codigo_Empresa & ")"
            End If

            ' The import filter is appended with nothing placed before it, so its text has to
            ' start with its own " AND". An empty or Nothing value adds nothing.
            Select Case Frm_Chamou
                Case "frm_Importar_Lancamentos"
                    If Filtro_Importacao <> "" Then
                        SQL_Statement = SQL_Statement & Filtro_Importacao
                    End If
            End Select

            ' The status bar holds the period as a 10-character start date, three separator
            ' characters, then the end date from position 14. Mid takes up to 24 characters from
            ' there. The period is applied only when both parts parse as dates. Both are rewritten
            ' as yyyy-MM-dd so the server reads them the same way whatever the client's date order
            ' is.
            If (IsDate(Mid(frm_Principal.st_Periodo.Text, 1, 10))) And _
               (IsDate(Mid(frm_Principal.st_Periodo.Text, 14, 24))) Then
                SQL_Statement = SQL_Statement & " AND " & _
                    "(DT_EMISSAO BETWEEN " & _
                    "CONVERT(DATETIME, '" & Format(CDate(Mid(frm_Principal.st_Periodo.Text, 1, 10)), "yyyy-MM-dd") & "', 102) AND " & _
                    "CONVERT(DATETIME, '" & Format(CDate(Mid(frm_Principal.st_Periodo.Text, 14, 24)), "yyyy-MM-dd") & "', 102))"
            End If

            ' Empty text adds no field condition. Numeric fields go through CLng(Val(...)), so
            ' only the leading number counts: "12a" searches 12, and text with no leading digits
            ' searches 0.
            If Trim(txt_Texto.Text) <> "" Then
                Select Case cmb_Campos.SelectedIndex
                    Case 0 ' Codigo do Lancamento
                        SQL_Statement = SQL_Statement & " AND (CD_LANCAMENTO = " & CLng(Val(txt_Texto.Text)) & ")"
                    Case 1 ' Numero do Documento
                        SQL_Statement = SQL_Statement & " AND (NR_DOCUMENTO  = " & CLng(Val(txt_Texto.Text)) & ")"
                    Case 2 ' Nome do Cliente
                        ' Method index 0 matches names that start with the text. Any other index
                        ' matches names that contain it anywhere.
                        If cmb_Metodo.SelectedIndex = 0 Then
                            SQL_Statement = SQL_Statement & " AND (DS_CLIENTE Like '" & txt_Texto.Text & "%')"
                        Else
                            SQL_Statement = SQL_Statement & " AND (DS_CLIENTE Like '%" & txt_Texto.Text & "%')"
                        End If
                    Case 3 ' Data de Emissao
                        ' A False result from the date check ends the search with no query.
                        If Format_Data(txt_Texto, txt_Texto.Text) = False Then
                            Exit Sub
                        Else
                            SQL_Statement = SQL_Statement & " AND DT_EMISSAO = CONVERT(DATETIME, '" & Format(CDate(txt_Texto.Text), "yyyy-MM-dd") & "', 102)"
                        End If
                    Case 4 ' Status do Lancamento
                        SQL_Statement = SQL_Statement & " AND (CD_STATUS     = " & CLng(Val(txt_Texto.Text)) & ")"
                    Case 5
                        SQL_Statement = SQL_Statement & " AND (CD_CEREAIS = " & CLng(Val(txt_Texto.Text)) & ")"
                    Case 6
                        SQL_Statement = SQL_Statement & " AND (CD_PEDIDO = " & CLng(Val(txt_Texto.Text)) & ")"
                End Select
            End If

            ' A disabled combo keeps its SelectedIndex, so this also runs for numeric fields when
            ' the method was left at 1.
            If cmb_Metodo.SelectedIndex = 1 Then
                SQL_Statement = Monta_Filtro_Like(SQL_Statement, txt_Texto)
            End If

            Dim SQL As String
            ' Rows are listed with the highest document number first.
            SQL = "SELECT " & _
                  "CD_LANCAMENTO, " & _
                  "CD_STATUS, " & _
                  "CD_STATUS_NFE_RETORNO, " & _
                  "DS_STATUS_NFE_RETORNO, " & _
                  "CD_FILIAL, " & _
                  "DS_FILIAL, " & _
                  "DS_CLIENTE, " & _
                  "DT_EMISSAO, " & _
                  "NR_DOCUMENTO, " & _
                  "VL_TOTAL, " & _
                  "DS_STATUS_RETORNO_NFE " & _
                  "FROM DBO.SEL_NOTAS_FATURAMENTO " & _
                  "WHERE (" & SQL_Statement & ") " & _
                  "ORDER BY NR_DOCUMENTO DESC"

            ' DoEvents lets the status text repaint before the blocking query starts.
            sta_Info.Text = "Aguarde... Pesquisando Dados."
            Application.DoEvents()

            Call Loading_Inicia()
            ' The table is filled under the name SEL_NOTAS_FATURAMENTO. The next lines look it up
            ' by that same name.
            Call Set_Data_Pesquisa(SQL, Ds_Pesquisa, "SEL_NOTAS_FATURAMENTO", 0)

            Bind_DataSource.DataSource = Ds_Pesquisa
            Bind_DataSource.DataMember = Ds_Pesquisa.Tables("SEL_NOTAS_FATURAMENTO").TableName

            ' The grid and the navigator share one BindingSource, so moving with the navigator
            ' changes the grid's CurrentRow, which Selecionar reads.
            Nav_Bar.BindingSource = Bind_DataSource
            dgv_Pesquisa.DataSource = Bind_DataSource

            ' When rows are found, focus moves to the grid so that Enter there selects through
            ' dgv_Pesquisa_KeyDown.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", _
                       vbInformation, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If

            Call Loading_Fim()

            SQL_Statement = String.Empty
            SQL = String.Empty
            sta_Info.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Multi_Selecao()
        Try

            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            sta_Info.Text = "Aguarde... Selecionando Dados."

            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            sta_Info.Text = "Aguarde... Selecionando Dados."

            Select Case Frm_Chamou
                Case ""
            End Select

            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on a double-click, on Enter in the grid or from the selection button. It needs at least
    ''' one row and uses the current row, not the highlighted set.
    ''' </summary>
    Private Sub Selecionar()
        Try
            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            sta_Info.Text = "Aguarde... Selecionando Dados."

            ' Callers that are not listed here get nothing back. The form still closes.
            Select Case Variaveis.Frm_Chamou
                Case "frm_Notas_Faturamento"
                    ' These three callers read the shared Codigo_Pesquisado after this form
                    ' closes.
                    Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells("CD_LANCAMENTO").Value
                Case "frm_Custos_Desdobramentos"
                    Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells("CD_LANCAMENTO").Value
                Case "frm_Notas_Faturamento_Contabil"
                    Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells("CD_LANCAMENTO").Value
                Case "frm_Financeiro_Cheques_Recebidos"
                    ' This caller's open form instance is filled directly, with the note code in
                    ' the text box and the number in the label.
                    frm_Financeiro_Cheques_Recebidos.txt_NFVenda.Text = dgv_Pesquisa.CurrentRow.Cells("CD_LANCAMENTO").Value
                    ' CDbl would throw on DBNull, so an empty document number shows as zeros. A
                    ' number is padded to seven digits: 4521 becomes 0004521.
                    If IsDBNull(dgv_Pesquisa.CurrentRow.Cells("NR_DOCUMENTO").Value) = False Then
                        frm_Financeiro_Cheques_Recebidos.lbl_NFVenda.Text = "Nota Fiscal Nr.: " & Format(CDbl(dgv_Pesquisa.CurrentRow.Cells("NR_DOCUMENTO").Value), "0000000")
                    Else
                        frm_Financeiro_Cheques_Recebidos.lbl_NFVenda.Text = "Nota Fiscal Nr.: 0000000"
                    End If
                    ' Calls Provider_Erro with an empty message for the text box that was just
                    ' filled.
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Cheques_Recebidos.txt_NFVenda, "")
                    ' Queues a Tab keystroke to move focus on from the filled field.
                    SendKeys.Send("{TAB}")
                Case "frm_Outras_Notas_Importar_Dados_Automaticos"
                    ' The sale note a return imports (the other note's Tag lists them), with its
                    ' items whole as the user's items to return.
                    Dim Lancamento As Long = CLng(dgv_Pesquisa.CurrentRow.Cells("CD_LANCAMENTO").Value)
                    ' One command runs both statements, and its parameters build up across them.
                    Dim Cmd As New ADODB.Command
                    Cmd.ActiveConnection = ConexaoBd.CnBanco
                    ' Rows are keyed by user, so only this user's earlier selection is removed.
                    ' The table then holds items from this note alone.
                    Cmd.CommandText = "DELETE FROM DBO.TMP_DEVOLUCOES_AUTOMATICAS WHERE CD_USUARIO = ?"
                    Cmd.Parameters.Append(Cmd.CreateParameter("", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 4, Codigo_Usuario))
                    Cmd.Execute()
                    ' The unit values divide the item totals by NR_QUANTIDADE. NULLIF turns a zero
                    ' quantity into NULL instead of a division error. For example, a discount of
                    ' 10 over 4 units gives 2.5 per unit, and over 0 units it gives NULL.
                    Cmd.CommandText = "INSERT INTO DBO.TMP_DEVOLUCOES_AUTOMATICAS (CD_USUARIO, CD_LANCAMENTO, CD_ITEM, CD_ID_ITEM, NR_QUANTIDADE_IMPORTAR, VL_DESCONTO_RATEADO, " &
                                      "VL_DESCONTO_RATEADO_UNITARIO, PR_LUCRO_CALCULADO_UNITARIO, VL_MARGEM_CALCULADA_UNITARIO, PR_MARGEM_CALCULADA_UNITARIO) " &
                                      "SELECT ?, CD_LANCAMENTO, CD_ITEM, CD_ID, NR_QUANTIDADE, ISNULL(VL_DESCONTO_RATEADO, 0), ISNULL(VL_DESCONTO_RATEADO, 0) / NULLIF(NR_QUANTIDADE, 0), " &
                                      "PR_LUCRO_CALCULADO / NULLIF(NR_QUANTIDADE, 0), VL_MARGEM_CALCULADA / NULLIF(NR_QUANTIDADE, 0), PR_MARGEM_CALCULADA / NULLIF(NR_QUANTIDADE, 0) " &
                                      "FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = ?"
                    ' The user parameter appended earlier stays on the command. The two ? markers
                    ' therefore take Codigo_Usuario and then Lancamento, in that order.
                    Cmd.Parameters.Append(Cmd.CreateParameter("", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 4, Lancamento))
                    Cmd.Execute()
                    ' The note code goes both in the form's Tag and in its launch-code field.
                    frm_Outras_Notas.Tag = CStr(Lancamento)
                    frm_Outras_Notas.ed_Lancamento_Faturamento.Text = CStr(Lancamento)
            End Select

            ' Closing triggers FormClosed, which clears Frm_Chamou. That is why the caller
            ' dispatch above must run first.
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Header alignment is set by column position, so reordering the grid's designed columns
    ''' changes which headers are affected. Setting AutoGenerateColumns to False keeps binding from
    ''' adding a column for every view field. It runs on Load, before any search binds data.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            dgv_Pesquisa.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns(2).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns(3).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns(4).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns(7).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight

            dgv_Pesquisa.AutoGenerateColumns = False

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_GotFocus(sender As Object, e As EventArgs) Handles txt_Texto.GotFocus
        Try
            ComFocus(txt_Texto, "", 0)

            ' Shows a hint for the selected search field. Indices match the field cases in
            ' Pesquisar.
            Select Case cmb_Campos.SelectedIndex
                Case 0 ' Codigo do Lançamento
                    st_Pesquisa.Text = "Código do Lançamento."
                Case 1 ' Numero do Documento
                    st_Pesquisa.Text = "Número do Documento."
                Case 2 ' Nome do Cliente
                    st_Pesquisa.Text = "Nome do Cliente."
                Case 3 ' Data de Emissao
                    st_Pesquisa.Text = "Data de Emissão."
                Case 4 ' STATUS DO LANCAMENTO
                    st_Pesquisa.Text = "Código do Status"
                Case 5 ' Ticket de Pesagem
                    st_Pesquisa.Text = "Ticket de Pesagem"
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the shared caller names so the next opener starts with none. Selecionar has already
    ''' used them by this point.
    ''' </summary>
    Private Sub frm_PesqNotas_Faturamento_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            Frm_Nome = String.Empty
            Frm_Chamou = String.Empty
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqNotas_Faturamento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try

            ' Enter is marked handled with no further action. Esc closes the form.
            Select Case Asc(e.KeyChar)
                Case 13
                    e.Handled = True
                Case 27 ' Esc
                    Call Me.Close()
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            ' Enter in the search box runs the search. Esc is handled by the form.
            If e.KeyCode = Keys.Enter Then
                Call Me.Pesquisar()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            ' The numeric fields, including the date field, pass each key code through Numeros.
            ' The other fields pass the character through Letras.
            Select Case cmb_Campos.SelectedIndex
                Case 0, 1, 3, 4, 5
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                Case Else
                    e.KeyChar = Letras(e.KeyChar)
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Metodo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try
            ' Changing the method searches again only when there is text to search with.
            If Trim(txt_Texto.Text) <> "" Then
                Call Pesquisar()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            ' The method combo is enabled only for the remaining fields, such as the client name.
            ' The text is cleared because earlier input may not fit the new field's key filter.
            Select Case cmb_Campos.SelectedIndex
                Case 0, 1, 3, 4, 5
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select
            txt_Texto.Text = ""
            txt_Texto.Focus()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_LostFocus(sender As Object, e As EventArgs) Handles txt_Texto.LostFocus
        Try
            SemFocus(txt_Texto, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqNotas_Faturamento_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call Alinha_Header()
    End Sub

    ''' <summary>
    ''' Order matters here. Setting cmb_Campos fires its handler, which clears the text. Setting
    ''' cmb_Metodo then fires its own handler, which finds the text empty and does not search. The
    ''' form therefore opens with no query run.
    ''' </summary>
    Private Sub frm_PesqNotas_Faturamento_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Call Carrega_Imagens()

            Call Dicas_BarraMenu(Me, Nav_Bar)
            Call Carrega_Configuracoes_Formulario(Me)

            If Frm_Chamou = "" Then
                Frm_Chamou = Frm_Nome
            End If

            ' The starting field and method come from the shared Variaveis values set by the
            ' opener.
            cmb_Campos.SelectedIndex = Variaveis.Codigo_Campo
            cmb_Metodo.SelectedIndex = Convert.ToInt32(Variaveis.X_Metodo)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            Call Me.Pesquisar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same single-row selection as a double-click or Enter on the grid.
    ''' </summary>
    Private Sub btn_MultiSelecao_Click(sender As Object, e As EventArgs) Handles btn_MultiSelecao.Click
        Try
            Call Me.Selecionar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            Call Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Has no Try block of its own and relies on the one inside Selecionar.
    ''' </summary>
    Private Sub dgv_Pesquisa_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgv_Pesquisa.DoubleClick
        Call Selecionar()
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                Call Me.Selecionar()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Passes both the table name and the view name the search reads.
    ''' </summary>
    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try
            Call Informacao_Tabelas(Me, "TBL_NOTAS_FATURAMENTO", "SEL_NOTAS_FATURAMENTO")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#Region " Variaveis "
    ''' <summary>
    ''' Form-level filter that Pesquisar appends without changes, and only when the caller is
    ''' frm_Importar_Lancamentos.
    ''' </summary>
    Dim Filtro_Importacao As String
#End Region
End Class

''' <summary>
''' Search dialog for received cheques: it builds a SQL filter from the chosen field and a numeric
''' text, queries the SEL_FINANCEIRO_CHEQUES_RECEBIDOS view, and shows the rows in a grid and a
''' navigator that share one BindingSource. On Shown it loads images and settings, then seeds the
''' field and method combos from the shared Codigo_Campo and X_Metodo values. Enter in the text box,
''' the search button or a method change runs Pesquisar. Double-click, Enter on the grid or the
''' selection button call Selecionar, which passes the current row back through Codigo_Pesquisado
''' when the caller held in frm_Chamou matches, then closes. Closing clears frm_Nome and frm_Chamou
''' so the next search form starts without them.
''' </summary>
Public Class frm_PesqFinanceiro_Cheques_Recebidos

    Private Sub Carrega_Imagens()
        'Essa Função Carrega as Imagens do Formulário.
        Try

            Nav_Bar.ImageList = frm_Principal.img_Menus

            btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_MultiSelecao.Image = frm_Principal.img_Menus.Images(11)      'MultiSelecao
            btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)

        Catch Ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub Pesquisar()
        'Essa Função Pesquisa os Cheques Recebidos e Carrega o Resultado no Formulário.
        Try
            ' When no caller has been recorded, the form's own name is used, the same fallback the
            ' Shown handler applies.
            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            Dim Qry_SQL As String
            Dim Ds As New DataSet
            Dim Bs As New BindingSource
            Dim Txt_Size As String

            ' Single quotes are stripped before the text goes into the SQL, so 12'3 becomes 123.
            txt_Texto.Text = Replace(txt_Texto.Text, "'", "")
            ' A False result from Get_Texto_Pesquisa ends the search before any query is built.
            If Get_Texto_Pesquisa(txt_Texto, False) = False Then Exit Sub

            ' Base condition that every later clause is ANDed onto; with empty text it is the
            ' whole filter, so every entry with a code above zero is listed.
            Qry_SQL = "(CD_LANCAMENTO > 0)"

            If Trim(txt_Texto.Text) <> "" Then
                ' Any non-digit left after trimming, e.g. "12a", ends the search with no message,
                ' because the value is placed unquoted into a numeric comparison.
                If Trim(txt_Texto.Text) Like "*[!0-9]*" Then Exit Sub
                ' Example: field index 1 and text 123 give (CD_LANCAMENTO > 0) AND (NR_DOCUMENTO
                ' =123); any index other than 0 to 2 adds no field clause.
                Select Case cmb_Campos.SelectedIndex
                    Case 0
                        Qry_SQL = Qry_SQL & " AND (CD_LANCAMENTO =" & txt_Texto.Text & ")"
                    Case 1
                        Qry_SQL = Qry_SQL & " AND (NR_DOCUMENTO =" & txt_Texto.Text & ")"
                    Case 2
                        Qry_SQL = Qry_SQL & " AND (NR_DOCUMENTO_FATURAMENTO =" & txt_Texto.Text & ")"

                End Select
            End If

            ' Method index 1 passes the whole filter and the text box to Monta_Filtro_Like, and
            ' its result replaces the filter; the check reads SelectedIndex whether or not
            ' cmb_Metodo is enabled.
            If cmb_Metodo.SelectedIndex = 1 Then
                Qry_SQL = Monta_Filtro_Like(Qry_SQL, txt_Texto)
            End If

            ' The filter is wrapped in parentheses inside WHERE, and rows come back with the
            ' highest entry codes first.
            Qry_SQL = "SELECT CD_LANCAMENTO," _
                & " CD_FILIAL," _
                & " NR_DOCUMENTO," _
                & " NR_DOCUMENTO_FATURAMENTO," _
                & " DT_EMISSAO," _
                & " DS_CLIENTE," _
                & " VL_CHEQUE" _
                & " FROM DBO.SEL_FINANCEIRO_CHEQUES_RECEBIDOS" _
                & " WHERE (" & Qry_SQL & ")" _
                & " ORDER BY CD_LANCAMENTO DESC"

            sta_Info.Text = "Aguarde... Pesquisando Dados."
            ' DoEvents lets the status text repaint before the query blocks the UI thread.
            Application.DoEvents()

            Loading_Inicia()
            ' Results are stored in Ds under the name SEL_FINANCEIRO_CHEQUES_RECEBIDOS, which the
            ' DataMember lookup below must match.
            Set_Data_Pesquisa(Qry_SQL, Ds, "SEL_FINANCEIRO_CHEQUES_RECEBIDOS", 0)

            Bs.DataSource = Ds
            Bs.DataMember = Ds.Tables("SEL_FINANCEIRO_CHEQUES_RECEBIDOS").TableName
            ' Because the navigator and grid share this BindingSource, moving in the navigator
            ' changes the grid's current row that Selecionar reads.
            Nav_Bar.BindingSource = Bs
            dgv_Pesquisa.DataSource = Bs

            ' With no rows a message is shown; otherwise focus moves to the grid so Enter there
            ' selects the current row.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If
            Loading_Fim()

            Qry_SQL = String.Empty
            Txt_Size = String.Empty
            sta_Info.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Multi_Selecao()
        'Procedimento para Finalizar o Formulário.
        Try
            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub
            sta_Info.Text = "Aguarde... Selecionando Dados."

            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub
            sta_Info.Text = "Aguarde... Selecionando Dados."
            Select Case frm_Chamou
                Case ""
            End Select
            Me.Close()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Selecionar()
        'Procedimento para Finalizar o Formulário retornando para a Origem da Chamada o Lançamento que 
        'estiver Sendo Mostrado como Selecionado.
        Try
            ' With an empty grid nothing is returned and the form stays open.
            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub
            sta_Info.Text = "Aguarde... Selecionando Dados."
            ' Only the caller name frm_Financeiro_Cheques_Recebidos receives a value; for any
            ' other caller the form still closes without setting Codigo_Pesquisado.
            Select Case frm_Chamou
                Case "frm_Financeiro_Cheques_Recebidos"
                    ' Reads the first grid column of the current row; FormClosed leaves
                    ' Codigo_Pesquisado untouched, so the caller can read it after this form
                    ' closes.
                    Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells(0).Value
            End Select
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Alinha_Header()
        'Essa Função Alinha o Cabeçalho do DataGrid.
        Try
            ' Columns 0 to 3 get centred headers and column 5 a right-aligned one; column 4 keeps
            ' its designer alignment.
            dgv_Pesquisa.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns(2).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns(3).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns(5).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight

            ' Set in Load, before Pesquisar assigns any DataSource, so binding fills the designer
            ' columns styled above instead of adding generated ones.
            dgv_Pesquisa.AutoGenerateColumns = False
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_GotFocus(sender As Object, e As EventArgs) Handles txt_Texto.GotFocus
        'Essa Função Coloca o Focus nos Controles de Texto
        Try
            ' ComFocus runs on each focus gain, and SemFocus is called on LostFocus.
            ComFocus(txt_Texto, "", 0)

            ' The status hint follows the chosen field; an index outside 0 to 2 leaves the
            ' previous hint.
            Select Case cmb_Campos.SelectedIndex
                Case 0 : st_Pesquisa.Text = "Código do Lançamento."
                Case 1 : st_Pesquisa.Text = "Numero do Documento."
                Case 2 : st_Pesquisa.Text = "Numero do Documento de Venda."
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqFinanceiro_Cheques_Recebidos_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        'Função para Limpar as Variáveis de Pesquisa
        Try

            ' Clearing both shared names keeps the next search form from inheriting this caller.
            frm_Nome = String.Empty
            frm_Chamou = String.Empty

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqFinanceiro_Cheques_Recebidos_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        'Evento Disparado ao Pressionar uma Tecla
        Try
            Select Case Asc(e.KeyChar)
                Case 13
                    'Filtro para Desabilitar a Tecla Return
                    e.Handled = True
                Case 27
                    'Filtro para Identificar Teclas Especiais, no caso a Tecla Esc
                    Me.Close()
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Header setup runs here at load; images, tips and saved settings wait for the Shown handler.
    ''' </summary>
    Private Sub frm_PesqEmpresa_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Function:      Load
        'Abstract:      Essa Subrotina é Executadas quando o Formulário é Instanciado na Memória.

        Alinha_Header()
    End Sub

    Private Sub txt_Texto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Texto.KeyDown
        'Essa Função Dispara um Processo ao Pressionar uma Tecla Específica.
        Try
            ' Enter starts the search from KeyDown, which is separate from the character handling
            ' in the KeyPress handlers.
            If e.KeyCode = Keys.Enter Then Pesquisar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            ' Indexes 0 to 3 replace the typed character with the code returned by Numeros; any
            ' other index uses Letras, and the fields 0 to 2 that Pesquisar handles all take the
            ' Numeros branch.
            Select Case cmb_Campos.SelectedIndex
                Case 0, 1, 2, 3
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                Case Else
                    e.KeyChar = Letras(e.KeyChar)
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Metodo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        'Essa Função Dispara um Processo ao Mudar um Item no Controle
        Try
            ' Changing the method reruns the search only when there is text to apply it to.
            If Trim(txt_Texto.Text) <> "" Then Pesquisar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Campos.SelectedIndexChanged
        'Essa Função Dispara um Processo ao Mudar um Item no Controle
        Try
            ' Index 0 locks the method combo; every other index enables it.
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select

            ' Clearing the text keeps a value typed for the old field from being searched against
            ' the new one, and focusing it raises GotFocus, which updates the hint.
            txt_Texto.Text = ""
            txt_Texto.Focus()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_LostFocus(sender As Object, e As EventArgs) Handles txt_Texto.LostFocus
        Try
            SemFocus(txt_Texto, 1)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqFinanceiro_Cheques_Recebidos_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        'Essa Função Executa o Pré(Instanciamento do Formulário).
        Try

            Carrega_Imagens()
            ' Images are loaded before the navigator tips and the saved form settings are applied.
            Dicas_BarraMenu(Me, Nav_Bar)
            Carrega_Configuracoes_Formulario(Me)

            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            ' Campos is set before Metodo: when its index changes, its handler clears txt_Texto,
            ' so the method handler that follows finds no text and does not search.
            cmb_Campos.SelectedIndex = Codigo_Campo
            ' X_Metodo must convert to a valid combo index; an invalid one throws and goes to
            ' Trata_Erros.
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try

            Pesquisar()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_MultiSelecao_Click(sender As Object, e As EventArgs) Handles btn_MultiSelecao.Click
        Try

            ' The selection button runs the single-row Selecionar, not Multi_Selecao.
            Selecionar()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try

            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        ' No Try block here; Selecionar catches its own errors.
        Selecionar()
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then Selecionar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try

            ' Passes the table name and the view queried by Pesquisar to Informacao_Tabelas.
            Informacao_Tabelas(Me, "TBL_FINANCEIRO_CHEQUES_RECEBIDOS", "SEL_FINANCEIRO_CHEQUES_RECEBIDOS")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
End Class

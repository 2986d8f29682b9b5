' Searches pending pre-sales for the current company and branch, shows them in a grid, and hands
' the chosen code back to the form that opened the search. Pesquisar builds a WHERE fragment from
' the chosen field (cmb_Campos) and match method (cmb_Metodo). ObterSqlPesquisa wraps that
' fragment in a query on SEL_PDV_PRE_VENDA, and the result is bound through a BindingSource to
' both the grid and the navigation bar. Clicking a row while the "Produtos" tab is open loads its
' items into a second grid. Selecting a row with Enter or a double-click stores its code in
' Codigo_Pesquisado when the caller recorded in Variaveis.frm_Chamou is one of two known forms,
' then closes the form.
Imports System.Text

Public Class frm_PesqPreVenda

    ''' <summary>
    ''' Toolbar icons come by position from frm_Principal.img_Menus, so that image list must already
    ''' hold at least ten images. Errors here go to a plain MsgBox instead of Trata_Erros.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            'Barra de Ferramentas
            Me.Nav_Bar.ImageList = frm_Principal.img_Menus
            '
            Me.btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            Me.btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            Me.btn_CancelaPreVenda.Image = frm_Principal.img_Menus.Images(12)
            Me.btn_Sair.Image = frm_Principal.img_Menus.Images(9)
            '
        Catch Except As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Runs from the search button, the search key, Enter in the text box and a change of match
    ''' method, so every entry point builds the same filter.
    ''' </summary>
    Private Sub Pesquisar()
        Try
            Dim Proc_Name As String
            Dim Filtro As String
            Dim Ds_Result As New DataSet
            Dim Bs_Pesquisa As New BindingSource

            'Valida as Informacoes Passadas.
            If Not Get_Texto_Pesquisa(txt_Texto, False) Then
                Exit Sub
            End If

            ' Every search is limited to the logged company and branch. With Codigo_Filial 1 and
            ' Codigo_Empresa 2 the base is "(CD_PRE_VENDA > 0) AND (CD_FILIAL = 1) AND (CD_EMPRESA
            ' = 2)".
            Filtro = "(CD_PRE_VENDA > 0)"
            Filtro = Filtro & " AND (CD_FILIAL = " & Codigo_Filial & ") AND (CD_EMPRESA = " & Codigo_Empresa & ")"

            ' With an empty text box no field condition is added, so the query lists every
            ' pre-sale of the branch.
            If Trim(txt_Texto.Text) <> "" Then
                Select Case cmb_Campos.SelectedIndex
                    Case 0
                        ' Val reads the leading digits and ignores the rest, so "12abc" filters on
                        ' 12 and text with no leading digits filters on 0.
                        Filtro = Filtro & " AND (CD_PRE_VENDA =" & Val(txt_Texto.Text) & ")"
                    Case 1
                        ' Method index 0 is "starts with" ('ANA%'). Any other index is "contains"
                        ' ('%ANA%'). Single quotes are doubled so a name like O'NEIL stays inside
                        ' the SQL literal as O''NEIL.
                        If cmb_Metodo.SelectedIndex = 0 Then
                            Filtro = Filtro & " AND (DS_VENDEDOR Like '" & txt_Texto.Text.Replace("'", "''") & "%')"
                        Else
                            Filtro = Filtro & " AND (DS_VENDEDOR Like '%" & txt_Texto.Text.Replace("'", "''") & "%')"
                        End If
                    Case 2
                        If cmb_Metodo.SelectedIndex = 0 Then
                            Filtro = Filtro & " AND (DS_CLIENTE Like '" & txt_Texto.Text.Replace("'", "''") & "%')"
                        Else
                            Filtro = Filtro & " AND (DS_CLIENTE Like '%" & txt_Texto.Text.Replace("'", "''") & "%')"
                        End If
                    Case 3
                        'Valida o preenchimento da Data de Pesquisa.
                        If Not CBool(Format_Data(txt_Texto, txt_Texto.Text)) Then
                            Exit Sub
                        End If

                        ' The date is rewritten as yyyy-MM-dd so the SQL text does not depend on
                        ' the local date format. CONVERT style 102 then reads it in SQL Server as
                        ' an ANSI date.
                        Filtro = Filtro & " AND DT_EMISSAO = CONVERT(DATETIME, '" & Format(CDate(txt_Texto.Text), "yyyy-MM-dd") & "', 102)"
                End Select
            End If

            'Se Contendo, Coloca Coringas
            If cmb_Metodo.SelectedIndex = 1 Then
                Filtro = Monta_Filtro_Like(Filtro, Me.txt_Texto)
            End If

            sta_Info.Text = "Aguarde... Pesquisando Dados."
            Procedures.Loading_Inicia()

            ' Passing the search text lets ObterSqlPesquisa choose between "*" and the explicit
            ' column list. The table name given here must match the one read back from Ds_Result
            ' on the next lines.
            Set_Data_Pesquisa(ObterSqlPesquisa(txt_Texto.Text, Filtro), Ds_Result, "SEL_PDV_PRE_VENDA", 0)

            Bs_Pesquisa.DataSource = Ds_Result
            ' Tables returns Nothing for an unknown name, so a mismatch with the name used in
            ' Set_Data_Pesquisa fails here and goes to Trata_Erros.
            Bs_Pesquisa.DataMember = Ds_Result.Tables("SEL_PDV_PRE_VENDA").TableName

            Nav_Bar.BindingSource = Bs_Pesquisa
            dgv_Pesquisa.DataSource = Bs_Pesquisa

            If (dgv_Pesquisa.RowCount = 0) Then
                MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", Microsoft.VisualBasic.MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                ' Focus goes to the grid so the user can select a row at once with Enter.
                dgv_Pesquisa.Focus()
            End If

            Procedures.Loading_Fim()
            'Libera Memória
            Filtro = String.Empty
            Proc_Name = String.Empty
            sta_Info.Text = "Pronto."
            '
        Catch Except As Exception
            Trata_Erros(Except.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the full SELECT around a filter fragment. The WHERE always adds CD_STATUS = 1, and
    ''' rows are sorted newest code first. For filtro "(X)" the text becomes "WHERE ((CD_STATUS = 1)
    ''' AND" then "(X) ) ORDER BY CD_PRE_VENDA DESC". The second parenthesis opened on the WHERE
    ''' line is closed only after the fragment, so filtro must be a complete, balanced condition.
    ''' </summary>
    Public Function ObterSqlPesquisa(texto As String, filtro As String) As String

        'Declara as variaveis.
        Dim SelVazio As New Text.StringBuilder

        SelVazio.AppendLine("CD_PRE_VENDA, CD_VENDEDOR,")
        SelVazio.AppendLine("CD_USUARIO, CD_USUARIOAT,")
        SelVazio.AppendLine("CD_IMPRESSORA, CD_CLIENTE,")
        SelVazio.AppendLine("CD_CARTEIRA, CD_FORMA_PAGAMENTO,")
        SelVazio.AppendLine("DT_EMISSAO, DT_CADASTRO,")
        SelVazio.AppendLine("DT_ATUALIZACAO, DS_OBSERVACOES,")
        SelVazio.AppendLine("DS_VENDEDOR, DS_LOGIN,")
        SelVazio.AppendLine("DS_LOGINAT, DS_IMPRESSORA,")
        SelVazio.AppendLine("DS_CLIENTE, DS_CARTEIRA,")
        SelVazio.AppendLine("DS_FORMA_PAGAMENTO, CD_STATUS,")
        SelVazio.AppendLine("DS_STATUS, VL_DESCONTO,")
        SelVazio.AppendLine("NR_ITENS, VL_TOTAL,")
        SelVazio.AppendLine("CD_EMPRESA, CD_FILIAL,")
        SelVazio.AppendLine("X_PDV, VL_DESCONTO_ITEM,")
        SelVazio.AppendLine("DS_CIDADE_CLIENTE, DS_UF_CLIENTE,")
        SelVazio.AppendLine("NR_CPFCNPJ_CLIENTE, NR_IE_CLIENTE")

        ' cria o Select Final

        Dim NovoSelect As String
        ' Non-empty search text selects every column with "*". Empty text uses the fixed list
        ' built above.
        If (texto <> "") Then
            NovoSelect = "*"
        Else
            NovoSelect = SelVazio.ToString
        End If

        Dim sqlFinal As New Text.StringBuilder
        sqlFinal.AppendLine(String.Format("SELECT {0} FROM DBO.SEL_PDV_PRE_VENDA", NovoSelect))
        sqlFinal.AppendLine("WHERE ((CD_STATUS = 1) AND ")
        sqlFinal.AppendLine(String.Format("{0} ) ORDER BY CD_PRE_VENDA DESC", filtro))
        Return sqlFinal.ToString
    End Function

    Private Sub Cancela_PreVenda_Pendentes()
    End Sub

    Private Sub Multi_Selecao()
        Try
            'Declara as variáveis.
            Dim Form_Chamou As String

            ' An empty grid has nothing to select, so the form stays open.
            If (dgv_Pesquisa.RowCount <= 0) Then
                Exit Sub
            End If

            sta_Info.Text = "Aguarde... Selecionando Dados."
            'Obtém o Form que Chamou.
            Form_Chamou = Variaveis.frm_Chamou

            If Form_Chamou = "" Then
                'Não Faz Nada
            End If

            'Fecha o Form de Pesquisa.
            Me.Close()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub


    Private Sub Selecionar()
        Try
            ' Without rows there is no CurrentRow to read, so the method leaves before touching
            ' Cells.
            If (dgv_Pesquisa.RowCount <= 0) Then
                Exit Sub
            End If

            sta_Info.Text = "Aguarde... Selecionando Dados."
            'Obtém o Form que Chamou a Pesquisa.

            Dim Form_Chamou As String = Variaveis.frm_Chamou
            ' Codigo_Pesquisado is written only for these two callers. Any other caller gets the
            ' form closed without a code being stored.
            Select Case Form_Chamou
                Case "frm_Importar_Pre_Venda", "frm_Pre_Venda"
                    ' Reads the first grid column of the current row as the pre-sale code.
                    Codigo_Pesquisado = CType(dgv_Pesquisa.CurrentRow.Cells(0).Value, Long)
            End Select

            'Fecha o Form de Pesquisa.
            Me.Close()

        Catch Except As Exception
            Trata_Erros(Except.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Runs on Load, before any data is bound. Columns are looked up by name, so a missing column
    ''' makes the lookup return Nothing and the error skips the rest, including AutoGenerateColumns.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            Me.dgv_Pesquisa.Columns("CD_PRE_VENDA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgv_Pesquisa.Columns("CD_STATUS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgv_Pesquisa.Columns("DT_EMISSAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgv_Pesquisa.Columns("VL_TOTAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight

            ' Stops the grid from adding a column for every field when "*" returns more fields
            ' than the designed columns.
            Me.dgv_Pesquisa.AutoGenerateColumns = False
        Catch Except As Exception
            Trata_Erros(Except.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Texto.GotFocus
        Try
            ' Only indexes 0 and 1 set a hint. For client or date the status bar keeps whatever
            ' text it had.
            ComFocus(Me.txt_Texto, "", 0)
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    st_Pesquisa.Text = "Código do Pedido."
                Case 1
                    st_Pesquisa.Text = "Nome do Vendedor."
            End Select

        Catch Except As Exception
            Trata_Erros(Except.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqPreVenda_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Clears the shared form names on close, so the next form opened does not inherit this
            ' search's caller.
            Frm_Nome = String.Empty
            Frm_Chamou = String.Empty
        Catch Except As Exception
            Trata_Erros(Except.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqPreVenda_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Runs the search only for the configured Cd_Pesquisar key pressed without Shift.
            If e.KeyCode = Cd_Pesquisar And e.Shift = 0 Then
                e.Handled = False
                Call Pesquisar()
            End If

        Catch Except As Exception
            Trata_Erros(Except.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqPreVenda_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            'Trata o Formulário desta Tela.
            Select Case Asc(e.KeyChar)
                ' Enter is marked handled here so it does not produce its default key behaviour.
                ' Esc closes the form.
                Case 13 '<Enter>
                    e.Handled = True
                Case 27 '<Esc>
                    Me.Close()
            End Select

        Catch Except As Exception
            Trata_Erros(Except.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            'Efetua a Pesquisa.
            If e.KeyCode = Keys.Enter Then
                Call Pesquisar()
            End If

        Catch Except As Exception
            Trata_Erros(Except.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            'Trata o Objeto.
            Select Case cmb_Campos.SelectedIndex
                ' Code and date keystrokes go through Numeros and vendor-name keystrokes through
                ' Letras. Client names (index 2) and any other index keep every key.
                Case 0, 3
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                Case 1
                    e.KeyChar = Letras(e.KeyChar)
                Case Else
                    'Faz Nada.
            End Select

        Catch Except As Exception
            Trata_Erros(Except.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Metodo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try
            ' Changing the method re-runs the search only when there is text, so an empty box is
            ' not searched on every change.
            If Trim(Me.txt_Texto.Text) <> "" Then
                Call Pesquisar()
            End If

        Catch Except As Exception
            Trata_Erros(Except.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            ' Code and date build exact-match conditions that ignore the method, so the method box
            ' is disabled for them.
            Select Case cmb_Campos.SelectedIndex
                Case 0, 3
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select
            ' The text is cleared on each field change, so a value typed for one field is not
            ' applied to another.
            Me.txt_Texto.Text = ""
            Me.txt_Texto.Focus()
        Catch Except As Exception
            Trata_Erros(Except.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqPreVenda_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Alinha_Header()

    End Sub

    ''' <summary>
    ''' Order matters. frm_Chamou falls back to frm_Nome before the combos are set. Setting
    ''' cmb_Campos raises its change handler, which clears and focuses the text box. Setting
    ''' cmb_Metodo then finds the text empty and does not search.
    ''' </summary>
    Private Sub frm_PesqPreVenda_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Carrega_Imagens()
            Dicas_BarraMenu(Me, Me.Nav_Bar)
            Carrega_Configuracoes_Formulario(Me)

            If Variaveis.frm_Chamou = "" Then
                Variaveis.frm_Chamou = Variaveis.frm_Nome
            End If

            ' Codigo_Campo and X_Metodo must be valid indexes of their combo boxes, or the
            ' assignment throws and goes to Trata_Erros.
            cmb_Campos.SelectedIndex = Codigo_Campo
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)


        Catch Except As Exception
            Trata_Erros(Except.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub


    Private Sub txt_Texto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Texto.LostFocus
        Try
            SemFocus(Me.txt_Texto, 1)

        Catch Except As Exception
            Trata_Erros(Except.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            Call Pesquisar()

        Catch Except As Exception
            Trata_Erros(Except.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_MultiSelecao_Click(sender As Object, e As EventArgs) Handles btn_CancelaPreVenda.Click
        Try
            Call Cancela_PreVenda_Pendentes()
        Catch Except As Exception
            Trata_Erros(Except.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub


    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            Me.Close()

        Catch Except As Exception
            Trata_Erros(Except.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub dgv_Pesquisa_Click(sender As Object, e As EventArgs) Handles dgv_Pesquisa.Click
        If dgv_Pesquisa.RowCount > 0 Then
            ' Items are loaded only while the "Produtos" tab is open. Clicking on other tabs does
            ' nothing.
            Select Case tab_Principal.SelectedTab.Text
                Case "Produtos"
                    Call Pesquisar_Itens()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Loads the items of the current pre-sale into dgv_Pesquisa_Itens.
    ''' </summary>
    Private Sub Pesquisar_Itens()
        Try
            Dim Filtro As String
            Dim Ds_Result As New DataSet
            Dim Bs_Pesquisa As New BindingSource

            ' An empty grid still produces a valid WHERE by filtering on code 0.
            If (dgv_Pesquisa.RowCount <= 0) Then
                Filtro = "(CD_PRE_VENDA = 0)"
            Else
                Filtro = "(CD_PRE_VENDA = " & dgv_Pesquisa.CurrentRow.Cells("CD_PRE_VENDA").Value & ")"
            End If

            st_Pesquisa.Text = "Aguarde... Pesquisando Itens."
            ' DoEvents lets the status text repaint before the query blocks the UI thread.
            Application.DoEvents()

            ' VL_LIQUIDO is computed in the query per item as total minus discount, so an item of
            ' 100 with 15 discount shows 85.
            Set_Data_Pesquisa("SELECT CD_ITEM, CD_PRODUTO, DS_PRODUTO, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_DESCONTO, (VL_TOTAL - VL_DESCONTO) AS VL_LIQUIDO " &
                   "FROM DBO.SEL_PDV_PRE_VENDA_ITENS " &
                   "WHERE (" & Filtro & ") ORDER BY CD_PRE_VENDA", Ds_Result, "SEL_PDV_PRE_VENDA_ITENS", 0)

            Bs_Pesquisa.DataSource = Ds_Result
            Bs_Pesquisa.DataMember = Ds_Result.Tables("SEL_PDV_PRE_VENDA_ITENS").TableName

            dgv_Pesquisa_Itens.DataSource = Bs_Pesquisa

            'Libera Memória
            Filtro = String.Empty
            '
            st_Pesquisa.Text = "Pronto."
            '
        Catch Except As Exception
            Trata_Erros(Except.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        Call Selecionar()
    End Sub


    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            If (e.KeyCode = Keys.Enter) Then
                Call Selecionar()
            End If
        Catch Except As Exception
            Trata_Erros(Except.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub


    Private Sub dgv_Pesquisa_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgv_Pesquisa.CellFormatting
        Try
            ' Only the CD_STATUS cell sets a colour, and it colours the whole row. Status "2" gets
            ' the button-face colour and "4" gets MistyRose. Other values leave the row style as
            ' it was.
            If dgv_Pesquisa.Columns(e.ColumnIndex).Name = "CD_STATUS" Then
                If Not e.Value Is Nothing Then
                    Select Case e.Value.ToString
                        Case "2"
                            dgv_Pesquisa.Rows(e.RowIndex).DefaultCellStyle.BackColor = SystemColors.ButtonFace
                        Case "4"
                            dgv_Pesquisa.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.MistyRose
                    End Select
                End If
            End If
        Catch Except As Exception
            Trata_Erros(Except.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
End Class

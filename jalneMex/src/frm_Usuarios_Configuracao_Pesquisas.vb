' The library's own copy of this settings screen, which the point-of-sale program (prjPDV) holds too:
' the library's toolbars open it (Procedures), and its cases for the program's screens are left out.
Public Class frm_Usuarios_Configuracao_Pesquisas
    ''' <summary>
    ''' These live for the whole form so that each search rebinds the same objects. btn_Salvar_Click
    ''' reads Tables(0), which exists only after Pesquisar has filled it.
    ''' </summary>
    Dim Ds_Faturamento As New DataSet
    Dim Bs_Faturamento As New BindingSource
    Dim Dt_Adapter_Faturamento As OleDb.OleDbDataAdapter
   
    ''' <summary>
    ''' The indexes refer to img_Menus and must stay in step with that list. An index
    ''' out of range throws, and the catch reports it, leaving the designer images in place.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            Me.nav_Bar_Faturamento.ImageList = img_Menus
            Me.bar_Menu.ImageList = img_Menus

            Me.btn_Pesquisar.Image = img_Menus.Images(3)
            Me.btn_Imprimir.Image = img_Menus.Images(4)
            Me.btn_Salvar.Image = img_Menus.Images(5)
            Me.btn_Cancelar.Image = img_Menus.Images(6)
          
            Me.btn_Ajuda.Image = img_Menus.Images(7)
            Me.btn_Informacao.Image = img_Menus.Images(8)
            Me.btn_Sair.Image = img_Menus.Images(9)

            Me.btn_Todos.Image = img_Menus.Images(58)
            Me.btn_Nenhum.Image = img_Menus.Images(17)
        Catch Exc As Exception
            Trata_Erros(Exc.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub Pesquisar()
        Try
            Dim SQL As String = ""

            Me.st_Pesquisa.Text = "Aguarde... Pesquisando Dados."
            Loading_Inicia()
            ' OleDb placeholders are positional. The values added at 631 and 632 must stay in this
            ' order, and their names are ignored.
            Dim Criteria As String = "(DS_FORM_PESQUISA = ?) AND (CD_CODUSUARIO = ?) AND (DS_APLICACAO = 'PDV')"

            Select Case frm_Nome
                ' This case and Case Else add no DS_NOME_GRID filter, so rows for every grid of
                ' that form are returned.
                Case "frm_PesqFinanceiro_Titulos_APagar"

                Case "frm_PesqMateriais"
                    Select Case DirectCast(frm_PesqMateriais.ActiveControl, Control).Name
                        Case "dgv_Estoque"
                            Criteria = Criteria & _
                                           " AND (DS_NOME_GRID = 'dgv_Estoque')"

                        Case "dgv_Tabela_Preco"
                            Criteria = Criteria & _
                                           " AND (DS_NOME_GRID = 'dgv_Tabela_Preco')"

                        Case "dgv_Series"
                            Criteria = Criteria & _
                                           " AND (DS_NOME_GRID = 'dgv_Series')"

                        Case "dgv_Lotes"
                            Criteria = Criteria & _
                                           " AND (DS_NOME_GRID = 'dgv_Lotes')"

                        Case "dgv_Almoxarifado"
                            Criteria = Criteria & _
                                           " AND (DS_NOME_GRID = 'dgv_Almoxarifado')"

                        Case "dgv_VlVenda_Indice_Pagamento"
                            Criteria = Criteria & _
                                           " AND (DS_NOME_GRID = 'dgv_VlVenda_Indice_Pagamento')"

                        Case Else
                            Criteria = Criteria & _
                                           " AND (DS_NOME_GRID = 'dgv_Pesquisa')"
                    End Select

                Case Else
            End Select

            ' The list is sorted alphabetically by header, not by the column order of the search
            ' grid.
            SQL = "SELECT * FROM " & _
                          "DBO.TBL_CONFIGURACOES_PESQUISAS " & _
                          "WHERE " & Criteria & " ORDER BY DS_COLUNA_HEADER"

            Ds_Faturamento.Clear()

            ' The adapter is rebuilt on every search. The command builder in btn_Salvar_Click uses
            ' it, so a search must have run first.
            Dt_Adapter_Faturamento = New OleDb.OleDbDataAdapter(SQL, CnBanco.ConnectionString)
            Dt_Adapter_Faturamento.SelectCommand.Parameters.AddWithValue("@DS_FORM_PESQUISA", frm_Nome)
            Dt_Adapter_Faturamento.SelectCommand.Parameters.AddWithValue("@CD_CODUSUARIO", Codigo_Usuario)
            Dt_Adapter_Faturamento.Fill(Ds_Faturamento, "TBL_CONFIGURACOES_PESQUISAS")

            Bs_Faturamento.DataSource = Ds_Faturamento
            Bs_Faturamento.DataMember = Ds_Faturamento.Tables("TBL_CONFIGURACOES_PESQUISAS").TableName

            Me.nav_Bar_Faturamento.BindingSource = Bs_Faturamento
            Me.dgv_Pesquisa.DataSource = Bs_Faturamento

            ' AllowUserToAddRows is off, so RowCount has no new-row placeholder and zero means the
            ' query found nothing.
            If Me.dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & Chr(13) & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                Me.dgv_Pesquisa.Focus()
            End If

            Loading_Fim()

            SQL = String.Empty

            Me.st_Pesquisa.Text = "Pronto."
        Catch Exc As Exception
            Trata_Erros(Exc.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub Alinha_Header()
        Try
            ' Column 0 is CD_ID, which is hidden but still read by every UPDATE.
            Me.dgv_Pesquisa.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            ' With AutoGenerateColumns off, only the four designer columns show, matched by
            ' DataPropertyName. The other fields returned by SELECT * stay unbound.
            Me.dgv_Pesquisa.AutoGenerateColumns = False
        Catch Exc As Exception
            Trata_Erros(Exc.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Usuarios_Configuracao_Pesquisas_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Shift is Boolean here, so comparing it with 0 means the key was pressed without
            ' Shift.
            If e.KeyCode = Cd_InfoTab And e.Shift = 0 Then
                e.Handled = False
                Informacao_Tabelas(Me, "TBL_CONFIGURACOES_PESQUISAS", "")
            ElseIf e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False
                Me.Close()
            End If
        Catch Exc As Exception
            Trata_Erros(Exc.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Usuarios_Configuracao_Pesquisas_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            Select Case Asc(e.KeyChar)
                ' Enter moves focus like Tab instead of confirming anything, so saving always
                ' needs btn_Salvar.
                Case 13 'ENTER no Campo (dispara ação de TAB)
                    Enter_Tab(Me, e)

                Case 27 'sai da janela
                    Me.Close()
            End Select
        Catch Exc As Exception
            Trata_Erros(Exc.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Alinha_Header must run before Pesquisar so that AutoGenerateColumns is already off when the
    ''' grid is bound.
    ''' </summary>
    Private Sub frm_Usuarios_Configuracao_Pesquisas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Alinha_Header()

        Pesquisar()
    End Sub

    Private Sub frm_Usuarios_Configuracao_Pesquisas_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Try
            ' Images and tooltips are set in Shown, after Load has already run the first search.
            Carrega_Imagens()
            Dicas_BarraMenu(Me, Me.nav_Bar_Faturamento)
            Dicas_BarraMenu(Me, Me.bar_Menu)

            'Seta as configurações do formulário
            Carrega_Configuracoes_Formulario(Me)
        Catch Exc As Exception
            Trata_Erros(Exc.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Salvar_Click(sender As Object, e As EventArgs) Handles btn_Salvar.Click
        Try
            Dim i As Integer = 0

            ' A ticked checkbox stays in edit mode until the cell is left, so HasChanges alone can
            ' miss the last click. Checking IsCurrentCellDirty as well catches it, and EndEdit
            ' commits it to the cell before the loop reads it. If neither is set, nothing is
            ' written, but the message still shows and the form still closes.
            If Me.dgv_Pesquisa.IsCurrentCellDirty = True Or Ds_Faturamento.HasChanges Then
                'Commita grid
                Me.dgv_Pesquisa.EndEdit()

                'Instancia os commandbuilders
                Dim cmdBuilder_Faturamento As New OleDb.OleDbCommandBuilder(Dt_Adapter_Faturamento)

                'Coleta as modificações feitas nas tabelas
                Dim dt_Faturamento As DataTable
                dt_Faturamento = Ds_Faturamento.Tables(0).GetChanges

                'Dt_Adapter_Faturamento está vazio neste caso, pois, 
                'inserimos nossas rotinas manualmente no próximo comando
                i = 0
                ' Every row is written, not only changed ones, and cell values are read straight
                ' from the grid. Each UPDATE is also limited by form, application and user, so a
                ' CD_ID only changes this user's row for this screen. Rows before a failing
                ' statement stay written.
                For i = 0 To Me.dgv_Pesquisa.RowCount - 1
                    ' Convert.ToInt32 turns True into 1 and False into 0. A DBNull cell makes it
                    ' throw, which stops the remaining updates.
                    CnBanco.Execute("UPDATE DBO.TBL_CONFIGURACOES_PESQUISAS SET X_VISIVEL = " & Convert.ToInt32(Me.dgv_Pesquisa.Rows(i).Cells("X_VISIVEL").Value) & " WHERE CD_ID = " & Me.dgv_Pesquisa.Rows(i).Cells("CD_ID").Value & " AND DS_FORM_PESQUISA = '" & Replace(frm_Nome, "'", "''") & "' AND (DS_APLICACAO = 'PDV') AND CD_CODUSUARIO = " & Codigo_Usuario)
                Next i
            End If

            MsgBox("DADOS ATUALIZADOS COM SUCESSO!" & vbCrLf & "A JANELA DE PESQUISA ATUAL SERÁ FECHADA PARA ATUALIZAÇÃO DAS COLUNAS.", MsgBoxStyle.Information, My.Application.Info.Title)

            ' This shared value is set before closing and is not read in this form.
            txt_DescCampo = "X_CONFIGUROU"

            ' SendKeys only queues the keystroke. It is processed after this handler returns and
            ' this form has closed, so it goes to whatever window is active then. The message
            ' above tells the user that the search window will close.
            SendKeys.Send("{ESC}")

            Me.Close()
        Catch Exc As Exception
            Trata_Erros(Exc.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub


    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Pesquisar()
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            ' The exit is sent as the configured key so it goes through the same Cd_Sair branch in
            ' KeyDown. The braces make SendKeys read the text as a key name.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch Exc As Exception
            Trata_Erros(Exc.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Todos_Click(sender As Object, e As EventArgs) Handles btn_Todos.Click
        Try
            Dim i As Integer = 0
            Dim SQL As String = ""

            ' Leaving early on an empty grid means an empty batch is never executed.
            If Me.dgv_Pesquisa.RowCount <= 0 Then Exit Sub
            For i = 0 To Me.dgv_Pesquisa.RowCount - 1
                If Me.dgv_Pesquisa.RowCount <= 0 Then Exit Sub

                ' All rows are sent as one batch separated by CRLF in a single Execute. This
                ' writes straight to the database without Salvar, and the reload below discards
                ' any unsaved ticks in the grid.
                SQL += "UPDATE DBO.TBL_CONFIGURACOES_PESQUISAS SET X_VISIVEL = 1 WHERE CD_ID = " & Me.dgv_Pesquisa.Rows(i).Cells("CD_ID").Value & " AND DS_FORM_PESQUISA = '" & Replace(frm_Nome, "'", "''") & "' AND (DS_APLICACAO = 'PDV') AND CD_CODUSUARIO = " & Codigo_Usuario & Chr(13) & Chr(10)
            Next i

            CnBanco.Execute(SQL)

            Me.Pesquisar()
        Catch Exc As Exception
            Trata_Erros(Exc.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Nenhum_Click(sender As Object, e As EventArgs) Handles btn_Nenhum.Click
        Try
            Dim i As Integer = 0
            Dim SQL As String = ""

            If Me.dgv_Pesquisa.RowCount <= 0 Then Exit Sub
            For i = 0 To Me.dgv_Pesquisa.RowCount - 1
                If Me.dgv_Pesquisa.RowCount <= 0 Then Exit Sub

                ' This mirrors btn_Todos_Click with X_VISIVEL = 0. It writes at once and reloads,
                ' discarding unsaved ticks.
                SQL += "UPDATE DBO.TBL_CONFIGURACOES_PESQUISAS SET X_VISIVEL = 0 WHERE CD_ID = " & Me.dgv_Pesquisa.Rows(i).Cells("CD_ID").Value & " AND DS_FORM_PESQUISA = '" & Replace(frm_Nome, "'", "''") & "' AND (DS_APLICACAO = 'PDV') AND CD_CODUSUARIO = " & Codigo_Usuario & Chr(13) & Chr(10)
            Next i

            CnBanco.Execute(SQL)

            Me.Pesquisar()
        Catch Exc As Exception
            Trata_Erros(Exc.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub Grid_Numeros(sender As Object, e As KeyPressEventArgs)
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub
End Class

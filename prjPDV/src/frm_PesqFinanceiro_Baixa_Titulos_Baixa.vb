' Searches the payment records of one launch, whose code is read from the open
' frm_Financeiro_Baixa_Titulos_Baixa form, and passes the chosen item code back through the shared
' Variaveis module. The first two characters of that form's lab_Origem choose the view: CR, CP or
' TF. The typed text can narrow the search by installment number or by payment date. Results go
' through a BindingSource that feeds both the grid and Nav_Bar. Variaveis.frm_Chamou is filled
' when the form is shown or on the first search, decides in Selecionar whether anything is written
' back, and is cleared again when the form closes.
Imports ADODB
Imports System.Data.OleDb


Public Class frm_PesqFinanceiro_Baixa_Titulos_Baixa

    ''' <summary>
    ''' Takes the button icons from the main form's shared image list by fixed index. Errors here go
    ''' to a plain message box, not to Trata_Erros.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            Me.Nav_Bar.ImageList = frm_Principal.img_Menus
            Me.btn_Pesquisar.Image = frm_Principal.img_Menus.Images.Item(3)
            Me.btn_Ajuda.Image = frm_Principal.img_Menus.Images.Item(7)
            Me.btn_MultiSelecao.Image = frm_Principal.img_Menus.Images.Item(11)
            Me.btn_Informacao.Image = frm_Principal.img_Menus.Images.Item(8)
            Me.btn_Sair.Image = frm_Principal.img_Menus.Images.Item(9)
        Catch
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a WHERE filter that always limits rows to the current launch, then narrows it by the
    ''' chosen field and method. It then fills a DataSet from the view for the current origin and
    ''' binds it to the grid.
    ''' </summary>
    Private Sub Pesquisar()
        Try
            ' Falls back to the form name when no caller was recorded, so Selecionar can still
            ' match a caller after a search.
            If Variaveis.frm_Chamou = "" Then
                Variaveis.frm_Chamou = Variaveis.frm_Nome
            End If
            Dim ComandoSQL As String
            Dim ComandoSQL_VK As String
            Dim Dados As New DataSet
            Dim bs As New BindingSource
            ' Removes single quotes because the typed text is joined straight into the SQL string
            ' below.
            Me.txt_Texto.Text = Replace(Me.txt_Texto.Text, "'", "")
            ' When Get_Texto_Pesquisa returns False, the search ends before any filter is built or
            ' query is run.
            If Not Get_Texto_Pesquisa(Me.txt_Texto, False) Then
                Exit Sub
            End If
            ' Val reads only the leading digits of the launch field and gives 0 when there are
            ' none. For example, "125" gives "(CD_LANCAMENTO = 125)".
            ComandoSQL = "(" & "CD_LANCAMENTO = " & Val(frm_Financeiro_Baixa_Titulos_Baixa.ed_Lancamento.Text) & ")"
            If Trim(Me.txt_Texto.Text) <> "" Then
                Select Case Me.cmb_Campos.SelectedIndex
                    Case 0
                        ' Installment search, e.g. text "3" with launch 125 gives "(CD_LANCAMENTO
                        ' = 125) AND (NR_PARCELA = 3)".
                        ComandoSQL = ComandoSQL & " AND (NR_PARCELA = " & Val(Me.txt_Texto.Text) & ")"
                    Case 1
                        ' An invalid date stops the search. A valid one is rewritten as yyyy-MM-dd
                        ' inside CONVERT style 102, so the match does not depend on the local date
                        ' format.
                        If Format_Data(Me.txt_Texto, Me.txt_Texto.Text) = False Then
                            Exit Sub
                        Else
                            ComandoSQL = ComandoSQL & " AND DT_PAGAMENTO = CONVERT(DATETIME, '" & Format(CDate(Me.txt_Texto.Text), "yyyy-MM-dd") & "', 102)"
                        End If
                End Select
            End If
            ' With the second method selected, the whole filter is replaced by what
            ' Monta_Filtro_Like returns for the current text.
            If Me.cmb_Metodo.SelectedIndex = 1 Then
                ComandoSQL = Monta_Filtro_Like(ComandoSQL, Me.txt_Texto)
            End If
            ' Only the prefixes CR, CP and TF run a query. Any other prefix leaves the grid as it
            ' was, and the status still ends as "Pronto.".
            Select Case Mid(frm_Financeiro_Baixa_Titulos_Baixa.lab_Origem.Text, 1, 2)
                Case "CR"
                    ComandoSQL_VK = "SELECT CD_LANCAMENTO, NR_PARCELA, CD_ITEM, VL_PAGAMENTO, DT_PAGAMENTO FROM DBO.SEL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS WHERE (" & ComandoSQL & ") ORDER BY NR_PARCELA"
                    Me.sta_Info.Text = "Aguarde... Pesquisando Dados."
                    Loading_Inicia()
                    ' A new adapter is built from the shared connection string on each search, so
                    ' every search gets a new DataSet and a new binding.
                    Dim DB1 As New OleDbDataAdapter(ComandoSQL_VK, CnBanco.ConnectionString)
                    DB1.Fill(Dados, "SEL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS")
                    'ENVIA OS DADOS PARA O DATAGRID
                    bs.DataSource = Dados
                    ' The DataMember must be the same table name that was passed to Fill, or the
                    ' binding finds no table.
                    bs.DataMember = Dados.Tables("SEL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS").TableName
                    Nav_Bar.BindingSource = bs
                    Me.dgv_Pesquisa.DataSource = bs
                    ' With no rows the user is told to change the criteria. Otherwise focus moves
                    ' to the grid so that Enter there selects a row.
                    If Me.dgv_Pesquisa.RowCount = 0 Then
                        MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    Else
                        Me.dgv_Pesquisa.Focus()
                    End If
                    Loading_Fim()
                Case "CP"
                    ComandoSQL_VK = "SELECT CD_LANCAMENTO, NR_PARCELA, CD_ITEM, VL_PAGAMENTO, DT_PAGAMENTO FROM DBO.SEL_FINANCEIRO_TITULOS_APAGAR_BAIXAS WHERE (" & ComandoSQL & ") ORDER BY NR_PARCELA"
                    Me.sta_Info.Text = "Aguarde... Pesquisando Dados."
                    Loading_Inicia()
                    Dim DB1 As New OleDbDataAdapter(ComandoSQL_VK, CnBanco.ConnectionString)
                    DB1.Fill(Dados, "SEL_FINANCEIRO_TITULOS_APAGAR_BAIXAS")
                    'ENVIA OS DADOS PARA O DATAGRID
                    bs.DataSource = Dados
                    bs.DataMember = Dados.Tables("SEL_FINANCEIRO_TITULOS_APAGAR_BAIXAS").TableName
                    Nav_Bar.BindingSource = bs
                    Me.dgv_Pesquisa.DataSource = bs
                    If Me.dgv_Pesquisa.RowCount = 0 Then
                        MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    Else
                        Me.dgv_Pesquisa.Focus()
                    End If
                    Loading_Fim()
                Case "TF"
                    ComandoSQL_VK = "SELECT CD_LANCAMENTO, NR_PARCELA, CD_ITEM, VL_PAGAMENTO, DT_PAGAMENTO FROM DBO.SEL_FINANCEIRO_TRANSFERENCIAS WHERE (" & ComandoSQL & ") ORDER BY NR_PARCELA"
                    Me.sta_Info.Text = "Aguarde... Pesquisando Dados."
                    Loading_Inicia()
                    Dim DB1 As New OleDbDataAdapter(ComandoSQL_VK, CnBanco.ConnectionString)
                    DB1.Fill(Dados, "SEL_FINANCEIRO_TRANSFERENCIAS")
                    'ENVIA OS DADOS PARA O DATAGRID
                    bs.DataSource = Dados
                    bs.DataMember = Dados.Tables("SEL_FINANCEIRO_TRANSFERENCIAS").TableName
                    Nav_Bar.BindingSource = bs
                    Me.dgv_Pesquisa.DataSource = bs
                    If Me.dgv_Pesquisa.RowCount = 0 Then
                        MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    Else
                        Me.dgv_Pesquisa.Focus()
                    End If
                    Loading_Fim()
            End Select
            ' Clears both SQL strings once the result is bound.
            ComandoSQL = String.Empty
            ComandoSQL_VK = String.Empty
            Me.sta_Info.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Runs the same empty-grid check twice and then closes the form. The Select has only Case
    ''' Else, so no shared value is written for any caller.
    ''' </summary>
    Private Sub Multi_Selecao()
        Try
            If Me.dgv_Pesquisa.RowCount > 0 Then
                Me.sta_Info.Text = "Aguarde... Selecionando Dados."
            Else
                Exit Sub
            End If

            If Me.dgv_Pesquisa.RowCount > 0 Then
                Me.sta_Info.Text = "Aguarde... Selecionando Dados."
            Else
                Exit Sub
            End If
            Select Case Variaveis.frm_Chamou
                Case Else
            End Select
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Does nothing and leaves the form open when the grid is empty. Otherwise it closes the form
    ''' after writing back the current row's item code when the caller is recognised.
    ''' </summary>
    Private Sub Selecionar()
        Try
            If Me.dgv_Pesquisa.RowCount > 0 Then
                Me.sta_Info.Text = "Aguarde... Selecionando Dados."
            Else
                Exit Sub
            End If
            Select Case Variaveis.frm_Chamou
                Case "frm_Financeiro_Baixa_Titulos_Baixa"
                    ' Reads CD_ITEM by column name from the current row, so the caller gets the
                    ' item code, not the launch or installment.
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells.Item("CD_ITEM").Value
                ' Any other caller closes the form without Codigo_Pesquisado being written.
                Case Else
            End Select
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Sets header alignment by column position 0, 1 and 2. It runs on Load, before any search
    ''' binds data.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            'ALINHAMENTO DO HEADER
            Me.dgv_Pesquisa.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgv_Pesquisa.Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgv_Pesquisa.Columns(2).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            ' Turns off automatic column creation, so later bindings fill only the columns defined
            ' on the grid.
            Me.dgv_Pesquisa.AutoGenerateColumns = False
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Texto_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Texto.GotFocus
        Try
            ComFocus(Me.txt_Texto, "", 0)
            ' Shows a status hint for the field now selected in cmb_Campos.
            Select Case Me.cmb_Campos.SelectedIndex
                Case 0
                    Me.sta_Info.Text = "Número do Pagamento."
                Case 1
                    Me.sta_Info.Text = "Data de Pagamento."
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub frm_PesqFinanceiro_Baixa_Titulos_Baixa_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Clears both shared form names so the next search form does not inherit this caller.
            Variaveis.frm_Nome = String.Empty
            Variaveis.frm_Chamou = String.Empty
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub frm_PesqFinanceiro_Baixa_Titulos_Baixa_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Code 13 (Enter) is swallowed at form level and code 27 (Esc) closes the form. A form
            ' receives its controls' key presses only when KeyPreview is on.
            Select Case Asc(e.KeyChar)
                Case 13
                    e.Handled = True
                Case 27
                    Me.Close()
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Texto_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            ' Enter in the search box runs the search. The form-level handler above only
            ' suppresses the Enter character.
            If e.KeyCode = Keys.Enter Then
                Pesquisar()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Texto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            Select Case Me.cmb_Campos.SelectedIndex
                Case 0, 1
                    ' Both fields offered, installment and date, accept only what Numeros lets
                    ' through. The character's code goes in and the returned code is turned back
                    ' into a character.
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                Case Else
                    e.KeyChar = Letras(e.KeyChar)
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub cmb_Metodo_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try
            ' Changing the method searches again only when there is text. An empty box would only
            ' list the whole launch.
            If Trim(Me.txt_Texto.Text) <> "" Then
                Pesquisar()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            Select Case Me.cmb_Campos.SelectedIndex
                Case 0
                    ' The installment field (index 0) disables the method combo, so installment
                    ' numbers are always matched exactly.
                    Me.cmb_Metodo.Enabled = False
                Case Else
                    Me.cmb_Metodo.Enabled = True
            End Select
            ' Clears the text so the old value is not applied to the new field. The focus call
            ' then fires GotFocus, which updates the status hint.
            Me.txt_Texto.Text = ""
            Me.txt_Texto.Focus()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Texto_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Texto.LostFocus
        Try
            SemFocus(Me.txt_Texto, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub frm_PesqFinanceiro_Baixa_Titulos_Baixa_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Alinha_Header()
    End Sub
    ''' <summary>
    ''' Steps run in order: icons, menu tips, saved form settings, caller name, then the combos
    ''' restored from the shared values.
    ''' </summary>
    Private Sub frm_PesqFinanceiro_Baixa_Titulos_Baixa_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Try
            Carrega_Imagens()
            Dicas_BarraMenu(Me, Nav_Bar)
            Carrega_Configuracoes_Formulario(Me)
            If Variaveis.frm_Chamou = "" Then
                Variaveis.frm_Chamou = Variaveis.frm_Nome
            End If
            ' Setting cmb_Campos first clears the text through its change handler. That is why the
            ' cmb_Metodo change on the next line finds empty text and does not run a search.
            Me.cmb_Campos.SelectedIndex = Variaveis.Codigo_Campo
            Me.cmb_Metodo.SelectedIndex = Convert.ToInt32(Variaveis.X_Metodo)
            ' Adds a title suffix that matches the origin prefix used by Pesquisar.
            Select Case Mid(frm_Financeiro_Baixa_Titulos_Baixa.lab_Origem.Text, 1, 2)
                Case "CR"
                    Me.Text = Me.Text & " do Contas a Receber"
                Case "CP"
                    Me.Text = Me.Text & " do Contas a Pagar"
                Case "TF"
                    Me.Text = Me.Text & " de Trasferências"
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Pesquisar_Click(sender As Object, e As System.EventArgs) Handles btn_Pesquisar.Click
        Try
            Pesquisar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Runs the same single-row selection as Enter or double-click on the grid.
    ''' </summary>
    Private Sub btn_MultiSelecao_Click(sender As Object, e As System.EventArgs) Handles btn_MultiSelecao.Click
        Try
            Selecionar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Sair_Click(sender As Object, e As System.EventArgs) Handles btn_Sair.Click
        Try
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' There is no Try here, since Selecionar already handles its own errors.
    ''' </summary>
    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        Selecionar()
    End Sub
    Private Sub dgv_Pesquisa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                Selecionar()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try
            Select Case Mid(frm_Financeiro_Baixa_Titulos_Baixa.lab_Origem.Text, 1, 2)
                Case "CR"
                Case "CP"
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
End Class

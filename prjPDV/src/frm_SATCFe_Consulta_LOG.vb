' Searches the rows of the view DBO.SEL_SAT_LOGS_RETORNO for the current company and branch, with
' an optional date range, and shows them in a grid with a navigation bar. Load sets up images and
' grid headers and puts the server login date in both date boxes. Each toolbar button only sends
' its function key through SendKeys, and the form's KeyDown handler runs the action for that key,
' so the keyboard and the mouse take one path. Carrega_Grid fills the form-level DataSet and binds
' it through one BindingSource shared by the grid and the navigator. The date boxes' Validating
' handlers keep the final date in step with the initial one.
Imports ADODB
Imports System.Data.OleDb

Public Class frm_SATCFe_Consulta_LOG

#Region "Variaveis do Formulario"

    Private TbPermissoes As Recordset = New Recordset

    ''' <summary>
    ''' These are reused across searches: each search clears this DataSet and refills the same named
    ''' table, so the BindingSource stays bound to one object.
    ''' </summary>
    Dim Ds_Pesquisa As DataSet = New DataSet
    Dim Bs_Pesquisa As BindingSource = New BindingSource
    ''' <summary>
    ''' A new adapter is created on every search and kept here.
    ''' </summary>
    Dim Dt_Adapter As OleDbDataAdapter
    ''' <summary>
    ''' Set to False before a search runs and to True once the fill and binding have finished, even
    ''' when no rows come back.
    ''' </summary>
    Dim X_Pesquisou As Boolean = False

#End Region

#Region "Botoes de Navegacao"

    ''' <summary>
    ''' The icons are picked by position in the main form's shared image list, so these indexes
    ''' depend on that list's order. A bad index raises an error, which goes to Trata_Erros, and the
    ''' icons after it are left unset.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            Me.nav_Bar.ImageList = frm_Principal.img_Menus

            Me.btn_Pesquisar.Image = frm_Principal.img_Menus.Images.Item(3)
            Me.btn_Imprimir.Image = frm_Principal.img_Menus.Images.Item(4)
            Me.btn_Ajuda.Image = frm_Principal.img_Menus.Images.Item(7)
            Me.btn_Informacao.Image = frm_Principal.img_Menus.Images.Item(8)
            Me.btn_Sair.Image = frm_Principal.img_Menus.Images.Item(9)
            Me.btn_Executar.Image = frm_Principal.img_Menus.Images.Item(20)
            Me.btn_Todos.Image = frm_Principal.img_Menus.Images.Item(58)
            Me.btn_Nenhum.Image = frm_Principal.img_Menus.Images.Item(17)

        Catch ex As Exception
            ' Each handler in this form reports errors the same way: the message plus the running
            ' method's name, passed to Trata_Erros with the form name.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Subs e Funcoes Diversas"

    Private Sub Relatorio()
    End Sub

    ''' <summary>
    ''' Builds the SQL text, fills the DataSet and binds it to the grid and the navigator. Company
    ''' and branch always filter the rows. The date range is added only when the final date box
    ''' holds a valid date.
    ''' </summary>
    Private Sub Carrega_Grid()
        Try

            Dim X_Condicao As String = ""
            Dim X_Select As String = ""

            ' Codigo_Empresa and Codigo_Filial are joined into the SQL as text, so every search
            ' stays inside the logged-in company and branch.
            X_Condicao = " (CD_EMPRESA = " & CStr(Codigo_Empresa) & ") AND (CD_FILIAL = " & CStr(Codigo_Filial) & ") "

            ' Only the final date is tested here, but the next step also converts the initial date
            ' with CDate. If the initial date is not a date, that step throws and the error goes
            ' to Trata_Erros before any query runs. For a single day D (initial equal to final),
            ' the filter keeps rows from D at midnight up to, but not including, D+1 at midnight.
            If IsDate(txt_DtFinal.Text) = True Then

                ' The filter sends dates without a time and stops before the day after the final
                ' date, so the final day is covered whole.
                ' CDate reads the text with the machine's culture, and Format writes it back as
                ' yyyy-MM-dd. The time part is dropped.
                X_Condicao = X_Condicao & " AND (DT_CADASTRO >= CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND DT_CADASTRO < CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text).AddDays(1), "yyyy-MM-dd") & "', 102))"
            End If

            ' Ordering by CD_ID gives a stable row order for the grid and the navigator.
            X_Select = "SELECT * FROM DBO.SEL_SAT_LOGS_RETORNO WHERE (" & X_Condicao & ") ORDER BY CD_ID"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."
            ' DoEvents lets the status label repaint before Fill blocks the UI thread.
            Application.DoEvents()

            Loading_Inicia()

            X_Pesquisou = False

            ' Clear removes the rows of the previous search. The table and its columns stay, so
            ' the DataMember set below still matches after the refill.
            Ds_Pesquisa.Clear()
            ' The adapter is given only a connection string, so it opens and closes its own
            ' connection inside Fill.
            Dt_Adapter = New OleDbDataAdapter(X_Select, CnBanco.ConnectionString)
            Dt_Adapter.Fill(Ds_Pesquisa, "DBO.SEL_SAT_LOGS_RETORNO")

            Bs_Pesquisa.DataSource = Ds_Pesquisa
            ' The BindingSource is pointed at the named table, so the grid and the navigator move
            ' together over the same rows.
            Bs_Pesquisa.DataMember = Ds_Pesquisa.Tables("DBO.SEL_SAT_LOGS_RETORNO").TableName

            Me.nav_Bar.BindingSource = Bs_Pesquisa
            Me.dgv_Pesquisa.DataSource = Bs_Pesquisa

            ' An empty result only shows a message; the bindings above stay in place, with no
            ' rows.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & Chr(13) & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If

            X_Pesquisou = True

            Loading_Fim()

            ' Puts the current position on the first row, so the navigator and the grid start at
            ' the top after each search.
            Bs_Pesquisa.MoveFirst()

            X_Condicao = String.Empty
            X_Select = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The grid must already have columns with these names, because they are looked up by name
    ''' here. This runs from Load, before any data is bound. Turning off AutoGenerateColumns here,
    ''' before the first search, means binding adds no extra columns from the view.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            Me.dgv_Pesquisa.Columns.Item("CD_ID").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgv_Pesquisa.Columns.Item("CD_FILIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgv_Pesquisa.Columns.Item("DT_CADASTRO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            Me.dgv_Pesquisa.Columns.Item("CD_MENSAGEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgv_Pesquisa.Columns.Item("DS_MENSAGEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft

            Me.dgv_Pesquisa.Columns.Item("CD_MENSAGEM_SEFAZ").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgv_Pesquisa.Columns.Item("DS_MENSAGEM_SEFAZ").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft

            Me.dgv_Pesquisa.AutoGenerateColumns = False

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Eventos do Formulario"

    ''' <summary>
    ''' Runs on every close, whether it comes from the exit key, the exit button or the window
    ''' itself.
    ''' </summary>
    Private Sub frm_SATCFe_Consulta_LOG_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            Libera_Form(Me)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_SATCFe_Consulta_LOG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try

            ' e.Shift = 0 means the action runs only when Shift is not held. Unlike the branches
            ' below, this one does not exit, so the later key checks are still tested after the
            ' search.
            If e.KeyCode = Cd_Pesquisar And e.Shift = 0 Then
                e.Handled = False
                Carrega_Grid()
            End If

            If e.KeyCode = Cd_InfoTab And e.Shift = 0 Then
                e.Handled = False
                Call Informacao_Tabelas(Me, "", "")
                Exit Sub
            End If

            If e.KeyCode = Cd_Imprimir And e.Shift = 0 Then
                e.Handled = False
                Call Relatorio()
                Exit Sub
            End If

            If e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False
                Me.Close()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_SATCFe_Consulta_LOG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Enter_Tab gets every key press at form level.
            Call Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Pesquisar.Click
        Try
            ' The key code is turned into its SendKeys name and sent, so KeyDown does the real
            ' work. The exit, print and info buttons below work the same way.
            Call SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Imprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Imprimir.Click
        Try
            Call SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Imprimir) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Ajuda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ajuda.Click
        Try
            ' Sends the Cd_Ajuda key; KeyDown has no branch for that code.
            Call SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Informacao.Click
        Try
            Call SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            Call SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_SATCFe_Consulta_LOG_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Call Dicas_BarraMenu(Me, nav_Bar)

            Call Carrega_Imagens()

            Call Carrega_Configuracoes_Formulario(Me)

            Call Cria_TxtFoco(Me)

            Call Alinha_Header()

            ' Both boxes start at the server login date, so a first search with no edits covers
            ' that one day.
            Me.txt_DtInicial.Text = Dt_Servidor_Login
            Me.txt_DtFinal.Text = Dt_Servidor_Login

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtFinal_GotFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.GotFocus
        Call ComFocus(Me.txt_DtFinal, "Data Final.", 0)
    End Sub

    Private Sub txt_DtFinal_LostFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.LostFocus
        Call SemFocus(Me.txt_DtFinal, 1)
    End Sub

    Private Sub txt_DtFinal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        ' The typed character is replaced by the character code that Numeros returns for it, so
        ' this handler decides what can be typed into the date box.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' A non-empty final date must pass Format_Data, or e.Cancel keeps focus in the box. A final
    ''' date earlier than the initial date only sets an error icon and does not cancel. An empty
    ''' final date is filled from the initial date.
    ''' </summary>
    Private Sub txt_DtFinal_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating
        Try

            If Trim(Me.txt_DtFinal.Text) <> "" Then

                If Not CBool(Format_Data(Me.txt_DtFinal, Me.txt_DtFinal.Text)) Then
                    e.Cancel = True
                    Exit Sub
                Else
                    ' This check runs only when the initial box holds a valid date, so an empty
                    ' initial date skips it.
                    If IsDate(Me.txt_DtInicial.Text) AndAlso CDate(Me.txt_DtFinal.Text) < CDate(Me.txt_DtInicial.Text) Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_DtFinal, "A Data Final deve ser Maior que a Data Inicial.")
                    Else
                        ' Both error icons are cleared here, because an earlier error may have
                        ' been set on either box.
                        Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_DtInicial, "")
                        Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_DtFinal, "")
                    End If

                End If
            Else
                If Not IsDate(Me.txt_DtFinal.Text) Then
                    Me.txt_DtFinal.Text = Me.txt_DtInicial.Text
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtInicial_GotFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.GotFocus
        Call ComFocus(Me.txt_DtInicial, "Data Inicial.", 0)
    End Sub

    Private Sub txt_DtInicial_LostFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.LostFocus
        Call SemFocus(Me.txt_DtInicial, 1)
    End Sub

    Private Sub txt_DtInicial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' A valid initial date overwrites the final date, so editing the start resets the range to one
    ''' day. Clearing the initial date also clears the final date. Both error icons are cleared
    ''' afterwards.
    ''' </summary>
    Private Sub txt_DtInicial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating
        Try
            If Trim(Me.txt_DtInicial.Text) <> "" Then

                If Not CBool(Format_Data(Me.txt_DtInicial, Me.txt_DtInicial.Text)) Then
                    e.Cancel = True
                    Exit Sub
                Else
                    ' This copy runs after Format_Data, which is passed the control itself.
                    Me.txt_DtFinal.Text = Me.txt_DtInicial.Text
                End If
            Else
                Me.txt_DtFinal.Text = ""
            End If

            Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_DtInicial, "")
            Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_DtFinal, "")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Todos_Click(sender As Object, e As EventArgs) Handles btn_Todos.Click
    End Sub

    Private Sub btn_Nenhum_Click(sender As Object, e As EventArgs) Handles btn_Nenhum.Click
    End Sub

    Private Sub dgv_Pesquisa_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_Pesquisa.CellContentClick
    End Sub

    Private Sub dgv_Pesquisa_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgv_Pesquisa.CellFormatting
    End Sub

    Private Sub btn_Executar_Click(sender As Object, e As EventArgs) Handles btn_Executar.Click
    End Sub

    Private Sub frm_SATCFe_Consulta_LOG_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        ' Maximizing happens in Shown, after Load has run.
        Me.WindowState = FormWindowState.Maximized

    End Sub

#End Region

End Class

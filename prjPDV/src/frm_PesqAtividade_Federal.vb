' Lets the user search federal activities by code or by description, show the matches in a grid,
' and hand the chosen row back to the form that opened the search. Form setup in Shown reads the
' shared values frm_Chamou, frm_Nome, Codigo_Campo and X_Metodo. The search text, the field combo
' and the method combo then feed Pesquisar, which builds a SQL filter and binds the result to both
' the grid and the navigation bar. Enter, double-click or the select button call Selecionar, which
' acts on frm_Chamou and closes the form. FormClosed then clears frm_Nome and frm_Chamou.
Imports prj_PDV.Funcoes
Imports prj_PDV.Variaveis
Imports prj_PDV.Procedures

Public Class frm_PesqAtividade_Federal

    '################################################################################################
    Private Sub Carrega_Imagens()
        Try
            ' The form borrows its icons from the main form's shared image list, so the item
            ' positions must match that list.
            Me.Nav_Bar.ImageList = frm_Principal.img_Menus
            Me.btn_Pesquisar.Image = frm_Principal.img_Menus.Images.Item(3)
            Me.btn_Ajuda.Image = frm_Principal.img_Menus.Images.Item(7)
            Me.btn_MultiSelecao.Image = frm_Principal.img_Menus.Images.Item(11)
            Me.btn_Sair.Image = frm_Principal.img_Menus.Images.Item(9)
        Catch ex As Exception
            ' Reports through Err.Description and a plain message box rather than Trata_Erros like
            ' the other handlers.
            MsgBox(Err.Description, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    '################################################################################################
    Private Sub Pesquisar()
        Try
            Dim _Nome_Tabela As String
            Dim _WHERE As String
            Dim _Mensagem As String
            Dim DataSet As New DataSet
            Dim BindingSource As New BindingSource

            ' Get_Texto_Pesquisa decides whether a search may go ahead; when it returns False
            ' nothing is queried and the grid keeps its previous contents.
            If Not Get_Texto_Pesquisa(Me.txt_Texto, False) Then
                Exit Sub
            End If

            ' The base condition is always present, so each extra criterion can simply be appended
            ' with AND.
            _WHERE = "(CD_ATIVIDADE_FEDERAL > 0)"

            If Trim(txt_Texto.Text) <> "" Then
                Select Case Me.cmb_Campos.SelectedIndex
                    Case 0
                        _WHERE = _WHERE & _
                                 " AND (CD_ATIVIDADE_FEDERAL =" & CLng(Val(txt_Texto.Text)) & ")"
                    Case 1
                        ' Method index 0 matches descriptions that start with the text; any other
                        ' index matches the text anywhere. Single quotes are doubled so "D'AGUA"
                        ' is sent as 'D''AGUA%'.
                        If Me.cmb_Metodo.SelectedIndex = 0 Then
                            _WHERE = _WHERE & _
                                     " AND (DS_ATIVIDADE_FEDERAL Like '" & Replace(txt_Texto.Text, "'", "''") & "%')"
                        Else
                            _WHERE = _WHERE & _
                                     " AND (DS_ATIVIDADE_FEDERAL Like '%" & Replace(txt_Texto.Text, "'", "''") & "%')"
                        End If
                End Select
            End If
            ' This step depends only on the method combo, not on the selected field, and the
            ' clause returned by Monta_Filtro_Like replaces the one built above.
            If Me.cmb_Metodo.SelectedIndex = 1 Then
                _WHERE = Monta_Filtro_Like(_WHERE, Me.txt_Texto)
            End If
            ' The same name is passed to Set_Data_Pesquisa and then used to pick the filled table
            ' out of the DataSet, so both uses must agree.
            _Nome_Tabela = "SEL_ATIVIDADE_FEDERAL"
            _Mensagem = "SELECT CD_ATIVIDADE_FEDERAL, DS_ATIVIDADE_FEDERAL" & _
                        " FROM DBO.SEL_ATIVIDADE_FEDERAL" & _
                        " WHERE (" & _WHERE & ")" & _
                        " ORDER BY CD_ATIVIDADE_FEDERAL"


            Me.sta_Info.Text = "Aguarde... Pesquisando Dados."

            Call Loading_Inicia()

            ' Set_Data_Pesquisa fills DataSet under _Nome_Tabela from the SELECT text.
            Set_Data_Pesquisa(_Mensagem, DataSet, _Nome_Tabela, 0)

            ' One BindingSource drives both the navigation bar and the grid, so moving through
            ' records in either keeps them on the same row.
            BindingSource.DataSource = DataSet
            BindingSource.DataMember = DataSet.Tables(_Nome_Tabela).TableName

            Me.Nav_Bar.BindingSource = BindingSource
            Me.dgv_Pesquisa.DataSource = BindingSource

            ' An empty result leaves focus in the search box so the user can change the criteria;
            ' otherwise focus moves to the grid, where Enter selects.
            If Me.dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & Chr(13) & _
                       "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                Me.dgv_Pesquisa.Focus()
            End If

            Call Loading_Fim()

            _Mensagem = String.Empty
            _Nome_Tabela = String.Empty
            Me.sta_Info.Text = "Pronto."

        Catch ex As Exception
            ' Only the status text is reset here; the error is passed to Trata_Erros together with
            ' the method name.
            Me.sta_Info.Text = "Pronto."
            Trata_Erros(ex.Message & _
                        vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                        Me.Name, Nothing)
        End Try
    End Sub

    '################################################################################################
    Private Sub Multi_Selecao()
        Try
            ' With no rows there is nothing to select, and the form stays open.
            If Me.dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            Me.sta_Info.Text = "Aguarde... Selecionando Dados."

            Select Case frm_Chamou
                Case ""
            End Select

            Me.Close()

        Catch ex As Exception
            Trata_Erros(ex.Message & _
                        vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                        Me.Name, Nothing)
        End Try
    End Sub

    '################################################################################################
    Private Sub Selecionar()
        Try
            If Me.dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            Me.sta_Info.Text = "Aguarde... Selecionando Dados."

            ' The value in frm_Chamou decides where the chosen row goes. A caller not listed here
            ' still closes the form without receiving anything.
            Select Case frm_Chamou
                Case "frm_Atividade_Federal"
                    ' The code is read from the first cell of the current row and left in the
                    ' shared Codigo_Pesquisado for the calling form to pick up.
                    Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells.Item(0).Value()

                Case "frm_Clientes"
                    ' The columns are read by name, so the grid must keep columns called
                    ' CD_ATIVIDADE_FEDERAL and DS_ATIVIDADE_FEDERAL.
                    frm_Clientes.txt_Atividade.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_ATIVIDADE_FEDERAL").Value()
                    frm_Clientes.lbl_Atividade.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_ATIVIDADE_FEDERAL").Value()
                    ' Provider_Erro is called with an empty message on the client's activity box
                    ' now that it holds a value from the search.
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Clientes.txt_Atividade, "")
                    ' A Tab keystroke is sent through SendKeys before this form closes.
                    SendKeys.Send("{TAB}")

                Case Else
            End Select

            Me.Close()

        Catch ex As Exception
            Trata_Erros(ex.Message & _
                        vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                        Me.Name, Nothing)
        End Try
    End Sub

    '################################################################################################
    Private Sub txt_Texto_GotFocus(sender As Object, e As EventArgs) Handles txt_Texto.GotFocus
        Try

            ' ComFocus is applied to the search box before the status hint is chosen.
            ComFocus(Me.txt_Texto, "", 0)

            ' The status hint follows the field being searched: index 0 is the code and index 1 is
            ' the description.
            Select Case Me.cmb_Campos.SelectedIndex
                Case 0
                    Me.st_Pesquisa.Text = "Código da Atividade."
                Case 1
                    Me.st_Pesquisa.Text = "Nome da Atividade."
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & _
                        vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                        Me.Name, Nothing)
        End Try
    End Sub

    '################################################################################################
    Private Sub frm_PesqAtividade_Federal_FormClosed(sender As Object, e As FormClosedEventArgs) _
    Handles Me.FormClosed
        Try
            '  ===  Desaloca Variaveis da Memoria
            frm_Nome = String.Empty
            ' Both shared names are cleared so the next search form does not inherit this caller.
            ' Shown relies on frm_Chamou being empty to fall back to frm_Nome.
            frm_Chamou = String.Empty

        Catch ex As Exception
            Trata_Erros(ex.Message & _
                        vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                        Me.Name, Nothing)
        End Try
    End Sub

    '################################################################################################
    Private Sub frm_PesqAtividade_Federal_KeyPress(sender As Object, e As KeyPressEventArgs) _
    Handles Me.KeyPress
        Try
            Select Case Asc(e.KeyChar)
                ' Marking Enter as handled stops the keystroke from being processed further at
                ' form level; search and selection are triggered from the KeyDown handlers
                ' instead.
                Case 13 ' 'Enter'
                    e.Handled = True
                Case 27 ' 'Esc'
                    Me.Close()
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & _
                        vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                        Me.Name, Nothing)
        End Try
    End Sub

    '################################################################################################
    Private Sub txt_Texto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            ' Enter in the search box runs the search. The form's KeyPress handler separately
            ' marks the same key as handled.
            If e.KeyCode = Keys.Enter Then
                Call Pesquisar()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & _
                        vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                        Me.Name, Nothing)
        End Try
    End Sub

    '################################################################################################
    Private Sub txt_Texto_KeyPress(sender As Object, e As KeyPressEventArgs) _
    Handles txt_Texto.KeyPress
        Try
            ' Each typed character is passed through a filter for the current field. Numeros works
            ' on the character code and Letras on the character itself.
            Select Case Me.cmb_Campos.SelectedIndex
                Case 0
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                Case 1
                    e.KeyChar = Letras(e.KeyChar)
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & _
                        vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                        Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Metodo_SelectedIndexChanged(sender As Object, e As EventArgs) _
    Handles cmb_Metodo.SelectedIndexChanged
        Try
            ' A change of method re-runs the search only when there is already text, so an empty
            ' box never triggers a query.
            If Trim(Me.txt_Texto.Text) <> "" Then
                Call Pesquisar()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & _
                        vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                        Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As EventArgs) _
    Handles cmb_Campos.SelectedIndexChanged
        Try
            Select Case Me.cmb_Campos.SelectedIndex
                Case 0
                    ' The method combo only matters for description searches, so it is disabled
                    ' while searching by code.
                    Me.cmb_Metodo.Enabled = False
                Case Else
                    Me.cmb_Metodo.Enabled = True
            End Select

            ' Clearing the text here means text typed for one field is never reused for the other.
            Me.txt_Texto.Text = ""
            Me.txt_Texto.Focus()

        Catch ex As Exception
            Trata_Erros(ex.Message & _
                        vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                        Me.Name, Nothing)
        End Try
    End Sub

    '################################################################################################
    Private Sub txt_Texto_LostFocus(sender As Object, e As EventArgs) Handles txt_Texto.LostFocus
        Try
            ' SemFocus is applied when the search box loses focus.
            SemFocus(Me.txt_Texto, 1)

        Catch ex As Exception
            Trata_Erros(ex.Message & _
                        vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                        Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqAtividade_Federal_Shown(sender As Object, e As EventArgs) _
    Handles Me.Shown
        Try
            ' ===  Carrega Imagens Menus
            Call Carrega_Imagens()

            ' ===  Informa Funcionalidade dos Botoes
            Dicas_BarraMenu(Me, Me.Nav_Bar)

            ' ===  Carrega Configurações
            Carrega_Configuracoes_Formulario(Me)

            ' ===  Verifica se Foi Utilizada Tecla de Atalho para Chamar Pesquisa
            If frm_Chamou = "" Then
                ' An empty caller name means the form was not opened through a caller that set
                ' frm_Chamou, so the current form name is used instead.
                frm_Chamou = frm_Nome
            End If

            ' Setting SelectedIndex raises cmb_Campos_SelectedIndexChanged, which clears the text
            ' and focuses it. For example, with Codigo_Campo = 1 and X_Metodo = 1, the field
            ' handler enables the method combo and empties the box, so the following method change
            ' finds no text and runs no search.
            Me.cmb_Campos.SelectedIndex = Codigo_Campo
            ' X_Metodo is converted with CInt before it becomes the method index.
            Me.cmb_Metodo.SelectedIndex = CInt(X_Metodo)

        Catch ex As Exception
            Trata_Erros(ex.Message & _
                        vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                        Me.Name, Nothing)
        End Try
    End Sub

    '################################################################################################
    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            Pesquisar()

        Catch ex As Exception
            Trata_Erros(ex.Message & _
                        vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                        Me.Name, Nothing)
        End Try
    End Sub

    '################################################################################################
    Private Sub btn_MultiSelecao_Click(sender As Object, e As EventArgs) Handles btn_MultiSelecao.Click
        Try
            ' The selection button calls Selecionar and returns the current row to the caller.
            Selecionar()

        Catch ex As Exception
            Trata_Erros(ex.Message & _
                        vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                        Me.Name, Nothing)
        End Try
    End Sub

    '################################################################################################
    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            Me.Close()

        Catch ex As Exception
            Trata_Erros(ex.Message & _
                        vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                        Me.Name, Nothing)
        End Try
    End Sub

    '################################################################################################
    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        ' Unlike the other handlers, this one has no Try block of its own; errors are handled
        ' inside Selecionar.
        Call Selecionar()
    End Sub

    '###########################################################################################
    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            ' Key code 13 is Enter, so Enter in the grid picks the current row.
            If e.KeyCode = 13 Then
                Call Selecionar()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & _
                        vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                        Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Alinha_Header()
        Try
            ' Column 0 must already exist when the form loads, which is why this runs in Load
            ' before any search.
            Me.dgv_Pesquisa.Columns.Item(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            ' With automatic columns switched off, binding in Pesquisar fills only the columns
            ' already defined on the grid and adds none from the query.
            Me.dgv_Pesquisa.AutoGenerateColumns = False

        Catch ex As Exception
            Trata_Erros(ex.Message & _
                        vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                        Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqAtividade_Federal_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Runs in Load, ahead of the Shown handler that restores the last field and method.
        Call Alinha_Header()
    End Sub
End Class

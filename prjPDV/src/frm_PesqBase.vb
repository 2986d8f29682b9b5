''' <summary>
''' What the search windows of this part share: the text box, the grid and the Pesquisar,
''' Selecionar and Sair buttons, with their keys. Each window lists its own rows (Pesquisar) and
''' hands the chosen one back to the form named in frm_Chamou (Selecionar).
''' </summary>
Partial Public MustInherit Class frm_PesqBase

    ''' <summary>
    ''' Each subclass builds its WHERE clause from txt_Texto and passes it to Listar. It runs when
    ''' the window is shown, on Enter in txt_Texto and on the Pesquisar button.
    ''' </summary>
    Protected MustOverride Sub Pesquisar()

    ''' <summary>
    ''' This runs on Enter or double-click in the grid and on the Selecionar button. The subclasses
    ''' check CurrentRow, copy the row's cells to the form named in frm_Chamou, then close.
    ''' </summary>
    Protected MustOverride Sub Selecionar()

    ''' <summary>Fills the grid with the rows of Sql (kept in the DataSet as Tabela) and focuses it, or says there are none.</summary>
    Protected Sub Listar(ByVal Sql As String, ByVal Tabela As String)
        ' A new DataSet and BindingSource are made on every call, so each search replaces the
        ' grid's rows instead of adding to them.
        Dim Ds_Pesquisa As New DataSet
        Dim Bs_Pesquisa As New BindingSource
        Loading_Inicia()
        ' Listar has no Try of its own, so an exception from the query reaches the Catch in the
        ' subclass's Pesquisar and the lines below it are skipped.
        Set_Data_Pesquisa(Sql, Ds_Pesquisa, Tabela, 0L)
        Bs_Pesquisa.DataSource = Ds_Pesquisa
        ' DataMember must be the same Tabela name given to Set_Data_Pesquisa, or the grid has no
        ' table to bind to.
        Bs_Pesquisa.DataMember = Tabela
        dgv_Pesquisa.DataSource = Bs_Pesquisa
        Loading_Fim()

        ' When nothing is found, focus returns to the text box so the criteria can be changed and
        ' Enter pressed again.
        If dgv_Pesquisa.RowCount = 0 Then
            MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", vbInformation + vbOKOnly, My.Application.Info.Title)
            txt_Texto.Focus()
        Else
            dgv_Pesquisa.Focus()
        End If
    End Sub

    Private Sub frm_PesqBase_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            ' frm_Chamou chooses the branch that Selecionar takes. When the caller left it empty,
            ' frm_Nome is used.
            If frm_Chamou = "" Then frm_Chamou = frm_Nome
            Pesquisar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqBase_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Both names are cleared on every close, by Escape, Sair or selection, so the next
            ' search window does not inherit this caller.
            frm_Nome = String.Empty
            frm_Chamou = String.Empty
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqBase_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then Pesquisar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                ' Marking Enter handled stops the grid from moving to the next row first, so
                ' Selecionar reads the row the user was on.
                e.Handled = True
                Selecionar()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        Try
            Selecionar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            Pesquisar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Selecionar_Click(sender As Object, e As EventArgs) Handles btn_Selecionar.Click
        Try
            Selecionar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            ' Close goes through FormClosed, which clears frm_Nome and frm_Chamou.
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

''' <summary>
''' Search of the accounting tables.
''' Written from its callers (frm_Notas_Faturamento, frm_Outras_Notas): it lists TBL_CONTABIL_TABELA_CONTABIL by code or
''' description and hands the chosen row back to the form named in frm_Chamou.
''' </summary>
Public Class frm_PesqTabela_Contabil

    Private Sub Pesquisar()
        Try
            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            Dim Ds_Pesquisa As New DataSet
            Dim Bs_Pesquisa As New BindingSource
            Dim _Sql As String = "(1 = 1)"

            If Trim(txt_Texto.Text) <> "" Then
                If IsNumeric(txt_Texto.Text) Then
                    _Sql = _Sql & " AND (CD_TABELA_CONTABIL = " & CLng(Val(txt_Texto.Text)) & ")"
                Else
                    _Sql = _Sql & " AND (DS_TABELA_CONTABIL LIKE '%" & Replace(txt_Texto.Text, "'", "''") & "%')"
                End If
            End If

            Loading_Inicia()
            Set_Data_Pesquisa("SELECT CD_TABELA_CONTABIL, DS_TABELA_CONTABIL FROM DBO.TBL_CONTABIL_TABELA_CONTABIL WHERE " & _Sql & " ORDER BY DS_TABELA_CONTABIL", Ds_Pesquisa, "TBL_CONTABIL_TABELA_CONTABIL", 0L)
            Bs_Pesquisa.DataSource = Ds_Pesquisa
            Bs_Pesquisa.DataMember = "TBL_CONTABIL_TABELA_CONTABIL"
            dgv_Pesquisa.DataSource = Bs_Pesquisa
            Loading_Fim()

            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", vbInformation + vbOKOnly, My.Application.Info.Title)
                txt_Texto.Focus()
            Else
                dgv_Pesquisa.Focus()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Selecionar()
        Try
            If dgv_Pesquisa.CurrentRow Is Nothing Then Exit Sub

            Select Case frm_Chamou
                Case "frm_Outras_Notas_Tabela_Contabil"
                    frm_Outras_Notas.txt_TabelaContabil.Text = dgv_Pesquisa.CurrentRow.Cells("CD_TABELA_CONTABIL").Value & ""
                    frm_Outras_Notas.lbl_TabelaContabil.Text = dgv_Pesquisa.CurrentRow.Cells("DS_TABELA_CONTABIL").Value & ""
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Outras_Notas.txt_TabelaContabil, "")
                    SendKeys.Send("{TAB}")
                Case "frm_Notas_Faturamento_Tabela_Contabil"
                    frm_Notas_Faturamento.txt_TabelaContabil.Text = dgv_Pesquisa.CurrentRow.Cells("CD_TABELA_CONTABIL").Value & ""
                    frm_Notas_Faturamento.lbl_TabelaContabil.Text = dgv_Pesquisa.CurrentRow.Cells("DS_TABELA_CONTABIL").Value & ""
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento.txt_TabelaContabil, "")
                    SendKeys.Send("{TAB}")
            End Select

            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqTabela_Contabil_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            If frm_Chamou = "" Then frm_Chamou = frm_Nome
            Pesquisar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqTabela_Contabil_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            frm_Nome = String.Empty
            frm_Chamou = String.Empty
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqTabela_Contabil_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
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
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

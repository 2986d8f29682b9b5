''' <summary>
''' Search of the contacts of the client typed in the calling form.
''' Written from its callers (frm_Orcamentos, frm_Ordem_Servico): it lists TBL_ENTIDADES_CONTATOS by code or
''' description and hands the chosen row back to the form named in frm_Chamou.
''' </summary>
Public Class frm_Pesq_Contatos

    Private Sub Pesquisar()
        Try
            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            Dim Ds_Pesquisa As New DataSet
            Dim Bs_Pesquisa As New BindingSource
            Dim _Sql As String = "(1 = 1)"
            Select Case frm_Chamou
                Case "frm_Orcamentos" : _Sql = _Sql & " AND (CD_ENTIDADE = " & CLng(Val(frm_Orcamentos.txt_Cliente.Text)) & ")"
                Case "frm_Ordem_Servico" : _Sql = _Sql & " AND (CD_ENTIDADE = " & CLng(Val(frm_Ordem_Servico.txt_Cliente.Text)) & ")"
            End Select

            If Trim(txt_Texto.Text) <> "" Then
                If IsNumeric(txt_Texto.Text) Then
                    _Sql = _Sql & " AND (CD_CONTATO = " & CLng(Val(txt_Texto.Text)) & ")"
                Else
                    _Sql = _Sql & " AND (DS_CONTATO LIKE '%" & Replace(txt_Texto.Text, "'", "''") & "%')"
                End If
            End If

            Loading_Inicia()
            Set_Data_Pesquisa("SELECT CD_CONTATO, DS_CONTATO, CD_ENTIDADE FROM DBO.TBL_ENTIDADES_CONTATOS WHERE " & _Sql & " ORDER BY DS_CONTATO", Ds_Pesquisa, "TBL_ENTIDADES_CONTATOS", 0L)
            Bs_Pesquisa.DataSource = Ds_Pesquisa
            Bs_Pesquisa.DataMember = "TBL_ENTIDADES_CONTATOS"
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
                Case "frm_Orcamentos"
                    frm_Orcamentos.txt_Contato.Text = dgv_Pesquisa.CurrentRow.Cells("CD_CONTATO").Value & ""
                    frm_Orcamentos.lbl_Contato.Text = dgv_Pesquisa.CurrentRow.Cells("DS_CONTATO").Value & ""
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos.txt_Contato, "")
                    SendKeys.Send("{TAB}")
                Case "frm_Ordem_Servico"
                    frm_Ordem_Servico.txt_Contato.Text = dgv_Pesquisa.CurrentRow.Cells("CD_CONTATO").Value & ""
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico.txt_Contato, "")
                    SendKeys.Send("{TAB}")
            End Select

            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Pesq_Contatos_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            If frm_Chamou = "" Then frm_Chamou = frm_Nome
            Pesquisar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Pesq_Contatos_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            frm_Nome = String.Empty
            frm_Chamou = String.Empty
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Pesq_Contatos_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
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

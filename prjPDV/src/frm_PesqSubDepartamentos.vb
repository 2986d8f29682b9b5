''' <summary>
''' Search of the sub-departments.
''' Written from its callers (frm_Orcamentos_Itens, frm_Ordem_Servico_Produtos, frm_Ordem_Servico_Servicos): it lists SEL_SUBDEPARTAMENTOS by code or
''' description and hands the chosen row back to the form its caller names in frm_Nome (its name and
''' "_SubDepartamento"; frm_Chamou stays the caller's own).
''' </summary>
Public Class frm_PesqSubDepartamentos

    Private Sub Pesquisar()
        Try
            Dim Ds_Pesquisa As New DataSet
            Dim Bs_Pesquisa As New BindingSource
            Dim _Sql As String = "(1 = 1)"

            If Trim(txt_Texto.Text) <> "" Then
                If IsNumeric(txt_Texto.Text) Then
                    _Sql = _Sql & " AND (CD_SUBDEPARTAMENTO = " & CLng(Val(txt_Texto.Text)) & ")"
                Else
                    _Sql = _Sql & " AND (DS_SUBDEPARTAMENTO LIKE '%" & Replace(txt_Texto.Text, "'", "''") & "%')"
                End If
            End If

            Loading_Inicia()
            Set_Data_Pesquisa("SELECT CD_SUBDEPARTAMENTO, DS_SUBDEPARTAMENTO, CD_DEPARTAMENTO, DS_DEPARTAMENTO FROM DBO.SEL_SUBDEPARTAMENTOS WHERE " & _Sql & " ORDER BY DS_SUBDEPARTAMENTO", Ds_Pesquisa, "SEL_SUBDEPARTAMENTOS", 0L)
            Bs_Pesquisa.DataSource = Ds_Pesquisa
            Bs_Pesquisa.DataMember = "SEL_SUBDEPARTAMENTOS"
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

            Select Case frm_Nome
                Case "frm_Orcamentos_Itens_SubDepartamento"
                    frm_Orcamentos_Itens.txt_SubDepartamento.Text = dgv_Pesquisa.CurrentRow.Cells("CD_SUBDEPARTAMENTO").Value & ""
                    frm_Orcamentos_Itens.lbl_SubDepartamento.Text = dgv_Pesquisa.CurrentRow.Cells("DS_SUBDEPARTAMENTO").Value & ""
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos_Itens.txt_SubDepartamento, "")
                    SendKeys.Send("{TAB}")
                Case "frm_Ordem_Servico_Produtos_SubDepartamento"
                    frm_Ordem_Servico_Produtos.txt_SubDepartamento.Text = dgv_Pesquisa.CurrentRow.Cells("CD_SUBDEPARTAMENTO").Value & ""
                    frm_Ordem_Servico_Produtos.lbl_SubDepartamento.Text = dgv_Pesquisa.CurrentRow.Cells("DS_SUBDEPARTAMENTO").Value & ""
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico_Produtos.txt_SubDepartamento, "")
                    SendKeys.Send("{TAB}")
                Case "frm_Ordem_Servico_Servicos_SubDepartamento"
                    frm_Ordem_Servico_Servicos.txt_SubDepartamento.Text = dgv_Pesquisa.CurrentRow.Cells("CD_SUBDEPARTAMENTO").Value & ""
                    frm_Ordem_Servico_Servicos.lbl_SubDepartamento.Text = dgv_Pesquisa.CurrentRow.Cells("DS_SUBDEPARTAMENTO").Value & ""
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico_Servicos.txt_SubDepartamento, "")
                    SendKeys.Send("{TAB}")
            End Select

            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqSubDepartamentos_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Pesquisar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqSubDepartamentos_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            frm_Nome = String.Empty
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqSubDepartamentos_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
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

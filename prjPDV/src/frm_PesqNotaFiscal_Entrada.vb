''' <summary>
''' Search of the entry invoices of the current company and branch, for a return.
''' Several rows may be chosen: their codes go to frm_Outras_Notas.Tag joined by "#", the
''' first one to ed_Lancamento_Faturamento.. Written from its caller,
''' frm_Outras_Notas.Importacao_Dados_Automaticos.
''' </summary>
Public Class frm_PesqNotaFiscal_Entrada

    Private Sub Pesquisar()
        Try
            Dim _Sql As String = ""
            If Trim(txt_Texto.Text) <> "" Then
                _Sql = " AND ((CD_CODIGO = " & CLng(Val(txt_Texto.Text)) & ") OR (NR_DOCUMENTO = " & CLng(Val(txt_Texto.Text)) & "))"
            End If

            Dim Ds_Pesquisa As New DataSet
            Loading_Inicia()
            Set_Data_Pesquisa("SELECT * FROM (SELECT 'NFE' AS DS_ORIGEM, CD_ENTRADA AS CD_CODIGO, NR_DOCUMENTO, DT_EMISSAO, DT_ENTRADA, CD_FORNECEDOR, VL_TOTAL FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA " &
                              "WHERE (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Codigo_Filial & ")) N WHERE (1 = 1)" & _Sql & " ORDER BY CD_CODIGO DESC", Ds_Pesquisa, "NOTAS", 0L)
            dgv_Pesquisa.DataSource = Ds_Pesquisa.Tables("NOTAS")
            Loading_Fim()

            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", vbInformation + vbOKOnly, My.Application.Info.Title)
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

            Dim Codigos As New List(Of String)
            Dim Origens As New List(Of String)
            For Each Linha As DataGridViewRow In dgv_Pesquisa.SelectedRows
                Codigos.Insert(0, Linha.Cells("CD_CODIGO").Value & "")
                Origens.Insert(0, Linha.Cells("DS_ORIGEM").Value & "")
            Next

            Select Case frm_Nome
                Case "frm_Outras_Notas_Importar_Dados_Automaticos"
                    frm_Outras_Notas.Tag = String.Join("#", Codigos)
                    frm_Outras_Notas.ed_Lancamento_Faturamento.Text = Codigos(0)
            End Select

            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqNotaFiscal_Entrada_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        dgv_Pesquisa.MultiSelect = True
        Pesquisar()
    End Sub

    Private Sub frm_PesqNotaFiscal_Entrada_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub txt_Texto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Texto.KeyDown
        If e.KeyCode = Keys.Enter Then Pesquisar()
    End Sub

    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        Selecionar()
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Pesquisar()
    End Sub

    Private Sub btn_Selecionar_Click(sender As Object, e As EventArgs) Handles btn_Selecionar.Click
        Selecionar()
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Me.Close()
    End Sub

End Class

' The library's own copy of this settings screen, which the point-of-sale program (prjPDV) holds too:
' the library's toolbars open it (Procedures), and its cases for the program's screens are left out.
Imports System.Data.OleDb

Public Class frm_Configuracao_Campos
    Dim Ds_Faturamento As New DataSet
    Dim Bs_Faturamento As New BindingSource
    Dim Dt_Adapter_Faturamento As OleDbDataAdapter

    Private Sub Carrega_Imagens()
        Try
            Me.nav_Bar_Faturamento.ImageList = img_Menus
            Me.bar_Menu.ImageList = img_Menus

            ' These are fixed positions in img_Menus. Reordering that list changes
            ' the icons, and a missing index ends in Trata_Erros.
            btn_Pesquisar.Image = img_Menus.Images(3)
            btn_Imprimir.Image = img_Menus.Images(4)
            btn_Salvar.Image = img_Menus.Images(5)
            btn_Cancelar.Image = img_Menus.Images(6)
            btn_Ajuda.Image = img_Menus.Images(7)
            btn_Informacao.Image = img_Menus.Images(8)
            btn_Sair.Image = img_Menus.Images(9)

            btn_Todos.Image = img_Menus.Images(58)
            btn_Nenhum.Image = img_Menus.Images(17)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub Pesquisar()
        Try

            st_Pesquisa.Text = "Aguarde... Pesquisando Dados."
            Call Loading_Inicia()

            Dim Query As New System.Text.StringBuilder
            Query.AppendLine("SELECT * FROM DBO.TBL_CONFIGURACOES_CAMPOS ")
            Query.AppendLine("WHERE (DS_TIPO_CAMPO = 'Label' OR ")
            Query.AppendLine("       DS_TIPO_CAMPO = 'CheckBox' OR ")
            Query.AppendLine("       DS_TIPO_CAMPO = 'GroupBox' OR ")
            Query.AppendLine("       DS_TIPO_CAMPO = 'LinkLabel' AND ")
            Query.AppendLine("       DS_TIPO_CAMPO <> 'Button') ")
            Query.AppendLine("  AND (DS_CAMPO_NAME NOT LIKE('lbl_%'))")
            ' Quotes in the form name are doubled so that it stays inside the SQL literal.
            ' Codigo_Empresa goes in unquoted as a number.
            Query.AppendLine(String.Format("  AND DS_FORM_PESQUISA = '{0}'", Replace(frm_Nome, "'", "''")))
            Query.AppendLine(String.Format("  AND CD_EMPRESA = {0}", Codigo_Empresa))
            Query.AppendLine("ORDER BY NR_TABINDEX ASC")

            ' The rows are cleared first so that each search replaces the grid contents instead of
            ' adding to them.
            Ds_Faturamento.Clear()
            Call Set_Data_Pesquisa(Query.ToString, Ds_Faturamento, "TBL_CONFIGURACOES_CAMPOS", 0)

            Bs_Faturamento.DataSource = Ds_Faturamento
            ' The table name must match the one passed to Set_Data_Pesquisa, or Tables() returns
            ' Nothing and the binding fails.
            Bs_Faturamento.DataMember = Ds_Faturamento.Tables("TBL_CONFIGURACOES_CAMPOS").TableName

            Me.nav_Bar_Faturamento.BindingSource = Bs_Faturamento
            Me.dgv_Pesquisa.DataSource = Bs_Faturamento

            ' With AllowUserToAddRows off there is no new-row placeholder, so zero here means the
            ' query returned nothing.
            If Me.dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr & _
                       "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                Me.dgv_Pesquisa.Focus()
            End If

            Call Loading_Fim()

            Dim Totais As String = String.Empty

            st_Pesquisa.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub Alinha_Header()
        Try
            ' Para Alinhar o Header da Primera  Coluna
            dgv_Pesquisa.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            ' This is set here because Load calls this before Pesquisar binds the grid. With
            ' SELECT *, automatic columns would otherwise add a column for every table field
            ' beside the designer columns.
            dgv_Pesquisa.AutoGenerateColumns = False


        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Usuarios_Configuracao_Pesquisas_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' e.Shift = 0 means Shift is not held, so Shift with the same key does nothing here.
            If e.KeyCode = Cd_InfoTab And e.Shift = 0 Then
                e.Handled = False
                Call Informacao_Tabelas(Me, "TBL_CONFIGURACOES_CAMPOS", "")
                Exit Sub

            ElseIf e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False
                Me.Close()
                Exit Sub
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Usuarios_Configuracao_Pesquisas_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Keys.Return (13) and Keys.Escape (27) equal the character codes of Enter and Esc, so
            ' they can be compared with Asc.
            Select Case Asc(e.KeyChar)
                Case Keys.Return
                    Call Enter_Tab(Me, e)
                Case Keys.Escape
                    Me.Close()
            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Usuarios_Configuracao_Pesquisas_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Call Alinha_Header()
        Call Pesquisar()
    End Sub

    Private Sub frm_Usuarios_Configuracao_Pesquisas_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            Call Carrega_Imagens()
            Call Dicas_BarraMenu(Me, nav_Bar_Faturamento)
            Call Dicas_BarraMenu(Me, bar_Menu)

            Call Carrega_Configuracoes_Formulario(Me)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Salvar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Salvar.Click
        Try
            ' A checkbox toggled but not yet committed is not in HasChanges, so IsCurrentCellDirty
            ' is checked too; EndEdit then pushes that value into the row before it is read.
            If Me.dgv_Pesquisa.IsCurrentCellDirty Or _
            Me.Ds_Faturamento.HasChanges Then

                Me.dgv_Pesquisa.EndEdit()

                Dim Cb_Faturam As New OleDbCommandBuilder(Dt_Adapter_Faturamento)

                Dim Dt_Faturam_Temp As DataTable
                Dt_Faturam_Temp = Ds_Faturamento.Tables(0).GetChanges()

                Dim i As Integer = 0

                ' Every row is written, not only the changed ones. Each UPDATE matches on
                ' DS_TAG_CAMPO plus form and company, so every row with the same tag on that form
                ' and company gets the value. Convert.ToInt32 turns True into 1 and False into 0.
                For i = 0 To dgv_Pesquisa.RowCount - 1
                    With CnBanco
                        .Execute("UPDATE DBO.TBL_CONFIGURACOES_CAMPOS SET X_ENABLE = " & Convert.ToInt32(dgv_Pesquisa.Rows(i).Cells("X_ENABLE").Value) & " WHERE DS_TAG_CAMPO = '" & Replace(Convert.ToString(dgv_Pesquisa.Rows(i).Cells("DS_TAG_CAMPO").Value), "'", "''") & "' AND DS_FORM_PESQUISA = '" & Replace(frm_Nome, "'", "''") & "' AND CD_EMPRESA = " & Codigo_Empresa)
                    End With
                Next

            End If

            ' This runs whether or not anything changed, so Save with no edits still shows the
            ' message and closes the form.
            MsgBox("DADOS ATUALIZADOS COM SUCESSO!" & vbNewLine & _
                   "A JANELA DE PESQUISA ATUAL SERÁ FECHADA PARA ATUALIZAÇÃO DAS COLUNAS.", MsgBoxStyle.Information, My.Application.Info.Title)

            ' SendKeys only queues the Escape, so it is handled after this form closes, by the
            ' window that then has focus. The message above tells the user the search window will
            ' close.
            SendKeys.Send("{ESC}")
            Me.Close()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Pesquisar.Click
        Call Pesquisar()
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            ' Sends the key mapped to Cd_Sair, so the button exits the same way the keyboard does.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Todos_Click(sender As Object, e As EventArgs) Handles btn_Todos.Click
        Try
            Dim i As Integer = 0
            Dim Sprocedure As String = ""

            ' An empty grid skips the batch, so Execute never receives an empty string.
            If dgv_Pesquisa.RowCount > 0 Then
                For i = 0 To dgv_Pesquisa.RowCount - 1
                    If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

                    ' All updates are joined by line breaks and sent in one Execute call.
                    Sprocedure = Sprocedure & "UPDATE DBO.TBL_CONFIGURACOES_CAMPOS SET X_ENABLE = 1 WHERE DS_TAG_CAMPO = '" & Replace(Convert.ToString(dgv_Pesquisa.Rows(i).Cells("DS_TAG_CAMPO").Value), "'", "''") & "' AND DS_FORM_PESQUISA = '" & Replace(frm_Nome, "'", "''") & "' AND CD_EMPRESA = " & Codigo_Empresa & _
                        vbNewLine
                Next

                With CnBanco
                    .Execute(Sprocedure)
                End With

                ' Searching again reloads the saved values, and any toggles not yet saved in the
                ' grid are discarded.
                Call Pesquisar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Nenhum_Click(sender As Object, e As EventArgs) Handles btn_Nenhum.Click
        Try
            Dim i As Integer = 0
            Dim Sprocedure As String = ""

            If dgv_Pesquisa.RowCount > 0 Then
                For i = 0 To dgv_Pesquisa.RowCount - 1
                    If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

                    Sprocedure = Sprocedure & "UPDATE DBO.TBL_CONFIGURACOES_CAMPOS SET X_ENABLE = 0 WHERE DS_TAG_CAMPO = '" & Replace(Convert.ToString(dgv_Pesquisa.Rows(i).Cells("DS_TAG_CAMPO").Value), "'", "''") & "' AND DS_FORM_PESQUISA = '" & Replace(frm_Nome, "'", "''") & "' AND CD_EMPRESA = " & Codigo_Empresa & _
                        vbNewLine
                Next

                With CnBanco
                    .Execute(Sprocedure)
                End With

                Call Pesquisar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub Grid_Numeros(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

End Class

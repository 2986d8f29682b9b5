' The library's own copy of this settings screen, which the point-of-sale program (prjPDV) holds too:
' the library's toolbars open it (Procedures), and its cases for the program's screens are left out.
Public Class frm_Usuarios_Configuracao_Grid
  Dim Ds_Faturamento As New DataSet

  Dim Bs_Faturamento As New BindingSource
  Dim Dt_Adapter_Faturamento As OleDb.OleDbDataAdapter

  Private Sub Carrega_Imagens()
    Try
      nav_Bar_Faturamento.ImageList = img_Menus
      bar_Menu.ImageList = img_Menus

      ' Icons come from fixed positions in the shared list on frm_Principal. Reordering that list
      ' changes these buttons. An index out of range jumps to the Catch and leaves the remaining
      ' icons unset.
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
                     "Natureza do Evento: " & _
                     System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
    End Try
  End Sub

  Private Sub Pesquisar()
    Try
      Dim Sql As String = ""
      Dim Nome_Dgv As String = ""

      st_Pesquisa.Text = "Aguarde... Pesquisando Dados."

      Call Loading_Inicia()

      ' Variaveis.frm_Nome picks whose grid is configured. A calling form with no Case here leaves
      ' Nome_Dgv empty, so each new caller needs its own line.
      Select Case Variaveis.frm_Nome
      End Select

      ' Only rows for this grid, this calling form, application PDV and the current user are
      ' loaded. Replace doubles single quotes so a name containing an apostrophe stays inside its
      ' literal.
      Sql = "SELECT * FROM DBO.TBL_CONFIGURACOES_GRID WHERE DS_NOME_GRID = '" & Replace(Nome_Dgv, "'", "''") & "' AND DS_FORM_PESQUISA = '" & Replace(Variaveis.frm_Nome, "'", "''") & "' AND (DS_APLICACAO = 'PDV') AND CD_CODUSUARIO = " & Variaveis.Codigo_Usuario

      Ds_Faturamento.Clear()
      Dt_Adapter_Faturamento = New OleDb.OleDbDataAdapter(Sql, CnBanco.ConnectionString)
      Dt_Adapter_Faturamento.Fill(Ds_Faturamento, "TBL_CONFIGURACOES_GRID")

      Bs_Faturamento.DataSource = Ds_Faturamento
      Bs_Faturamento.DataMember = Ds_Faturamento.Tables("TBL_CONFIGURACOES_GRID").TableName

      nav_Bar_Faturamento.BindingSource = Bs_Faturamento
      dgv_Pesquisa.DataSource = Bs_Faturamento

      ' An empty result only shows a notice. The grid stays bound and Salvar can still be used.
      If dgv_Pesquisa.RowCount = 0 Then
        MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
      Else
        dgv_Pesquisa.Focus()
      End If

      Call Loading_Fim()

      Sql = String.Empty
      st_Pesquisa.Text = "Pronto."
    Catch ex As Exception
      Call Trata_Erros(ex.Message & vbNewLine & _
                       "Natureza do Evento: " & _
                       System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
    End Try
  End Sub

  Private Sub Alinha_Header()
    Try
      dgv_Pesquisa.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

      ' This must run before Pesquisar sets DataSource, so the grid shows only the four designer
      ' columns. Load calls it first for that reason.
      dgv_Pesquisa.AutoGenerateColumns = False

    Catch ex As Exception
      Call Trata_Erros(ex.Message & vbNewLine & _
                       "Natureza do Evento: " & _
                       System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
    End Try
  End Sub

  Private Sub frm_Usuarios_Configuracao_Grid_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    Try
      ' Shift must be up, so Shift plus the key does nothing here.
      If e.KeyCode = Cd_InfoTab And e.Shift = False Then
        e.Handled = False
        Call Informacao_Tabelas(Me, "TBL_CONFIGURACOES_GRID", "")
      ElseIf e.KeyCode = Cd_Sair And e.Shift = False Then
        e.Handled = False
        Me.Close()
      End If
    Catch ex As Exception
      Call Trata_Erros(ex.Message & vbNewLine & _
                       "Natureza do Evento: " & _
                       System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
    End Try
  End Sub

  Private Sub frm_Usuarios_Configuracao_Grid_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
    Try
      Select Case Asc(e.KeyChar)
        Case 13 : Call Enter_Tab(Me, e)
        Case 27 : Me.Close()
      End Select
    Catch ex As Exception
      Call Trata_Erros(ex.Message & vbNewLine & _
                       "Natureza do Evento: " & _
                       System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
    End Try
  End Sub

  Private Sub frm_Usuarios_Configuracao_Grid_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
    ' Order matters: Alinha_Header turns off column generation before Pesquisar binds the data.
    Call Alinha_Header()
    Call Pesquisar()
  End Sub

  Private Sub frm_Usuarios_Configuracao_Grid_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
    Try
      Call Carrega_Imagens()
      Call Dicas_BarraMenu(Me, nav_Bar_Faturamento)
      Call Dicas_BarraMenu(Me, bar_Menu)
      Call Carrega_Configuracoes_Formulario(Me)
    Catch ex As Exception
      Call Trata_Erros(ex.Message & vbNewLine & _
                       "Natureza do Evento: " & _
                       System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
    End Try
  End Sub

#Region "... BARRA DE MENUS ..."
  Private Sub btn_Salvar_Click(sender As Object, e As EventArgs) Handles btn_Salvar.Click
    Try
      Dim Dt_Atualiza As OleDb.OleDbCommandBuilder

      ' When nothing changed, no UPDATE is sent, but the message and close below still run.
      If dgv_Pesquisa.IsCurrentCellDirty = True Or Ds_Faturamento.HasChanges = True Then
        ' A checkbox tick stays pending in the cell until the edit is committed. EndEdit must run
        ' before the loop reads Value, or the last click is lost.
        dgv_Pesquisa.EndEdit()

        Dt_Atualiza = New OleDb.OleDbCommandBuilder(Dt_Adapter_Faturamento)

        Ds_Faturamento.Tables(0).GetChanges()

        Dim linha As Integer = 0
        For linha = 0 To dgv_Pesquisa.RowCount - 1
          ' One UPDATE per grid row. Convert.ToInt32 turns the checkbox Boolean into 1 or 0, so
          ' True becomes 1. The WHERE repeats the form, application and user filter, so a CD_ID
          ' cannot touch another user's settings.
          CnBanco.Execute("UPDATE DBO.TBL_CONFIGURACOES_GRID SET X_VISIVEL = " & Convert.ToInt32(dgv_Pesquisa.Rows(linha).Cells("X_VISIVEL").Value) & " WHERE CD_ID = " & dgv_Pesquisa.Rows(linha).Cells("CD_ID").Value & " AND DS_FORM_PESQUISA = '" & Replace(Variaveis.frm_Nome, "'", "''") & "' AND (DS_APLICACAO = 'PDV') AND CD_CODUSUARIO = " & Variaveis.Codigo_Usuario)
        Next
      End If

      MsgBox("DADOS ATUALIZADOS COM SUCESSO!" & vbCr & vbLf & _
             "A JANELA DE PESQUISA ATUAL SERÁ FECHADA PARA ATUALIZAÇÃO DAS COLUNAS.", MsgBoxStyle.Information, My.Application.Info.Title)

      ' SendKeys only queues the ESC, so it is handled after this form closes, by whichever window
      ' is active then. The message above tells the user the search window will close.
      Call SendKeys.Send("{ESC}")

      Me.Close()
    Catch ex As Exception
      Call Trata_Erros(ex.Message & vbNewLine & _
                       "Natureza do Evento: " & _
                       System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
    End Try
  End Sub

  Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
    Call Pesquisar()
  End Sub

  Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
    Try
      ' Exit goes through the same key that KeyDown handles, so the button and the keyboard share
      ' one close path.
      Call SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
    Catch ex As Exception
      Call Trata_Erros(ex.Message & vbNewLine & _
                       "Natureza do Evento: " & _
                       System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
    End Try
  End Sub

  Private Sub btn_Todos_Click(sender As Object, e As EventArgs) Handles btn_Todos.Click
    Try
      Dim Linha As Integer = 0
      Dim Sql As String = ""

      If dgv_Pesquisa.RowCount > 0 Then
        For Linha = 0 To dgv_Pesquisa.RowCount - 1
          If dgv_Pesquisa.RowCount <= 0 Then
            Exit Sub
          Else
            ' All statements are joined with line breaks and sent in a single Execute.
            Sql = Sql & "UPDATE DBO.TBL_CONFIGURACOES_GRID SET X_VISIVEL = 1 WHERE CD_ID = " & dgv_Pesquisa.Rows(Linha).Cells("CD_ID").Value & " AND DS_FORM_PESQUISA = '" & Replace(Variaveis.frm_Nome, "'", "''") & "' AND (DS_APLICACAO = 'PDV') AND CD_CODUSUARIO = " & Variaveis.Codigo_Usuario & vbNewLine
          End If
        Next

        CnBanco.Execute(Sql)

        ' The reload clears the dataset, so ticks not yet saved are replaced by the database
        ' values.
        Call Pesquisar()
      End If
    Catch ex As Exception
      Call Trata_Erros(ex.Message & vbNewLine & _
                       "Natureza do Evento: " & _
                       System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
    End Try
  End Sub

  Private Sub btn_Nenhum_Click(sender As Object, e As EventArgs) Handles btn_Nenhum.Click
    Try
      Dim Linha As Integer = 0
      Dim Sql As String = ""

      If dgv_Pesquisa.RowCount > 0 Then
        For Linha = 0 To dgv_Pesquisa.RowCount - 1
          If dgv_Pesquisa.RowCount <= 0 Then
            Exit Sub
          Else
            Sql = Sql & "UPDATE DBO.TBL_CONFIGURACOES_GRID SET X_VISIVEL = 0 WHERE CD_ID = " & dgv_Pesquisa.Rows(Linha).Cells("CD_ID").Value & " AND DS_FORM_PESQUISA = '" & Replace(Variaveis.frm_Nome, "'", "''") & "' AND (DS_APLICACAO = 'PDV') AND CD_CODUSUARIO = " & Variaveis.Codigo_Usuario & vbNewLine
          End If
        Next

        CnBanco.Execute(Sql)

        Call Pesquisar()
      End If
    Catch ex As Exception
      Call Trata_Erros(ex.Message & vbNewLine & _
                       "Natureza do Evento: " & _
                       System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
    End Try
  End Sub
#End Region

#Region "... CONTROL ..."
  Private Sub Grid_Numeros(sender As Object, e As KeyPressEventArgs)
    e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
  End Sub
#End Region
End Class

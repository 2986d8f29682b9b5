''' <summary>
''' Lookup form for receivable financial titles: it builds a WHERE filter from the chosen field,
''' match method and typed text, runs it against the SEL_FINANCEIRO_TITULOS_ARECEBER view and binds
''' the rows to the grid and navigator. Picking a row writes its launch code into the calling form
''' named by frm_Chamou, then closes. The global frm_Chamou falls back to frm_Nome when empty, and
''' both are cleared on close so the next caller starts fresh. The field combo drives how keystrokes
''' are filtered, which filter is built and whether the method combo is usable.
''' </summary>
Public Class frm_PesqFinanceiro_Titulos_AReceber

  ''' <summary>
  ''' Assigns toolbar icons by fixed position in the main form's shared image list, so reordering
  ''' that list changes these buttons.
  ''' </summary>
  Private Sub Carrega_Imagens()
    Try
      Nav_Bar.ImageList = frm_Principal.img_Menus
      btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
      btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
      btn_MultiSelecao.Image = frm_Principal.img_Menus.Images(11)
      btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
      btn_Sair.Image = frm_Principal.img_Menus.Images(9)
    Catch
      MsgBox(Err.Description)
    End Try
  End Sub

  ''' <summary>
  ''' Assembles the filter in sSQL, wraps it in the SELECT, fills DS and binds it through BS to both
  ''' the navigator and the grid. Non-numeric text in code or document mode makes CLng throw, which
  ''' lands in the Catch.
  ''' </summary>
  Private Sub Pesquisar()

    Try

      ' Defaults the caller to this form's registered name when no caller was set, so Selecionar's
      ' branch has a value to match.
      If frm_Chamou = "" Then frm_Chamou = frm_Nome

      Dim sSQL As String
      Dim Ordem As String
      Dim DS As New DataSet
      Dim BS As New BindingSource

      ' Single quotes are removed first because text is placed inside quoted SQL literals below.
      txt_Texto.Text = Replace(txt_Texto.Text, "'", "")

      ' A False return from Get_Texto_Pesquisa aborts the search before any query is built.
      If Get_Texto_Pesquisa(txt_Texto, False) = False Then
        Exit Sub
      End If

      ' Base condition keeps only rows with positive launch and PDV codes; each later condition is
      ' appended with AND.
      sSQL = "(CD_LANCAMENTO > 0) AND (CD_PDV > 0)"
      ' With a nonzero user code, results are restricted to the current branch and company; a user
      ' code of 0 sees every branch.
      If Codigo_Usuario <> 0 Then
        sSQL &= " AND (CD_FILIAL = " & Codigo_Filial & ") AND " &
                     "(CD_EMPRESA = " & Codigo_Empresa & ")"
      End If

      ' Empty or blank text adds no field condition, so the query returns every row allowed by the
      ' base filter.
      If Trim(txt_Texto.Text) <> "" Then
        Select Case cmb_Campos.SelectedIndex
          Case 0
            ' Index 0 and 1 compare numerically, e.g. text "125" gives " AND (CD_LANCAMENTO
            ' =125)".
            sSQL &= " AND (CD_LANCAMENTO =" & CLng(txt_Texto.Text) & ")"
          Case 1
            sSQL &= " AND (NR_DOCUMENTO =" & CLng(txt_Texto.Text) & ")"
          Case 2
            ' Format_Data validates the text as a date; if it fails the search stops. The date
            ' goes out as yyyy-MM-dd with CONVERT style 102, so the server does not depend on the
            ' client's date format.
            If Not CBool(Format_Data(txt_Texto, txt_Texto.Text)) Then Exit Sub
            sSQL &= " AND DT_EMISSAO = " &
             "CONVERT(DATETIME, '" & Format(CDate(txt_Texto.Text), "yyyy-MM-dd") & "', 102)"
          Case 3
            If Not CBool(Format_Data(txt_Texto, txt_Texto.Text)) Then Exit Sub
            sSQL &= " AND DT_LANCAMENTO = " &
             "CONVERT(DATETIME, '" & Format(CDate(txt_Texto.Text), "yyyy-MM-dd") & "', 102)"
          Case 4
            ' Method index 0 is "starts with" and anything else is "contains": text SILVA gives
            ' 'SILVA%' or '%SILVA%'. The text-field cases 5 to 8 follow the same pattern.
            If cmb_Metodo.SelectedIndex = 0 Then
              sSQL &= " AND (DS_CLIENTE Like '" & txt_Texto.Text & "%')"
            Else
              sSQL &= " AND (DS_CLIENTE Like '" & "%" & txt_Texto.Text & "%')"
            End If
          Case 5
            If cmb_Metodo.SelectedIndex = 0 Then
              sSQL &= " AND (DS_CARTEIRA Like '" & txt_Texto.Text & "%')"
            Else
              sSQL &= " AND (DS_CARTEIRA Like '" & "%" & txt_Texto.Text & "%')"
            End If
          Case 6
            If cmb_Metodo.SelectedIndex = 0 Then
              sSQL &= " AND (DS_FORMA_PAGAMENTO Like '" & txt_Texto.Text & "%')"
            Else
              sSQL &= " AND (DS_FORMA_PAGAMENTO Like '" & "%" & txt_Texto.Text & "%')"
            End If
          Case 7
            If cmb_Metodo.SelectedIndex = 0 Then
              sSQL &= " AND (EMPRESA Like '" & txt_Texto.Text & "%')"
            Else
              sSQL &= " AND (EMPRESA Like '" & "%" & txt_Texto.Text & "%')"
            End If
          Case 8
            If cmb_Metodo.SelectedIndex = 0 Then
              sSQL &= " AND (FILIAL Like '" & txt_Texto.Text & "%')"
            Else
              sSQL &= " AND (FILIAL Like '" & "%" & txt_Texto.Text & "%')"
            End If
        End Select
      End If


      ' For the contains method the whole filter is passed to Monta_Filtro_Like with the text box,
      ' and its return replaces sSQL.
      If cmb_Metodo.SelectedIndex = 1 Then
        sSQL = Monta_Filtro_Like(sSQL, txt_Texto)
      End If

      Dim ComandoTXT As String
      ' Nine columns are selected with CD_LANCAMENTO first, which Selecionar relies on by reading
      ' cell 0; newest launches come first.
      ComandoTXT = "SELECT CD_LANCAMENTO, CD_CLIENTE, CD_FILIAL, DS_CLIENTE, DS_FILIAL, " & _
                   "NR_DOCUMENTO, DT_LANCAMENTO, DT_EMISSAO, VL_TITULO " & _
                   "FROM DBO.SEL_FINANCEIRO_TITULOS_ARECEBER " &
                   "WHERE (" & sSQL & ") " &
                   "ORDER BY CD_LANCAMENTO DESC"

      sta_Info.Text = "Aguarde... Pesquisando Dados."

      Loading_Inicia()
      ' Loading_Inicia and Loading_Fim bracket the query and binding.
      Set_Data_Pesquisa(ComandoTXT, DS, "SEL_FINANCEIRO_TITULOS_ARECEBER", 0)
      BS.DataSource = DS
      ' DataMember must match the table name given to Set_Data_Pesquisa, or the binding finds no
      ' table.
      BS.DataMember = DS.Tables("SEL_FINANCEIRO_TITULOS_ARECEBER").TableName
      Nav_Bar.BindingSource = BS
      dgv_Pesquisa.DataSource = BS
      ' Trata retorno da pesquisa


      If dgv_Pesquisa.RowCount = 0 Then
        ' RowCount is read after binding, so zero here means the query returned nothing.
        MsgBox("Nenhum Registro Localizado." & Chr(13) & _
                "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
      Else
        dgv_Pesquisa.Focus()
      End If

      Loading_Fim()

      sSQL = String.Empty
      Ordem = String.Empty
      sta_Info.Text = "Pronto."

    Catch ex As Exception
      Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name,
                  Me.Name, Nothing)
    End Try

  End Sub

  Private Sub Multi_Selecao()
    Try
      If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

      sta_Info.Text = "Aguarde... Selecionando Dados."
      Select Case frm_Chamou
        Case ""

      End Select

      Me.Close()

    Catch ex As Exception
      Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name,
                  Me.Name, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Used by the selection button, grid double-click and Enter. It copies the current row's first
  ''' cell, the launch code, into the caller's ed_Lancamento box. Callers other than the two listed
  ''' just see the form close, and an empty grid leaves the form open.
  ''' </summary>
  Private Sub Selecionar()
    Try
      If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

      sta_Info.Text = "Aguarde... Selecionando Dados."
      Select Case frm_Chamou
        Case "frm_Carne"
          frm_Carne.ed_Lancamento.Text = dgv_Pesquisa.CurrentRow.Cells(0).Value
        Case "frm_Troca_Mercadoria"
          frm_Troca_Mercadoria.ed_Lancamento.Text = dgv_Pesquisa.CurrentRow.Cells(0).Value
      End Select
      Me.Close()
    Catch ex As Exception
      Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name,
                  Me.Name, Nothing)
    End Try
  End Sub


  ''' <summary>
  ''' Header alignment is by column position, so the indices follow the SELECT's column order.
  ''' Turning off AutoGenerateColumns after the grid is set up keeps rebinding from regenerating
  ''' columns.
  ''' </summary>
  Private Sub Alinha_Header()
    Try
      With dgv_Pesquisa
        .Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        .Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        .Columns(2).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        .Columns(3).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        .Columns(5).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
        .AutoGenerateColumns = False
      End With
    Catch ex As Exception
      Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name,
                  Me.Name, Nothing)
    End Try
  End Sub


  ''' <summary>
  ''' Shows in the status bar a hint describing the field chosen in cmb_Campos.
  ''' </summary>
  Private Sub txt_Texto_GotFocus(sender As Object, e As EventArgs) Handles txt_Texto.GotFocus
    Try
      ComFocus(txt_Texto, "", 0)
      Select Case cmb_Campos.SelectedIndex
        Case 0
          st_Pesquisa.Text = "Código do Lançamento."
        Case 1
          st_Pesquisa.Text = "Numero do Documento."
        Case 2
          st_Pesquisa.Text = "Data de Emissão."
        Case 3
          st_Pesquisa.Text = "Data de Lançamento."
        Case 4
          st_Pesquisa.Text = "Nome do Cliente."
        Case 5
          st_Pesquisa.Text = "Nome da Carteira."
        Case 6
          st_Pesquisa.Text = "Nome da Forma de Pagamento."
        Case 7
          st_Pesquisa.Text = "Nome da Empresa."
        Case 8
          st_Pesquisa.Text = "Nome da Filial."
      End Select

    Catch ex As Exception
      Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name,
                  Me.Name, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Clears both globals so a later opening does not inherit this caller.
  ''' </summary>
  Private Sub frm_PesqFinanceiro_Titulos_AReceber_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
    Try
      frm_Nome = String.Empty
      frm_Chamou = String.Empty
    Catch ex As Exception
      Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name,
                  Me.Name, Nothing)
    End Try
  End Sub

  Private Sub frm_PesqFinanceiro_Titulos_AReceber_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
    Try
      ' Asc of the typed char is compared with key codes; Enter (13) is swallowed, and Escape (27)
      ' closes the form.
      Select Case Asc(e.KeyChar)
        Case Keys.Enter
          e.Handled = True
        Case Keys.Escape
          Me.Close()
      End Select
    Catch ex As Exception
      Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name,
                  Me.Name, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Runs at load, before the Shown event sets the combos.
  ''' </summary>
  Private Sub frm_PesqEmpresa_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    Alinha_Header()
  End Sub

  ''' <summary>
  ''' Enter in the text box runs the search. Enter in the grid selects instead.
  ''' </summary>
  Private Sub txt_Texto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Texto.KeyDown
    Try
      Select Case e.KeyCode
        Case Keys.Enter
          Pesquisar()
      End Select
    Catch ex As Exception
      Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name,
                  Me.Name, Nothing)
    End Try
  End Sub

  Private Sub txt_Texto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Texto.KeyPress
    Try

      ' Indexes 0 to 3 (codes and dates) pass each keystroke through Numeros, the text fields
      ' through Letras; the returned character replaces the typed one.
      Select Case cmb_Campos.SelectedIndex
        Case 0, 1, 2, 3
          e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
        Case Else
          e.KeyChar = Letras(e.KeyChar)
      End Select


    Catch ex As Exception
      Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name,
                  Me.Name, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Changing the method re-runs the search only when text exists; with empty text nothing is
  ''' queried.
  ''' </summary>
  Private Sub cmb_Metodo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Metodo.SelectedIndexChanged
    Try
      If Trim(txt_Texto.Text) <> "" Then
        Pesquisar()
      End If
    Catch ex As Exception
      Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name,
                  Me.Name, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Indexes 0 and 2 lock the method combo, so their searches keep whatever method was last
  ''' selected. Any field change clears the text and refocuses it.
  ''' </summary>
  Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Campos.SelectedIndexChanged
    Try
      Select Case cmb_Campos.SelectedIndex
        Case 0, 2
          cmb_Metodo.Enabled = False
        Case Else
          cmb_Metodo.Enabled = True
      End Select

      txt_Texto.Text = ""
      txt_Texto.Focus()
    Catch ex As Exception
      Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name,
                  Me.Name, Nothing)
    End Try
  End Sub

  Private Sub txt_Texto_LostFocus(sender As Object, e As EventArgs) Handles txt_Texto.LostFocus
    Try
      SemFocus(txt_Texto, 1)
    Catch ex As Exception
      Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name,
                  Me.Name, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Applies images, toolbar tips and saved form settings, then restores the combos. Setting
  ''' cmb_Campos fires its handler, which clears the text, so setting cmb_Metodo afterwards does not
  ''' start a search.
  ''' </summary>
  Private Sub frm_PesqFinanceiro_Titulos_AReceber_Shown(sender As Object, e As EventArgs) Handles Me.Shown
    Try

      Carrega_Imagens()
      Dicas_BarraMenu(Me, Nav_Bar)
      Carrega_Configuracoes_Formulario(Me)

      ' Same fallback as in Pesquisar, so the caller is known before anything is searched or
      ' selected.
      If frm_Chamou = "" Then frm_Chamou = frm_Nome

      ' Codigo_Campo and X_Metodo supply the starting field and method; an index outside a combo's
      ' item range throws and is handled by the Catch.
      cmb_Campos.SelectedIndex = Codigo_Campo
      cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)

    Catch ex As Exception
      Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name,
                  Me.Name, Nothing)
    End Try
  End Sub

  Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
    Try
      Pesquisar()
    Catch ex As Exception
      Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name,
                  Me.Name, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' The multi-selection button runs the same single-row Selecionar as double-click.
  ''' </summary>
  Private Sub btn_MultiSelecao_Click(sender As Object, e As EventArgs) Handles btn_MultiSelecao.Click
    Try
      Selecionar()
    Catch ex As Exception
      Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name,
                  Me.Name, Nothing)
    End Try
  End Sub

  Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
    Try
      Me.Close()
    Catch ex As Exception
      Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name,
                  Me.Name, Nothing)
    End Try
  End Sub

  Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
    Selecionar()
  End Sub

  ''' <summary>
  ''' Enter on a grid row picks it, matching double-click.
  ''' </summary>
  Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown
    Try
      Select Case e.KeyCode
        Case Keys.Enter
          Selecionar()
      End Select
    Catch ex As Exception
      Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name,
                  Me.Name, Nothing)
    End Try
  End Sub

  Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
  End Sub
End Class

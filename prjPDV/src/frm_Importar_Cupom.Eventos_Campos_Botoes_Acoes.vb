' Drives a form that filters coupons by date, value and document-number ranges, checks lookup
' codes for carteira, forma de pagamento and vendedor against database tables, and lets the user
' mark grid rows for generation. The marked state is kept in
' DBO.TMP_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS, filtered by Codigo_Usuario. Grid edits and the
' all/none buttons write X_GERAR there, and Carrega_Grid then reloads the grid from that table.
' Range start fields copy their value into the end field when validated, and range errors are
' shown on frm_Principal's ErrorProvider. The search and exit buttons send the key that
' Busca_Descricao_Tecla returns for their action code, so they act as if that key were pressed.
Imports System.ComponentModel
Imports ADODB
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports prj_PDV.Procedures

Partial Public Class frm_Importar_Cupom
  Inherits System.Windows.Forms.Form

#Region "Variaveis"

#End Region

#Region "Controle dos Campos"

  ''' <summary>
  ''' When the end date is filled, the Boolean form of Format_Data's result decides acceptance, and
  ''' False cancels validation so focus stays. An end date earlier than a valid start date only sets
  ''' an error message without cancelling. For example, start 10/05 and end 01/05 shows the error,
  ''' but focus can still leave.
  ''' </summary>
  Private Sub txt_DtFinal_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating
    Try
      If Trim(txt_DtFinal.Text) <> "" Then
        If Not CBool(Format_Data(txt_DtFinal, txt_DtFinal.Text)) Then
          e.Cancel = True
        ElseIf IsDate(txt_DtInicial.Text) AndAlso CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
          Provider_Erro(frm_Principal.ErrorProvider, txt_DtFinal, "A Data Final deve ser Maior que a Data Inicial.")
        Else
          ' Both providers are cleared so that an error left earlier on either field disappears
          ' once the pair is consistent.
          Provider_Erro(frm_Principal.ErrorProvider, txt_DtInicial, "")
          Provider_Erro(frm_Principal.ErrorProvider, txt_DtFinal, "")
        End If
      Else
        If Not IsDate(txt_DtFinal.Text) Then
          ' A blank end date takes the start date's text, which turns a start-only entry into a
          ' one-day range.
          txt_DtFinal.Text = txt_DtInicial.Text
        End If
      End If
    Catch Ex As Exception
      Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
    End Try
  End Sub

  Private Sub txt_VlInicial_GotFocus(sender As Object, e As System.EventArgs) Handles txt_VlInicial.GotFocus
    Call ComFocus(txt_VlInicial, "Valor Inicial de Pesquisa.", 0)
  End Sub

  Private Sub txt_VlInicial_LostFocus(sender As Object, e As System.EventArgs) Handles txt_VlInicial.LostFocus
    Call SemFocus(txt_VlInicial, 1)
  End Sub

  Private Sub txt_VlInicial_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlInicial.KeyPress
    ' NumerosD receives the typed character code and the focused box's current text, and the code
    ' it returns replaces the typed character, so a changed code changes or drops the key.
    e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
  End Sub

  Private Sub txt_VlInicial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_VlInicial.Validating
    Try
      ' Validating the start value overwrites the end value, so an end value typed earlier is lost
      ' and must be re-entered after the start. Formata_Campos runs after the copy so that it sees
      ' the new end value.
      txt_VlFinal.Text = txt_VlInicial.Text

      Call Formata_Campos()

      Provider_Erro(frm_Principal.ErrorProvider, txt_VlInicial, "")
      Provider_Erro(frm_Principal.ErrorProvider, txt_VlFinal, "")
    Catch Ex As Exception
      Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
    End Try
  End Sub

  Private Sub txt_VlFinal_GotFocus(sender As Object, e As System.EventArgs) Handles txt_VlFinal.GotFocus
    Call ComFocus(txt_VlFinal, "Valor Final de Pesquisa.", 0)
  End Sub

  Private Sub txt_VlFinal_LostFocus(sender As Object, e As System.EventArgs) Handles txt_VlFinal.LostFocus
    Call SemFocus(txt_VlFinal, 1)
  End Sub

  Private Sub txt_VlFinal_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlFinal.KeyPress
    e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
  End Sub

  Private Sub txt_VlFinal_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_VlFinal.Validating
    Try
      Call Formata_Campos()

      ' CDbl is applied to both texts, so text that cannot be converted throws and is reported by
      ' Trata_Erros rather than through the provider. With start 100 and end 50 the error is set,
      ' but validation is not cancelled.
      If CDbl(txt_VlFinal.Text) < CDbl(txt_VlInicial.Text) Then
        Provider_Erro(frm_Principal.ErrorProvider, txt_VlFinal, "Valor Final deve ser Maior que o Valor Inicial.")
      Else
        Provider_Erro(frm_Principal.ErrorProvider, txt_VlInicial, "")
        Provider_Erro(frm_Principal.ErrorProvider, txt_VlFinal, "")
      End If
    Catch Ex As Exception
      Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
    End Try
  End Sub

  Private Sub txt_NrDocumento_Inicial_GotFocus(sender As Object, e As System.EventArgs) Handles txt_NrDocumento_Inicial.GotFocus
    Call ComFocus(txt_NrDocumento_Inicial, "Número do Documento Inicial.", 0)
  End Sub

  Private Sub txt_NrDocumento_Inicial_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrDocumento_Inicial.KeyPress
    ' Unlike the value fields, NumerosP gets only the character code and not the current text.
    e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
  End Sub

  Private Sub txt_NrDocumento_Inicial_LostFocus(sender As Object, e As System.EventArgs) Handles txt_NrDocumento_Inicial.LostFocus
    Call SemFocus(txt_NrDocumento_Inicial, 1)
  End Sub

  Private Sub txt_NrDocumento_Final_GotFocus(sender As Object, e As System.EventArgs) Handles txt_NrDocumento_Final.GotFocus
    Call ComFocus(txt_NrDocumento_Final, "Número do Documento Final.", 0)
  End Sub

  Private Sub txt_NrDocumento_Final_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrDocumento_Final.KeyPress
    e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
  End Sub

  Private Sub txt_NrDocumento_Final_LostFocus(sender As Object, e As System.EventArgs) Handles txt_NrDocumento_Final.LostFocus
    Call SemFocus(txt_NrDocumento_Final, 1)
  End Sub

#End Region
#Region "Botoes Acoes"

  ''' <summary>
  ''' Settings are loaded before Formata_Campos runs, and the form is maximized only after both
  ''' succeed, because an exception skips to the handler.
  ''' </summary>
  Private Sub frm_Importar_Cupom_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
    Try
      Call Carrega_Configuracoes_Formulario(Me)
      Call Formata_Campos()

      Me.WindowState = FormWindowState.Maximized

    Catch Ex As Exception
      Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
    End Try
  End Sub

  Private Sub btn_Pesquisar_Click(sender As Object, e As System.EventArgs) Handles btn_Pesquisar.Click
    Try
      ' SendKeys needs named keys inside braces, so a description such as F5 is sent as {F5}.
      SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")
    Catch Ex As Exception
      Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
    End Try
  End Sub

  Private Sub btn_Sair_Click(sender As Object, e As System.EventArgs) Handles btn_Sair.Click
    Try
      SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
    Catch Ex As Exception
      Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
    End Try
  End Sub

  Private Sub btn_Limpar_Click(sender As Object, e As System.EventArgs) Handles btn_Limpar.Click
    Try
      ' Type_Cast resets the form's controls first, and Formata_Campos then reapplies the field
      ' formatting on the cleared values.
      Call Type_Cast(Me)
      Call Formata_Campos()
    Catch Ex As Exception
      Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
    End Try
  End Sub

  Private Sub txt_NrDocumento_Inicial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_NrDocumento_Inicial.Validating
    Try
      ' Document numbers follow the same copy-to-end rule as values, but no handler here checks
      ' that the final number is not below the initial one.
      txt_NrDocumento_Final.Text = txt_NrDocumento_Inicial.Text

      Provider_Erro(frm_Principal.ErrorProvider, txt_NrDocumento_Inicial, "")
      Provider_Erro(frm_Principal.ErrorProvider, txt_NrDocumento_Final, "")
    Catch Ex As Exception
      Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Pushes the grid's checkbox state to the temporary table, reloads it, and then recomputes the
  ''' total and count of marked coupons before calling Vincular_NF. An empty grid exits immediately
  ''' and writes nothing.
  ''' </summary>
  Private Sub btn_Gerar_Arquivo_Click(sender As Object, e As System.EventArgs) Handles btn_Gerar_Arquivo.Click
    Try
      Dim finalizar As Boolean = False

      If dgv_Cupom.RowCount <= 0 Then Exit Sub

      Dim iIndice As Integer = 0
      ' EndEdit commits a checkbox still being edited, so the loop below reads its new value
      ' rather than the old one.
      If dgv_Cupom.IsCurrentCellDirty Or Ds_Titulos.HasChanges Then
        dgv_Cupom.EndEdit()
        Dim Cb As New OleDbCommandBuilder(Dt_Adapter)
        Dim alt = Ds_Titulos.Tables(0).GetChanges

        ' Each grid row writes its X_GERAR as 0 or 1, matched by CD_PDV and the current user. For
        ' example, a checked row with CD_PDV 12 becomes SET X_GERAR = 1 WHERE CD_PDV = 12 for this
        ' user.
        For iIndice = 0 To dgv_Cupom.RowCount - 1
          ConexaoBd.CnBanco.Execute("UPDATE DBO.TMP_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS SET X_GERAR = " & Convert.ToInt32(dgv_Cupom.Rows(iIndice).Cells("X_GERAR").Value) & " WHERE CD_PDV = " & dgv_Cupom.Rows(iIndice).Cells("CD_PDV").Value & " AND CD_USUARIO = " & Codigo_Usuario)
        Next
      End If

      ' The reload happens before the totals, so the check loop and Compute below read the
      ' database state just written, not the edited grid.
      Call Carrega_Grid()

      For iIndice = 0 To dgv_Cupom.RowCount - 1
        ' A single checked row is enough to set the flag; the loop does not stop at the first
        ' match.
        If dgv_Cupom.Rows(iIndice).Cells("X_GERAR").Value = True Then
          finalizar = True
        End If
      Next

      If finalizar = True Then
        ' Compute sums VL_TOTAL_CUPOM and counts CD_PDV only over rows with X_GERAR = 1, looking
        ' up the table by this exact name in Ds_Titulos. Two marked coupons of 10,00 and 5,50 give
        ' a total of 15.5, shown through CStr without a trailing zero, and a count of 2.
        lbl_VlGerar.Text = CStr(CDbl(Ds_Titulos.Tables("DBO.TMP_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS").Compute("SUM(VL_TOTAL_CUPOM)", "X_GERAR = 1")))
        lbl_NrDocumentos.Text = CStr(CDbl(Ds_Titulos.Tables("DBO.TMP_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS").Compute("COUNT(CD_PDV)", "X_GERAR = 1")))
      Else
        ' With nothing marked, the labels get fixed zero texts instead of calling Compute.
        lbl_VlGerar.Text = "0,00"
        lbl_NrDocumentos.Text = "0"
      End If

      SendKeys.Send("{TAB}")

      Call Vincular_NF()

    Catch Ex As Exception
      Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Marks every temporary row of the current user in one UPDATE and then reloads the grid.
  ''' DoEvents lets the status text repaint before the update blocks the interface; this handler
  ''' does not reset that text afterward.
  ''' </summary>
  Private Sub btn_Todos_Click(sender As Object, e As System.EventArgs) Handles btn_Todos.Click
    Try
      frm_Principal.st_Status.Text = "Aguarde... Atualizando Dados."
      Application.DoEvents()

      ConexaoBd.CnBanco.Execute("UPDATE DBO.TMP_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS SET X_GERAR = 1 WHERE CD_USUARIO = " & Codigo_Usuario)

      Call Carrega_Grid()

    Catch Ex As Exception
      Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Mirror of the all-rows handler: clears X_GERAR for every row of the current user, then
  ''' reloads.
  ''' </summary>
  Private Sub btn_Nenhum_Click(sender As Object, e As System.EventArgs) Handles btn_Nenhum.Click
    Try
      frm_Principal.st_Status.Text = "Aguarde... Atualizando Dados."
      Application.DoEvents()

      ConexaoBd.CnBanco.Execute("UPDATE DBO.TMP_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS SET X_GERAR = 0 WHERE CD_USUARIO = " & Codigo_Usuario)

      Call Carrega_Grid()

    Catch Ex As Exception
      Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
    End Try
  End Sub

  Private Sub txt_Carteira_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Carteira.GotFocus
    ' Lookup fields pass 1 as the third ComFocus argument where the value and document fields pass
    ' 0; the vendor field also passes 0.
    Call ComFocus(txt_Carteira, "Código da Carteira.", 1)
  End Sub

  Private Sub txt_Carteira_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Carteira.LostFocus
    Call SemFocus(txt_Carteira, 1)
  End Sub

  Private Sub txt_Carteira_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Carteira.KeyPress
    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
  End Sub

  ''' <summary>
  ''' Pressing the key in Cd_Campo_Pesq opens the same search as the button beside the field,
  ''' passing the key event as the click arguments.
  ''' </summary>
  Private Sub txt_Carteira_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Carteira.KeyDown
    Try
      Select Case e.KeyCode
        Case Cd_Campo_Pesq
          Call btn_Carteira_Click(sender, e)
      End Select
    Catch Ex As Exception
      Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Looks up the typed carteira code and shows its description, cancelling validation when no row
  ''' matches. Non-numeric text, including an empty field, clears the label and error and is
  ''' accepted.
  ''' </summary>
  Private Sub txt_Carteira_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Carteira.Validating
    Try
      ' Text equal to txt_DescCampo skips all checks and leaves the label and error provider
      ' unchanged.
      If txt_Carteira.Text = txt_DescCampo Then Exit Sub

      If IsNumeric(txt_Carteira.Text) Then
        Dim RsTemp As New Recordset, SQL_Aux As String = String.Empty

        With RsTemp
          .ActiveConnection = ConexaoBd.CnBanco
          ' CursorLocation 3 is ADO's client-side cursor, which gives a real RecordCount for the
          ' test below.
          .CursorLocation = 3

          SQL_Aux = "SELECT DS_CARTEIRA FROM DBO.TBL_FINANCEIRO_CARTEIRA WHERE CD_CARTEIRA = " & txt_Carteira.Text

          Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, RsTemp, SQL_Aux)

          SQL_Aux = String.Empty

          If .RecordCount = 0 Then
            Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Nenhum Registro com este Código.")
            ' Cancelling keeps focus in the field until a code that exists is typed or the field
            ' is cleared.
            e.Cancel = True
          Else
            ' Only the first matching record's description is used.
            lbl_Carteira.Text = .Fields("DS_CARTEIRA").Value
            Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "")
          End If

          .Close()
          RsTemp = Nothing
        End With

      Else
        lbl_Carteira.Text = ""
        Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "")
      End If
    Catch Ex As Exception
      Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
    End Try
  End Sub

  Private Sub btn_Carteira_Click(sender As Object, e As System.EventArgs) Handles btn_Carteira.Click
    Try
      ' frm_Nome is set to the form name plus a field suffix before the search form opens, which
      ' tells the three lookups apart.
      frm_Nome = Me.Name & "_Carteira"
      Call Centra_Pesquisa(frm_PesqPadrao, "frm_Carteira")
    Catch Ex As Exception
      Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
    End Try
  End Sub

  Private Sub txt_FrPagto_GotFocus(sender As Object, e As System.EventArgs) Handles txt_FrPagto.GotFocus
    Call ComFocus(txt_FrPagto, "Código da Forma de Pagamento.", 1)
  End Sub

  Private Sub txt_FrPagto_LostFocus(sender As Object, e As System.EventArgs) Handles txt_FrPagto.LostFocus
    Call SemFocus(txt_FrPagto, 1)
  End Sub

  Private Sub txt_FrPagto_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_FrPagto.KeyPress
    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
  End Sub

  Private Sub txt_FrPagto_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_FrPagto.KeyDown
    Try
      Select Case e.KeyCode
        Case Cd_Campo_Pesq
          Call btn_FrPagto_Click(sender, e)
      End Select
    Catch Ex As Exception
      Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Same pattern as the carteira check, against the payment-forms table.
  ''' </summary>
  Private Sub txt_FrPagto_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_FrPagto.Validating
    Try
      If txt_FrPagto.Text = txt_DescCampo Then Exit Sub

      If IsNumeric(txt_FrPagto.Text) Then
        Dim RsTemp As New Recordset, SQL_Aux As String = String.Empty

        With RsTemp
          .ActiveConnection = ConexaoBd.CnBanco
          .CursorLocation = 3

          SQL_Aux = "SELECT DS_FORMA_PAGAMENTO FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = " & txt_FrPagto.Text

          Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, RsTemp, SQL_Aux)

          SQL_Aux = String.Empty

          If .RecordCount = 0 Then
            Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Nenhum Registro com este Código")
            e.Cancel = True
          Else
            lbl_FrPagto.Text = .Fields("DS_FORMA_PAGAMENTO").Value
            Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "")
          End If

          .Close()
          RsTemp = Nothing
        End With

      Else
        lbl_FrPagto.Text = ""
        Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "")
      End If
    Catch Ex As Exception
      Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
    End Try
  End Sub

  Private Sub btn_FrPagto_Click(sender As Object, e As System.EventArgs) Handles btn_FrPagto.Click
    Try
      frm_Nome = Me.Name & "_FrPagto"
      Call Centra_Pesquisa(frm_PesqPadrao, "frm_Forma_Pagamento")
    Catch Ex As Exception
      Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
    End Try
  End Sub

  Private Sub txt_Vendedor_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Vendedor.GotFocus
    Call ComFocus(txt_Vendedor, "Código do Vendedor.", 0)
  End Sub

  Private Sub txt_Vendedor_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Vendedor.LostFocus
    Call SemFocus(txt_Vendedor, 1)
  End Sub

  Private Sub txt_Vendedor_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Vendedor.KeyPress
    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
  End Sub

  Private Sub txt_Vendedor_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Vendedor.KeyDown
    Try
      Select Case e.KeyCode
        Case Cd_Campo_Pesq
          Call btn_Vendedor_Click(sender, e)
      End Select
    Catch Ex As Exception
      Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
    End Try
  End Sub

  Private Sub txt_Vendedor_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Vendedor.Validating
    Try
      If txt_Vendedor.Text = txt_DescCampo Then Exit Sub

      If IsNumeric(txt_Vendedor.Text) Then
        ' DoEvents repaints the status text before the query runs; the text is not reset in this
        ' handler.
        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Vendedor."
        Application.DoEvents()

        Dim RsTemp As New Recordset, SQL_Entidade As String = String.Empty

        With RsTemp
          .ActiveConnection = ConexaoBd.CnBanco
          .CursorLocation = 3

          ' The code must belong to an entity flagged X_VENDEDOR = 1, and the filial filter text
          ' is appended, so an existing non-vendor code or one from another filial counts as not
          ' found.
          SQL_Entidade = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Vendedor.Text & " AND X_VENDEDOR = 1" & Get_Filtro_Entidade_Filial(Me)
          Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, RsTemp, SQL_Entidade)

          SQL_Entidade = String.Empty

          If .RecordCount = 0 Then
            Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Nenhum Vendedor com este Código.")
            e.Cancel = True
          Else
            lbl_Vendedor.Text = .Fields("DS_ENTIDADE").Value
            Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "")
          End If

          .Close()
          RsTemp = Nothing
        End With

      Else
        lbl_Vendedor.Text = ""
        Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "")
      End If
    Catch Ex As Exception
      Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
    End Try
  End Sub

  Private Sub btn_Vendedor_Click(sender As Object, e As System.EventArgs) Handles btn_Vendedor.Click
    Try
      frm_Nome = Me.Name & "_Vendedor"
      ' The shared entity search form gets its title set before it is shown, because the same form
      ' serves other entity types.
      frm_PesqEntidades.Text = "Pesquisa Vendedores"
      Call Centra_Pesquisa(frm_PesqEntidades, "frm_Vendedor")
    Catch Ex As Exception
      Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Any value in NR_DOCUMENTO_NF that is not numeric, including DBNull, is displayed as PENDENTE.
  ''' Only the displayed text changes; the bound value stays as it was.
  ''' </summary>
  Private Sub dgv_Cupom_Importado_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgv_Cupom_Importado.CellFormatting
    If dgv_Cupom_Importado.Columns(e.ColumnIndex).Name = "NR_DOCUMENTO_NF" Then
      If Not IsNumeric(e.Value) Then
        e.Value = "PENDENTE"
      End If
    End If
  End Sub

#End Region
End Class

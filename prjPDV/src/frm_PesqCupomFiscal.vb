''' <summary>
''' Searches fiscal receipts in the SEL_PDV view for the current fabrication number, lists them in
''' one grid and shows the items of the current receipt in a second grid. The chosen receipt's value
''' goes back to the calling form through shared module-level variables. Pesquisar builds the SQL
''' from the field combo, the match-method combo and the typed text, binds the result and then loads
''' items through Pesquisar_Itens. Grid and tab events reload items only while X_Pesquisou is set.
''' Selecionar writes Codigo_Pesquisado according to Frm_Chamou and closes the form, and closing
''' clears Frm_Nome and Frm_Chamou.
''' </summary>
Public Class frm_PesqCupomFiscal
    ''' <summary>
    ''' Gates item reloading from SelectionChanged and tab clicks. Pesquisar clears it before
    ''' binding new data, so the selection changes raised while the grid is rebound do not each fire
    ''' an item query. It is set again after binding and the first item load.
    ''' </summary>
    Private X_Pesquisou As Boolean = False
#Region "Declaração de Métodos"
    ''' <summary>
    ''' Uses the main form's image list by index for the navigator and buttons. An index outside
    ''' that list raises, and the error goes to a message box rather than to Trata_Erros.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            Nav_Bar.ImageList = frm_Principal.img_Menus

            btn_Pesquisar.Image = frm_Principal.img_Menus.Images.Item(3)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images.Item(7)
            btn_MultiSelecao.Image = frm_Principal.img_Menus.Images.Item(11)
            btn_Sair.Image = frm_Principal.img_Menus.Images.Item(9)
        Catch
            MsgBox(Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the receipt WHERE clause in SWHERE as base condition, then branch filter, then text
    ''' filter, and runs the query into a new DataSet and BindingSource on each call. Any abort
    ''' before Set_Data_Pesquisa leaves the grids as they were.
    ''' </summary>
    Private Sub Pesquisar()
        Dim SSQL As New System.Text.StringBuilder
        Dim SWHERE As New System.Text.StringBuilder
        Dim vCarregando As Boolean = False
        Try
            ' Falls back to this form's own name when no caller was recorded, so later code that
            ' switches on Frm_Chamou still has a value to match.
            If Frm_Chamou = "" Then Frm_Chamou = Frm_Nome
            Dim DSt_Pesquisa As New DataSet
            Dim BST_Pesquisa As New BindingSource
            Dim vWhere As String
            ' When Get_Texto_Pesquisa returns False, the search stops before any SQL is built or
            ' run.
            If Not Get_Texto_Pesquisa(txt_Texto, False) Then Exit Sub
            ' The printer model decides which column holds the receipt number: models 1, 3 to 8
            ' and 10 use NR_CONTADOR_CUPOM_FISCAL, models 9 and 11 use NR_CUPOM_FISCAL. Any other
            ' model code appends a condition that is always true.
            Select Case Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb
                    SWHERE.AppendLine("(NR_CONTADOR_CUPOM_FISCAL > 0)")
                Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe
                    SWHERE.AppendLine("(NR_CUPOM_FISCAL > 0)")
                Case Else
                    SWHERE.AppendLine("(1 = 1)")
            End Select
            ' Branch and company are filtered only when a user code is set. With Codigo_Usuario =
            ' 0, receipts of every branch and company on this serial can match.
            If Codigo_Usuario <> 0 Then SWHERE.AppendLine($"AND (CD_FILIAL = {Codigo_Filial}) AND (CD_EMPRESA = {Codigo_Empresa})")
            ' Blank or space-only text skips the field filter, so only the base, branch, status
            ' and serial conditions apply.
            If Trim(txt_Texto.Text) <> "" Then
                Select Case cmb_Campos.SelectedIndex
                    Case 0
                        ' A model in neither group adds no number condition, so a number search
                        ' with such a model returns every receipt that passes the other filters.
                        Select Case Codigo_Modelo_Impressora
                            Case ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb
                                ' Val reads only the leading numeric part of the text, so "123abc"
                                ' searches receipt 123 and "abc" searches receipt 0.
                                SWHERE.AppendLine($" AND (NR_CONTADOR_CUPOM_FISCAL = {CLng(Val(txt_Texto.Text))})")
                            Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe
                                SWHERE.AppendLine($" AND (NR_CUPOM_FISCAL = {CLng(Val(txt_Texto.Text))})")
                        End Select
                    Case 1
                        If cmb_Metodo.SelectedIndex = 0 Then
                            ' Doubling single quotes keeps a name such as O'Neil inside the SQL
                            ' literal as 'O''Neil%'. Method index 0 matches names starting with
                            ' the text, and any other index matches names containing it.
                            SWHERE.AppendLine($" AND (DS_ENTIDADE Like '{Replace(txt_Texto.Text, "'", "''")}%')")
                        Else
                            SWHERE.AppendLine($" AND (DS_ENTIDADE Like '%{Replace(txt_Texto.Text, "'", "''")}%')")
                        End If
                    Case 2
                        ' When Format_Data rejects the text, the search ends here and nothing is
                        ' queried.
                        If Not Format_Data(txt_Texto, txt_Texto.Text) Then
                            Exit Sub
                        End If
                        ' CDate parses the text with the current culture. The date is then
                        ' rewritten as yyyy-MM-dd and converted with style 102, so the server
                        ' reads the same day whatever the client locale is.
                        SWHERE.AppendLine($"AND DT_LANCAMENTO = CONVERT(DATETIME, '{Format(CDate(txt_Texto.Text), "yyyy-MM-dd")}', 102)")
                End Select
            End If
            ' In contains mode the whole WHERE text built so far, whatever field was chosen, is
            ' handed to Monta_Filtro_Like and replaced by what it returns.
            If cmb_Metodo.SelectedIndex = 1 Then
                vWhere = SWHERE.ToString
                SWHERE.Clear()
                SWHERE.AppendLine(Monta_Filtro_Like(vWhere, txt_Texto))
            End If
            SSQL.AppendLine("SELECT CD_PDV, CD_FILIAL, CD_CLIENTE, DS_ENTIDADE, NR_CPFCNPJ_ENTIDADE, DS_ENDERECO_ENTIDADE_PDV, CD_VENDEDOR, DS_VENDEDOR, DT_LANCAMENTO, CD_STATUS,")
            ' Aliasing the number column as NR_CUPOM gives the grid and Pesquisar_Itens one column
            ' name for both model groups. This IIf sends every model except Nfce and SatCfe to
            ' NR_CONTADOR_CUPOM_FISCAL, including models that got (1 = 1) above.
            SSQL.AppendLine($"{IIf(Codigo_Modelo_Impressora = ModeloImpressora.Nfce OrElse Codigo_Modelo_Impressora = ModeloImpressora.SatCfe, "NR_CUPOM_FISCAL", "NR_CONTADOR_CUPOM_FISCAL")} AS NR_CUPOM, VL_TOTAL_CUPOM ")
            SSQL.AppendLine("  FROM SEL_PDV")
            ' SWHERE is wrapped in parentheses so its AND chain stays grouped before the status
            ' and serial conditions. Rows with CD_STATUS 1 are always excluded, and only receipts
            ' whose NR_SERIE equals Nr_Fabricacao are returned.
            SSQL.AppendLine($"WHERE ({SWHERE.ToString}) AND CD_STATUS <> 1 AND NR_SERIE = '{Nr_Fabricacao}'")
            SSQL.AppendLine("ORDER BY NR_CUPOM_FISCAL DESC")
            sta_Info.Text = "Aguarde... Pesquisando Dados."
            Loading_Inicia()
            vCarregando = True
            ' Cleared before binding so the SelectionChanged events raised by the rebind skip
            ' Pesquisar_Itens.
            X_Pesquisou = False
            Call Set_Data_Pesquisa(SSQL.ToString, DSt_Pesquisa, "SEL_PDV", 0)
            BST_Pesquisa.DataSource = DSt_Pesquisa
            BST_Pesquisa.DataMember = DSt_Pesquisa.Tables("SEL_PDV").TableName
            ' The navigator and the grid share one BindingSource, so moving with the navigator
            ' moves the grid's current row too.
            Nav_Bar.BindingSource = BST_Pesquisa
            dgv_Pesquisa.DataSource = BST_Pesquisa
            ' With zero rows only a message is shown, and the item grid is not queried again, so
            ' it keeps whatever it last displayed.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique Seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
                ' Items must be loaded explicitly here because X_Pesquisou is still False and
                ' SelectionChanged has skipped them.
                Pesquisar_Itens()
            End If
            X_Pesquisou = True
            Loading_Fim()
            vCarregando = False
            sta_Info.Text = "Pronto."
        Catch ex As Exception
            ' Once loading has started, a failure still sets X_Pesquisou, so later clicks and
            ' selection changes keep loading items.
            If vCarregando Then X_Pesquisou = True
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento:  " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Queries the items of the grid's current receipt, matching NR_CUPOM against the column for
    ''' the model group. With an empty grid it queries receipt number 0.
    ''' </summary>
    Private Sub Pesquisar_Itens()
        Try
            Dim vCUpom As String = String.Empty
            Dim vWhere As String = String.Empty
            Dim DSt_Itens As New DataSet
            Dim Bst_Itens As New BindingSource
            Select Case Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb
                    If dgv_Pesquisa.RowCount <= 0 Then
                        vCUpom = "(NR_CONTADOR_CUPOM_FISCAL = 0)"
                    Else
                        ' The cell value is concatenated straight into the SQL, so NR_CUPOM must
                        ' hold a number. For example, a current row with NR_CUPOM 1520 yields
                        ' (NR_CONTADOR_CUPOM_FISCAL = 1520).
                        vCUpom = "(NR_CONTADOR_CUPOM_FISCAL = " & dgv_Pesquisa.CurrentRow.Cells("NR_CUPOM").Value & ")"
                    End If
                Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe
                    If dgv_Pesquisa.RowCount <= 0 Then
                        vCUpom = "(NR_CUPOM_FISCAL = 0)"
                    Else
                        vCUpom = "(NR_CUPOM_FISCAL = " & dgv_Pesquisa.CurrentRow.Cells("NR_CUPOM").Value & ")"
                    End If
            End Select
            st_Pesquisa.Text = "Aguarde... Pesquisando Itens."
            ' Lets the status text repaint before the blocking query runs.
            System.Windows.Forms.Application.DoEvents()
            ' Each item's net value is computed in SQL as total minus item discount; for example,
            ' VL_TOTAL 50.00 with VL_DESCONTO_ITEM 5.00 shows 45.00. CD_PDV is aliased as
            ' CD_PDV_ITEM so it cannot clash with the receipt grid's CD_PDV.
            Call Set_Data_Pesquisa("SELECT CD_PDV AS CD_PDV_ITEM, CD_ITEM, CD_MATERIAL, DS_MATERIAL, NR_QUANTIDADE, DS_UNIDADE, VL_UNITARIO, VL_TOTAL, X_CANCELADO, VL_DESCONTO_ITEM, (VL_TOTAL - VL_DESCONTO_ITEM) AS VL_LIQUIDO FROM DBO.SEL_PDV_ITENS WHERE (" & vCUpom & ") AND NR_SERIE = '" & Nr_Fabricacao & "' ORDER BY NR_CUPOM_FISCAL", DSt_Itens, "SEL_PDV_ITENS", 0)
            Bst_Itens.DataSource = DSt_Itens
            Bst_Itens.DataMember = DSt_Itens.Tables("SEL_PDV_ITENS").TableName
            dgv_Pesquisa_Itens.DataSource = Bst_Itens
            vCUpom = String.Empty
            vWhere = String.Empty
            st_Pesquisa.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' With rows present it closes the form without setting Codigo_Pesquisado, because its only
    ''' case is an empty caller name that does nothing. With no rows the form stays open.
    ''' </summary>
    Private Sub Multi_Selecao()
        Try
            Dim vChamou As String

            If dgv_Pesquisa.RowCount > 0 Then
                sta_Info.Text = "Aguarde... Selecionando Dados."
                vChamou = Frm_Chamou
                Select Case vChamou
                    Case ""
                End Select
                Me.Close()
            Else
                Exit Sub
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Hands the current row's value to the caller through Codigo_Pesquisado and closes the form. A
    ''' caller not listed in the cases gets Codigo_Pesquisado left unchanged, and an empty grid
    ''' keeps the form open.
    ''' </summary>
    Private Sub Selecionar()
        Try
            Dim vChamou As String

            If dgv_Pesquisa.RowCount > 0 Then
                sta_Info.Text = "Aguarde... Selecionando Dados."
                System.Windows.Forms.Application.DoEvents()
                vChamou = Frm_Chamou
                Select Case vChamou
                    Case "frm_Comprovante_Entrega"
                        ' Cells(8) and Cells(5) are grid column positions, not query positions, so
                        ' reordering the designer columns changes which value the caller receives.
                        Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells(8).Value
                    Case "frm_Troca_Mercadoria"
                        Select Case Codigo_Modelo_Impressora
                            Case ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb
                                Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells(5).Value
                            Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe
                                Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells(8).Value
                        End Select
                End Select
                Me.Close()
            Else
                Exit Sub
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Looks up grid columns by name, so each named column must exist in the designer. A missing
    ''' name throws, and the remaining alignments and both AutoGenerateColumns settings are skipped.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            dgv_Pesquisa.Columns("CD_CLIENTE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("NR_CPFCNPJ_ENTIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("CD_FILIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("CD_STATUS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("NR_CUPOM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("DT_LANCAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("VL_TOTAL_CUPOM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa.Columns("CD_PDV").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            ' With AutoGenerateColumns off, binding a new DataSet adds no extra columns for query
            ' fields that have no designer column.
            dgv_Pesquisa.AutoGenerateColumns = False
            dgv_Pesquisa_Itens.Columns("CD_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa_Itens.Columns("CD_MATERIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa_Itens.Columns("NR_QUANTIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa_Itens.Columns("VL_UNITARIO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa_Itens.Columns("VL_DESCONTO_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa_Itens.Columns("VL_LIQUIDO_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa_Itens.Columns("VL_TOTAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa_Itens.AutoGenerateColumns = False
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Shows a hint in the status strip that depends on the selected search field, after ComFocus
    ''' styles the box.
    ''' </summary>
    Private Sub txt_Texto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Texto.GotFocus
        Try
            Call ComFocus(txt_Texto, "", 0)
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    st_Pesquisa.Text = "Código do Orçamento."
                Case 1
                    st_Pesquisa.Text = "Nome da Empresa."
                Case 2
                    st_Pesquisa.Text = "Nome da Entidade."
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Clears the shared form names so the next search form that opens does not inherit this
    ''' caller.
    ''' </summary>
    Private Sub frm_PesqCupomFiscal_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            Frm_Nome = String.Empty
            Frm_Chamou = String.Empty
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub frm_PesqCupomFiscal_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyValue
                Case Cd_Pesquisar
                    If e.Shift = False Then
                        ' Leaving Handled False lets the focused control still receive the key
                        ' after the search starts.
                        e.Handled = False
                        Call Pesquisar()
                    End If
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub frm_PesqCupomFiscal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Try
            ' Enter (13) is marked handled so it does not reach the focused control as a
            ' character. Esc (27) closes the form.
            Select Case Asc(e.KeyChar)
                Case 13
                    e.Handled = True
                Case 27 'ESC - Sair
                    Me.Close()
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Texto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            Select Case e.KeyCode
                Case Windows.Forms.Keys.Enter
                    ' Enter in the text box starts a search, which is also how field 1 and 2
                    ' searches are usually triggered.
                    Pesquisar()
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Texto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' For the number field each typed character code goes through Numeros, and the
                    ' returned code replaces the key. The name and date fields go through Letras
                    ' instead.
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                Case 1, 2
                    e.KeyChar = Letras(e.KeyChar)
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Changing the match method runs the search again only when there is text to search with.
    ''' </summary>
    Private Sub cmb_Metodo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try
            If Trim(txt_Texto.Text) <> "" Then
                Call Pesquisar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub cmb_Campos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' The number field is exact only, so the method combo is disabled for it.
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select
            ' Clearing the text stops a value typed for one field from being reused for another,
            ' for example a name sent to the numeric branch.
            txt_Texto.Text = ""
            txt_Texto.Focus()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Texto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Texto.LostFocus
        Try
            Call SemFocus(txt_Texto, 1)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Headers are aligned at Load, before Shown sets the combos and before any data is bound.
    ''' </summary>
    Private Sub frm_PesqCupomFiscal_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call Alinha_Header()
    End Sub
    Private Sub frm_PesqCupomFiscal_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            ' Order matters: images and settings load first, then the caller is resolved, then the
            ' combos are set.
            Call Carrega_Imagens()
            Call Dicas_BarraMenu(Me, Nav_Bar)
            Call Carrega_Configuracoes_Formulario(Me)
            If Frm_Chamou = "" Then Frm_Chamou = Frm_Nome
            ' Setting the field index raises cmb_Campos_SelectedIndexChanged, which clears the
            ' text. The method change that follows therefore finds no text and runs no search.
            cmb_Campos.SelectedIndex = Codigo_Campo
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)
            dgv_Pesquisa.Refresh()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Pesquisar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Pesquisar.Click
        Try
            Call Pesquisar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_MultiSelecao_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_MultiSelecao.Click
        Try
            ' The button runs the same single selection as double-click and Enter, not
            ' Multi_Selecao.
            Call Selecionar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            Me.Close()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub dgv_Pesquisa_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgv_Pesquisa.Click
        ' A click reloads the items whenever rows exist, without checking X_Pesquisou.
        If dgv_Pesquisa.RowCount > 0 Then Pesquisar_Itens()
    End Sub
    Private Sub dgv_Pesquisa_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgv_Pesquisa.DoubleClick
        Selecionar()
    End Sub
    Private Sub dgv_Pesquisa_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgv_Pesquisa.CellFormatting
        Try
            ' Only the CD_STATUS column drives row coloring, but the color is set on the whole
            ' row's default style.
            Select Case dgv_Pesquisa.Columns(e.ColumnIndex).Name
                Case "CD_STATUS"
                    If e.Value IsNot Nothing Then
                        ' Status values other than "2" and "4" leave the row's back color as it
                        ' is.
                        Select Case e.Value.ToString
                            Case "2"
                                dgv_Pesquisa.Rows(e.RowIndex).DefaultCellStyle.BackColor = SystemColors.ButtonFace 'COR: $00F0F0F0 ou SystemColors.ButtonFace
                            Case "4"
                                dgv_Pesquisa.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.MistyRose '$00DFD8F9  ou MistyRose
                        End Select
                    End If
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub dgv_Pesquisa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            Select Case e.KeyCode
                Case Windows.Forms.Keys.Enter
                    ' Enter on the receipt grid selects the current row and closes the form, like
                    ' a double-click.
                    Selecionar()
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub dgv_Pesquisa_SelectionChanged(sender As Object, e As EventArgs) Handles dgv_Pesquisa.SelectionChanged
        If dgv_Pesquisa.RowCount > 0 Then
            ' Runs only once a search has finished binding, so rebinding does not flood the item
            ' grid with queries.
            If X_Pesquisou Then Pesquisar_Itens()
        End If
    End Sub
    Private Sub tab_Principal_Click(sender As Object, e As EventArgs) Handles tab_Principal.Click
        If dgv_Pesquisa.RowCount > 0 Then
            ' Switching tabs reloads the items for the current receipt under the same X_Pesquisou
            ' gate.
            If X_Pesquisou Then Pesquisar_Itens()
        End If
    End Sub
End Class

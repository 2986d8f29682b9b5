''' <summary>
''' A search dialog that lists price-table item rows from the SEL_TABELA_PRECOS_ITENS view for
''' whichever form opened it, named in the shared variable Frm_Chamou (or Frm_Nome as a fallback).
''' Pesquisar builds a WHERE clause in layers and binds the result to both the grid and the
''' navigation bar. The base condition comes from the caller's product or service code, the user's
''' code or name filter is added, and for service orders the customer entity's own price table is
''' added too. Selecionar sends the current row's unit price, table code and table name back into
''' the caller's controls, after checking the row's payment form against the caller's header, and
''' then closes. Closing clears Frm_Nome and Frm_Chamou, so whoever opens the dialog again must set
''' them first. Shown restores the field and method combos from Codigo_Campo and X_Metodo, and their
''' change handlers clear the text box or rerun the search.
''' </summary>
Public Class frm_PesqTabela_Precos_Itens

    ' Focus kinds handed to ComFocus (0: the status text only).
    Private Enum Campos
        Outros = 0
    End Enum
    ''' <summary>
    ''' Runs from Shown and takes each button icon by position from the main form's shared image
    ''' list, so the order of that list decides which icon each button gets. An index beyond the
    ''' list raises an exception, which ends up in Trata_Erros instead of stopping the form from
    ''' opening.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try

            Me.Nav_Bar.ImageList = frm_Principal.img_Menus

            Me.btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            Me.btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            Me.btn_MultiSelecao.Image = frm_Principal.img_Menus.Images(11)
            Me.btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            Me.btn_Sair.Image = frm_Principal.img_Menus.Images(9)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Builds and runs the item query. A caller-specific base condition comes first, then the code
    ''' or name condition, then the entity's table for service orders, and the "contains" method can
    ''' finally rework the whole filter. The rows are bound through one BindingSource, so the grid
    ''' and the navigation bar share a current row, which is the row Selecionar reads.
    ''' </summary>
    Private Sub Pesquisar()
        Try

            ' Same fallback as in Shown, so a search still knows its caller even if Frm_Chamou was
            ' never set.
            If Frm_Chamou = "" Then Frm_Chamou = Frm_Nome

            Dim Filtro_SQL As String = ""
            Dim ds_WMS As New DataSet
            Dim bs As New BindingSource

            ' Single quotes are stripped from the visible text before it is concatenated into the
            ' SQL string, so typing D'Agua searches for DAgua and the user sees the edited text.
            Me.txt_Texto.Text = Replace(Me.txt_Texto.Text, "'", "")
            ' When Get_Texto_Pesquisa returns False, no query runs and the grid keeps whatever it
            ' showed before.
            If Get_Texto_Pesquisa(Me.txt_Texto, False) = False Then
                Exit Sub
            End If

            Dim Cd_Entidade As String = ""

            ' Base condition per caller. The price-table screen accepts every material above zero,
            ' and each item form is limited to the code typed in its own product box (the service
            ' box for service orders). Val followed by CLng turns "123abc" into 123, and empty or
            ' non-numeric text into 0, which gives CD_MATERIAL = 0. A caller not listed here
            ' leaves the filter empty.
            Select Case Frm_Chamou
                Case "frm_Tabela_Precos_Itens"
                    Filtro_SQL = "(CD_MATERIAL > 0)"

                Case "frm_Notas_Faturamento_Itens"
                    Filtro_SQL = "(CD_MATERIAL = " & CLng(Val(frm_Notas_Faturamento_Itens.txt_Produto.Text)) & ")"

                Case "frm_Orcamentos_Itens"
                    Filtro_SQL = "(CD_MATERIAL = " & CLng(Val(frm_Orcamentos_Itens.txt_Produto.Text)) & ")"

                Case "frm_Ordem_Servico_Produtos"
                    Filtro_SQL = "(CD_MATERIAL = " & CLng(Val(frm_Ordem_Servico_Produtos.txt_Produto.Text)) & ")"

                Case "frm_Pre_Venda_Itens"
                    Filtro_SQL = "(CD_MATERIAL = " & CLng(Val(frm_Pre_Venda_Itens.txt_Produto.Text)) & ")"

                ' Only this caller fills Cd_Entidade, from the service order's ed_Fornecedor box,
                ' so the entity lookup further down runs only for service orders.
                Case "frm_Ordem_Servico_Servicos"
                    Filtro_SQL = "(CD_MATERIAL = " & CLng(Val(frm_Ordem_Servico_Servicos.txt_Servico.Text)) & ")"
                    Cd_Entidade = frm_Ordem_Servico_Servicos.ed_Fornecedor.Text
            End Select

            ' The field filter is added only when the text is not blank. Code compares as a
            ' number, and Name uses a prefix or a contains pattern depending on cmb_Metodo. For
            ' example, "15" on the code field from the price-table screen gives (CD_MATERIAL > 0)
            ' AND (CD_TABELA_PRECO =15).
            If Trim(Me.txt_Texto.Text) <> "" Then
                Select Case Me.cmb_Campos.SelectedIndex
                    Case 0 'Código
                        Filtro_SQL = Filtro_SQL & " AND (CD_TABELA_PRECO =" & CLng(Val(Me.txt_Texto.Text)) & ")"
                    Case 1 'Nome
                        If Me.cmb_Metodo.SelectedIndex = 0 Then 'Inicio
                            Filtro_SQL = Filtro_SQL & " AND (DS_TABELA_PRECO Like '" & Me.txt_Texto.Text & "%')"
                        Else 'Contendo
                            Filtro_SQL = Filtro_SQL & " AND (DS_TABELA_PRECO Like '%" & Me.txt_Texto.Text & "%')"
                        End If
                End Select
            End If

            ' The entity's price table is looked up in SEL_ENTIDADES_TABELA_PRECOS, scoped to the
            ' current branch and company. It narrows the query only when the lookup returns a
            ' numeric code; otherwise every table for that service stays in the result.
            If IsNumeric(Cd_Entidade) Then
                Me.st_Pesquisa.Text = "Aguarde... Pesquisando Tabela Preço Entidade."
                ' DoEvents lets the status text repaint before the lookup blocks the UI thread.
                Application.DoEvents()

                Dim Cd_Tabela As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "CD_TABELA_PRECO", "SEL_ENTIDADES_TABELA_PRECOS", "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa & " AND" & " CD_ENTIDADE = " & CLng(Val(Cd_Entidade)), "", "", False)
                If IsNumeric(Cd_Tabela) Then
                    Filtro_SQL = Filtro_SQL & " AND (CD_TABELA_PRECO = " & CLng(Val(Cd_Tabela)) & ")"
                End If
            End If

            ' The whole filter built so far is handed to Monta_Filtro_Like together with the text
            ' box, and its return value replaces the filter entirely. This depends only on
            ' cmb_Metodo, not on which field is selected.
            If (Me.cmb_Metodo.SelectedIndex = 1) Then 'Contendo
                Filtro_SQL = Monta_Filtro_Like(Filtro_SQL, Me.txt_Texto)
            End If

            ' The filter is wrapped in one more pair of parentheses, and rows come back ordered by
            ' CD_ITEM.
            Dim Cmd_SQL As String = "SELECT * FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE " & "(" & Filtro_SQL & ") ORDER BY CD_ITEM"
            Me.st_Pesquisa.Text = "Aguarde... Pesquisando Dados."
            Application.DoEvents()

            Loading_Inicia()
            Call Set_Data_Pesquisa(Cmd_SQL, ds_WMS, "SEL_TABELA_PRECOS_ITENS", 0)

            ' A new DataSet and BindingSource are created on every search, so earlier results are
            ' dropped rather than merged.
            bs.DataSource = ds_WMS
            bs.DataMember = ds_WMS.Tables("SEL_TABELA_PRECOS_ITENS").TableName

            Me.Nav_Bar.BindingSource = bs
            Me.dgv_Pesquisa.DataSource = bs

            ' With no rows, a message is shown and focus stays where it was. Otherwise focus moves
            ' to the grid, so pressing Enter there selects the current row through
            ' dgv_Pesquisa_KeyDown.
            If (Me.dgv_Pesquisa.RowCount() = 0) Then
                MsgBox("Nenhum Registro Localizado." & Chr(13) & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                Me.dgv_Pesquisa.Focus()
            End If
            Loading_Fim()

            Filtro_SQL = String.Empty
            Cmd_SQL = String.Empty
            Me.st_Pesquisa.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Does something only when the grid has rows, and then just shows the status text and closes.
    ''' The empty-string case has no statements, so nothing is passed back to any caller from here.
    ''' </summary>
    Private Sub Multi_Selecao()
        Try
            If Me.dgv_Pesquisa.RowCount > 0 Then

                Me.st_Pesquisa.Text = "Aguarde... Selecionando Dados."
                Application.DoEvents()

                Select Case Frm_Chamou
                    Case ""
                End Select

                Me.Close()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Hands the current grid row back to the caller. The price-table screen receives only CD_ITEM,
    ''' through the shared Codigo_Pesquisado. The item forms receive the price fields, but only
    ''' after the payment-form check passes. An empty grid does nothing and leaves the dialog open.
    ''' </summary>
    Private Sub Selecionar()
        Try
            If Me.dgv_Pesquisa.RowCount > 0 Then
                Me.st_Pesquisa.Text = "Aguarde... Selecionando Dados."

                Select Case Frm_Chamou
                    Case "frm_Tabela_Precos_Itens"
                        Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells.Item("CD_ITEM").Value

                    Case "frm_Notas_Faturamento_Itens"
                        ' A row whose DS_FORMA_PAGAMENTO is null fits any payment form. A non-null
                        ' value must equal the caller's header lbl_FrPagto text; if it does not, a
                        ' warning appears and Exit Sub skips Close, so the user can pick another
                        ' row.
                        If IsDBNull(Me.dgv_Pesquisa.CurrentRow.Cells.Item("DS_FORMA_PAGAMENTO").Value) = False Then
                            If Me.dgv_Pesquisa.CurrentRow.Cells.Item("DS_FORMA_PAGAMENTO").Value <> frm_Notas_Faturamento.lbl_FrPagto.Text Then
                                MsgBox("Forma de Pagamento é Diferente da Utilizada do Lançamento Atual!" & vbNewLine & "Tabela de Preço não pode ser Utilizada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Exit Sub
                            End If

                        End If

                        ' The cell values go straight into Text properties. VL_UNITARIO reaches
                        ' the caller as text, in whatever format the conversion produces.
                        frm_Notas_Faturamento_Itens.txt_VlUnitario.Text = Me.dgv_Pesquisa.CurrentRow.Cells.Item("VL_UNITARIO").Value
                        frm_Notas_Faturamento_Itens.lbl_Tabela_Preco.Text = Me.dgv_Pesquisa.CurrentRow.Cells.Item("CD_TABELA_PRECO").Value
                        frm_Notas_Faturamento_Itens.lbl_Tabela_Preco_Nome.Text = "Venda Tabela de Preço: " & Me.dgv_Pesquisa.CurrentRow.Cells.Item("DS_TABELA_PRECO").Value

                        ' The commission is copied only for invoices, and only when it is above
                        ' zero, so a zero in the table does not overwrite a commission already
                        ' typed. A null PR_COMISSAO makes CDbl throw, and the Catch then leaves
                        ' the dialog open with the price fields already filled.
                        If CDbl(Me.dgv_Pesquisa.CurrentRow.Cells.Item("PR_COMISSAO").Value) > 0 Then
                            frm_Notas_Faturamento_Itens.txt_PrComissao.Text = Me.dgv_Pesquisa.CurrentRow.Cells.Item("PR_COMISSAO").Value
                        End If

                        ' Provider_Erro is called with an empty message on the unit-price box that
                        ' has just been filled. The queued Tab is processed after this handler
                        ' returns, once Close has run, so it moves focus on inside the caller.
                        Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento_Itens.txt_VlUnitario, "")
                        SendKeys.Send("{TAB}")

                    ' The quote form checks against frm_Orcamentos, the header form, while the
                    ' values are written into its item form. The other branches repeat the same
                    ' pairing.
                    Case "frm_Orcamentos_Itens"
                        If IsDBNull(Me.dgv_Pesquisa.CurrentRow.Cells.Item("DS_FORMA_PAGAMENTO").Value) = False Then
                            If Me.dgv_Pesquisa.CurrentRow.Cells.Item("DS_FORMA_PAGAMENTO").Value <> frm_Orcamentos.lbl_FrPagto.Text Then
                                MsgBox("Forma de Pagamento é Diferente da Utilizada do Lançamento Atual!" & vbNewLine & "Tabela de Preço não pode ser Utilizada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Exit Sub
                            End If
                        End If

                        frm_Orcamentos_Itens.txt_VlUnitario.Text = Me.dgv_Pesquisa.CurrentRow.Cells.Item("VL_UNITARIO").Value
                        frm_Orcamentos_Itens.lbl_Tabela_Preco.Text = Me.dgv_Pesquisa.CurrentRow.Cells.Item("CD_TABELA_PRECO").Value
                        frm_Orcamentos_Itens.lbl_Tabela_Preco_Nome.Text = "Venda Tabela de Preço: " & Me.dgv_Pesquisa.CurrentRow.Cells.Item("DS_TABELA_PRECO").Value

                        Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos_Itens.txt_VlUnitario, "")
                        SendKeys.Send("{TAB}")

                    Case "frm_Pre_Venda_Itens"
                        If IsDBNull(Me.dgv_Pesquisa.CurrentRow.Cells.Item("DS_FORMA_PAGAMENTO").Value) = False Then
                            If Me.dgv_Pesquisa.CurrentRow.Cells.Item("DS_FORMA_PAGAMENTO").Value <> frm_Pre_Venda.lbl_FrPagto.Text Then
                                MsgBox("Forma de Pagamento é Diferente da Utilizada do Lançamento Atual!" & vbNewLine & "Tabela de Preço não pode ser Utilizada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Exit Sub
                            End If
                        End If

                        frm_Pre_Venda_Itens.txt_VlUnitario.Text = Me.dgv_Pesquisa.CurrentRow.Cells.Item("VL_UNITARIO").Value
                        frm_Pre_Venda_Itens.lbl_Tabela_Preco.Text = Me.dgv_Pesquisa.CurrentRow.Cells.Item("CD_TABELA_PRECO").Value
                        frm_Pre_Venda_Itens.lbl_Tabela_Preco_Nome.Text = "Venda Tabela de Preço: " & Me.dgv_Pesquisa.CurrentRow.Cells.Item("DS_TABELA_PRECO").Value

                        Provider_Erro(frm_Principal.ErrorProvider, frm_Pre_Venda_Itens.txt_VlUnitario, "")
                        SendKeys.Send("{TAB}")

                    Case "frm_Ordem_Servico_Produtos"
                        If IsDBNull(Me.dgv_Pesquisa.CurrentRow.Cells.Item("DS_FORMA_PAGAMENTO").Value) = False Then
                            If Me.dgv_Pesquisa.CurrentRow.Cells.Item("DS_FORMA_PAGAMENTO").Value <> frm_Ordem_Servico.lbl_FrPagto.Text Then
                                MsgBox("Forma de Pagamento é Diferente da Utilizada do Lançamento Atual!" & vbNewLine & "Tabela de Preço não pode ser Utilizada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Exit Sub
                            End If
                        End If

                        frm_Ordem_Servico_Produtos.txt_VlUnitario.Text = Me.dgv_Pesquisa.CurrentRow.Cells.Item("VL_UNITARIO").Value
                        frm_Ordem_Servico_Produtos.lbl_Tabela_Preco.Text = Me.dgv_Pesquisa.CurrentRow.Cells.Item("CD_TABELA_PRECO").Value
                        frm_Ordem_Servico_Produtos.lbl_Tabela_Preco_Nome.Text = "Venda Tabela de Preço: " & Me.dgv_Pesquisa.CurrentRow.Cells.Item("DS_TABELA_PRECO").Value

                        Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico_Produtos.txt_VlUnitario, "")
                        SendKeys.Send("{TAB}")

                    ' The services branch checks the same service-order header as the products
                    ' branch and writes into the same named controls on its own form.
                    Case "frm_Ordem_Servico_Servicos"
                        If IsDBNull(Me.dgv_Pesquisa.CurrentRow.Cells.Item("DS_FORMA_PAGAMENTO").Value) = False Then
                            If Me.dgv_Pesquisa.CurrentRow.Cells.Item("DS_FORMA_PAGAMENTO").Value <> frm_Ordem_Servico.lbl_FrPagto.Text Then
                                MsgBox("Forma de Pagamento é Diferente da Utilizada do Lançamento Atual!" & vbNewLine & "Tabela de Preço não pode ser Utilizada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Exit Sub
                            End If
                        End If

                        frm_Ordem_Servico_Servicos.txt_VlUnitario.Text = Me.dgv_Pesquisa.CurrentRow.Cells.Item("VL_UNITARIO").Value
                        frm_Ordem_Servico_Servicos.lbl_Tabela_Preco.Text = Me.dgv_Pesquisa.CurrentRow.Cells.Item("CD_TABELA_PRECO").Value
                        frm_Ordem_Servico_Servicos.lbl_Tabela_Preco_Nome.Text = "Venda Tabela de Preço: " & Me.dgv_Pesquisa.CurrentRow.Cells.Item("DS_TABELA_PRECO").Value

                        Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico_Servicos.txt_VlUnitario, "")
                        SendKeys.Send("{TAB}")

                End Select
                ' Close runs after every branch, including a caller with no matching case, as long
                ' as no payment-form warning has ended the method first.
                Me.Close()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Column headers are aligned by position (0, 2, 4 and 6 centred, 7 and 8 right), so the grid
    ''' needs at least nine columns in this order. Setting AutoGenerateColumns to False during Load,
    ''' before any binding, keeps the designer's columns and stops every view column from being
    ''' added when Pesquisar binds.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            Me.dgv_Pesquisa.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgv_Pesquisa.Columns(2).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgv_Pesquisa.Columns(4).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgv_Pesquisa.Columns(6).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgv_Pesquisa.Columns(7).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            Me.dgv_Pesquisa.Columns(8).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight

            Me.dgv_Pesquisa.AutoGenerateColumns = False

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' The status bar tells the user what the text box expects for the selected field: a table code
    ''' or a table name.
    ''' </summary>
    Private Sub txt_Texto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Texto.GotFocus
        Try

            Call ComFocus(Me.txt_Texto, "", Campos.Outros)

            Select Case Me.cmb_Campos.SelectedIndex
                Case 0
                    Me.st_Pesquisa.Text = "Código da Tabela."

                Case 1 'Nome
                    Me.st_Pesquisa.Text = "Nome da Tabela."
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing the shared names after each close means a stale caller can never carry over.
    ''' Whichever form opens the dialog next must set Frm_Nome or Frm_Chamou again.
    ''' </summary>
    Private Sub frm_PesqTabela_Precos_Itens_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            'Limpa as Variaveis de Ambiente
            Frm_Nome = String.Empty
            Frm_Chamou = String.Empty

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' At form level, Enter is marked as handled and Escape closes the dialog. Searching and
    ''' selecting with Enter are done by the KeyDown handlers of the text box and the grid.
    ''' </summary>
    Private Sub frm_PesqTabela_Precos_Itens_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            Select Case Asc(e.KeyChar)
                Case 13
                    e.Handled = True
                Case 27
                    Me.Close()
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Handles this form's own Load event despite its name. Only the header alignment happens this
    ''' early; images, tips and combo values wait for Shown.
    ''' </summary>
    Private Sub frm_PesqEmpresa_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Alinha_Header()
    End Sub
    ''' <summary>
    ''' Enter in the search box always runs a search, even with empty text, and Get_Texto_Pesquisa
    ''' decides whether it goes ahead.
    ''' </summary>
    Private Sub txt_Texto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    Call Pesquisar()

            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Each typed character is replaced by what Numeros returns for the code field or Letras
    ''' returns for the name field. Numeros works on the character code, so its result is turned
    ''' back into a Char.
    ''' </summary>
    Private Sub txt_Texto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            Select Case Me.cmb_Campos.SelectedIndex
                Case 0
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                Case 1
                    e.KeyChar = Letras(e.KeyChar)
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A change of method reruns the search only when there is already text to search for.
    ''' </summary>
    Private Sub cmb_Metodo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try
            If Trim(Me.txt_Texto.Text) <> "" Then
                Call Pesquisar()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Matching by code has no prefix or contains choice, so the method combo is disabled for field
    ''' 0. Disabling it keeps its SelectedIndex, so an earlier "contains" still sends the filter
    ''' through Monta_Filtro_Like in Pesquisar. The text is cleared, and focus moves back so
    ''' GotFocus updates the status hint.
    ''' </summary>
    Private Sub cmb_Campos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            Select Case Me.cmb_Campos.SelectedIndex
                Case 0
                    Me.cmb_Metodo.Enabled = False
                Case Else
                    Me.cmb_Metodo.Enabled = True
            End Select

            Me.txt_Texto.Text = ""
            Me.txt_Texto.Focus()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Passes 1 to SemFocus as the text box loses focus. The meaning of that argument belongs to
    ''' SemFocus.
    ''' </summary>
    Private Sub txt_Texto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Texto.LostFocus
        Try
            Call SemFocus(Me.txt_Texto, 1)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The order matters here. The caller fallback must run before the combos are set, because
    ''' setting cmb_Campos fires its change handler, which clears the text. Setting cmb_Metodo after
    ''' that does not search, since the text is now blank. Both handlers fire only when the index
    ''' actually changes.
    ''' </summary>
    Private Sub frm_PesqTabela_Precos_Itens_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            Me.Carrega_Imagens()

            'Inicia as Dicas
            Call Dicas_BarraMenu(Me, Me.Nav_Bar)

            Call Carrega_Configuracoes_Formulario(Me)

            'Verifica Quem Chamou
            If Frm_Chamou = "" Then Frm_Chamou = Frm_Nome

            Me.cmb_Campos.SelectedIndex = Codigo_Campo

            ' X_Metodo is converted with Convert.ToInt32, so it must hold a value that converts to
            ' a valid combo index.
            Me.cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)


        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Pesquisar.Click
        Try
            Call Pesquisar()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' This button selects the single current row through Selecionar, not through Multi_Selecao.
    ''' </summary>
    Private Sub btn_MultiSelecao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_MultiSelecao.Click
        Try
            Call Selecionar()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' There is no Try here because Selecionar catches its own exceptions.
    ''' </summary>
    Private Sub dgv_Pesquisa_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgv_Pesquisa.DoubleClick
        Call Selecionar()
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try

            Select Case e.KeyCode
                Case Keys.Enter
                    Call Selecionar()
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the base table name and the view name used by Pesquisar to Informacao_Tabelas.
    ''' </summary>
    Private Sub btn_Informacao_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Informacao.Click
        Try
            Call Informacao_Tabelas(Me, "TBL_TABELA_PRECOS_ITENS", "SEL_TABELA_PRECOS_ITENS")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
End Class

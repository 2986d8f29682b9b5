''' <summary>
''' Lets the user search payment methods and send the chosen one back to the form that opened this
''' dialog. Pesquisar turns the text box and two combo boxes into a WHERE clause on
''' SEL_FINANCEIRO_FORMAS_PAGAMENTO, then binds the result to the grid and navigation bar through
''' one BindingSource. Selecionar reads the current grid row and writes it to the caller named in
''' frm_Chamou, then closes. Shown sets up the combos from Codigo_Campo and X_Metodo before any
''' search can run. FormClosed clears frm_Nome and frm_Chamou so the next opening starts with no
''' caller.
''' </summary>
Public Class frm_PesqForma_Pagamento

#Region "rotinas"

    '//Carrega Imagens Menu
    Private Sub Carrega_Imagens()

        Try

            ' The menu image list and the button icons come from frm_Principal.img_Menus by fixed
            ' index, so that list must hold at least 12 images.
            Nav_Bar.ImageList = frm_Principal.img_Menus   'Imagens do Menu 

            btn_Pesquisar.Image = frm_Principal.img_Menus.Images.Item(3)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images.Item(7)
            btn_MultiSelecao.Image = frm_Principal.img_Menus.Images.Item(11)
            btn_Sair.Image = frm_Principal.img_Menus.Images.Item(9)

        Catch ex As Exception

            ' Unlike the other methods, this one shows the error in a plain message box instead of
            ' passing it to Procedures.Trata_Erros.
            MsgBox(Err.Description)

        End Try

    End Sub

    '//Pesquisa Dados
    Private Sub Pesquisar()

        Try

            ' If no caller name was set, the form's own name from frm_Nome is used, so Selecionar
            ' still has a value to match against.
            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            Dim Sql_Filtro As String
            Dim Ds_Pesquisar As New DataSet
            Dim Bs_Pesquisar As New BindingSource

            ' Get_Texto_Pesquisa can stop the search before any SQL is built when it returns
            ' False.
            If Get_Texto_Pesquisa(txt_Texto, False) = False Then Exit Sub

            ' Every code is above zero, so this always-true base condition lets each later
            ' criterion be appended with " AND ".
            Sql_Filtro = "(SEL_FINANCEIRO_FORMAS_PAGAMENTO.CD_FORMA_PAGAMENTO > 0)"

            If Trim(txt_Texto.Text) <> "" Then
                Select Case cmb_Campos.SelectedIndex
                    ' Val reads only the leading number, so "12abc" gives "(CD_FORMA_PAGAMENTO
                    ' =12)". Text with no leading digits, such as "abc", gives 0, which the base
                    ' "> 0" condition rules out, so no rows come back.
                    Case 0 : Sql_Filtro = Sql_Filtro + " AND (CD_FORMA_PAGAMENTO =" + CLng(Val(txt_Texto.Text)).ToString() + ")"
                    Case 1

                        ' Method index 0 matches names that start with the text. Any other index
                        ' matches the text anywhere. Single quotes are doubled so a name like
                        ' O'Brien stays inside the SQL string literal.
                        If cmb_Metodo.SelectedIndex = 0 Then
                            Sql_Filtro = Sql_Filtro + " AND (DS_FORMA_PAGAMENTO Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                        Else
                            Sql_Filtro = Sql_Filtro + " AND (DS_FORMA_PAGAMENTO Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                        End If

                End Select
            End If

            ' When the contains method is active, Monta_Filtro_Like is given the filter built so
            ' far and its return value replaces it. cmb_Metodo is only disabled for code searches,
            ' so its index still applies here then.
            If cmb_Metodo.SelectedIndex = 1 Then Sql_Filtro = Monta_Filtro_Like(Sql_Filtro, txt_Texto)

            Dim Sql_Pesquisar As String = _
                "SELECT CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO " + _
                "FROM DBO.SEL_FINANCEIRO_FORMAS_PAGAMENTO " + _
                "WHERE (" + Sql_Filtro + ") " + _
                "ORDER BY CD_FORMA_PAGAMENTO"

            sta_Info.Text = "Aguarde... Pesquisando Dados."

            ' Loading_Fim runs only at the end of the normal path, after the grid is bound and any
            ' empty-result message is closed.
            Call Loading_Inicia()

            ' The table name passed here must match the name used for DataMember below, because
            ' the grid binds to that table.
            Call Set_Data_Pesquisa(Sql_Pesquisar, Ds_Pesquisar, "SEL_FINANCEIRO_FORMAS_PAGAMENTO", 0L)

            Bs_Pesquisar.DataSource = Ds_Pesquisar 'Fonte de Dados = Dataset
            Bs_Pesquisar.DataMember = Ds_Pesquisar.Tables("SEL_FINANCEIRO_FORMAS_PAGAMENTO").TableName 'Objeto de Consulta

            ' The navigation bar and the grid share this one BindingSource, so moving the record
            ' on the bar moves the grid's current row, which Selecionar then reads.
            Nav_Bar.BindingSource = Bs_Pesquisar
            dgv_Pesquisa.DataSource = Bs_Pesquisar


            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." + Chr(13) + "Verifique seus Critérios de Pesquisa.", vbInformation, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If

            Call Loading_Fim()

            Sql_Filtro = String.Empty
            Sql_Pesquisar = String.Empty

            sta_Info.Text = "Pronto."

        Catch ex As Exception

            Call Procedures.Trata_Erros(ex.Message + vbCrLf + _
            "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    'Multi Seleção
    Private Sub Multi_Selecao()

        Try

            'Somente Executa Ação se Houver Registros
            If (dgv_Pesquisa.RowCount > 0) Then

                sta_Info.Text = "Aguarde... Selecionando Dados."

                ' No caller value has an action here, so this routine only closes the form when
                ' rows exist. The MultiSeleção button calls Selecionar, not this method.
                Select Case frm_Chamou
                    Case ""

                End Select

                Me.Close()

            End If

        Catch ex As Exception

            Call Procedures.Trata_Erros(ex.Message + vbCrLf + _
            "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    '//Seleciona Dados Retornados da Pesquisa
    Private Sub Selecionar()

        Try

            'Somente Executa Ação se Houver Registros
            If (dgv_Pesquisa.RowCount > 0) Then

                sta_Info.Text = "Aguarde... Selecionando Dados."

                ' Each branch puts the current row's code and description into fields on the
                ' calling form's default instance. A caller name with no matching Case writes
                ' nothing, but the form still closes.
                Select Case frm_Chamou
                    Case "frm_Forma_Pagamento"

                        ' For frm_Forma_Pagamento the code is only stored in the shared
                        ' Codigo_Pesquisado, so that caller must read it after this dialog closes.
                        Codigo_Pesquisado = CLng(dgv_Pesquisa.CurrentRow.Cells("CD_FORMA_PAGAMENTO").Value)

                    Case "frm_Clientes"

                        frm_Clientes.txt_Forma_Pagamento.Text = CStr(dgv_Pesquisa.CurrentRow.Cells("CD_FORMA_PAGAMENTO").Value)
                        frm_Clientes.lbl_Forma_Pagamento.Text = CStr(dgv_Pesquisa.CurrentRow.Cells("DS_FORMA_PAGAMENTO").Value)

                        ' The error indicator on the caller's field is cleared with an empty
                        ' message, and TAB is then sent to move focus forward.
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, frm_Clientes.txt_Forma_Pagamento, "")
                        SendKeys.Send("{TAB}")

                    ' This caller name writes to the txtFormaPagamento/lblFormaPagamento pair on
                    ' frm_Financeiro_Baixa_Titulos, not txt_FrPagto, and does not clear the error
                    ' provider.
                    Case "frm_Financeiro_Baixa_Titulos_BaixaMultipla"

                        frm_Financeiro_Baixa_Titulos.txtFormaPagamento.Text = CStr(dgv_Pesquisa.CurrentRow.Cells("CD_FORMA_PAGAMENTO").Value)
                        frm_Financeiro_Baixa_Titulos.lblFormaPagamento.Text = CStr(dgv_Pesquisa.CurrentRow.Cells("DS_FORMA_PAGAMENTO").Value)
                        SendKeys.Send("{TAB}")

                    Case "frm_Financeiro_Baixa_Titulos"

                        frm_Financeiro_Baixa_Titulos.txt_FrPagto.Text = CStr(dgv_Pesquisa.CurrentRow.Cells("CD_FORMA_PAGAMENTO").Value)
                        frm_Financeiro_Baixa_Titulos.lbl_FrPagto.Text = CStr(dgv_Pesquisa.CurrentRow.Cells("DS_FORMA_PAGAMENTO").Value)

                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Baixa_Titulos.txt_FrPagto, "")
                        SendKeys.Send("{TAB}")

                    Case "frm_PesqFinanceiro_Baixa_Titulos"

                        frm_PesqFinanceiro_Baixa_Titulos.txt_FrPagto.Text = CStr(dgv_Pesquisa.CurrentRow.Cells("CD_FORMA_PAGAMENTO").Value)
                        frm_PesqFinanceiro_Baixa_Titulos.lbl_FrPagto.Text = CStr(dgv_Pesquisa.CurrentRow.Cells("DS_FORMA_PAGAMENTO").Value)

                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, frm_PesqFinanceiro_Baixa_Titulos.txt_FrPagto, "")
                        SendKeys.Send("{TAB}")

                End Select

                Me.Close()

            End If

        Catch ex As Exception

            Call Procedures.Trata_Erros(ex.Message + vbCrLf + _
            "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    '//Formata as colunas como CENTER
    Private Sub Alinha_Header()

        Try

            dgv_Pesquisa.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            ' This is set in Load, before any binding, so the grid shows only its predefined
            ' columns and not every column of the query result.
            dgv_Pesquisa.AutoGenerateColumns = False

        Catch ex As Exception

            Call Procedures.Trata_Erros(ex.Message + vbCrLf + _
            "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

#End Region

#Region "cliques"

    Private Sub frm_PesqForma_Pagamento_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        Try

            ' Both shared caller names are cleared here, so a later opening falls back to that
            ' form's own frm_Nome.
            frm_Nome = String.Empty
            frm_Chamou = String.Empty

        Catch ex As Exception

            Call Procedures.Trata_Erros(ex.Message + vbCrLf + _
            "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub frm_PesqForma_Pagamento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress

        Try

            ' The key character is compared with the Keys codes for Enter (13) and Esc (27). Enter
            ' is marked handled so it goes no further, and Esc closes the dialog.
            Select Case Asc(e.KeyChar)
                Case Keys.Enter
                    e.Handled = True
                Case Keys.Escape 'Sai com Esc
                    Me.Close()
            End Select

        Catch ex As Exception

            Call Procedures.Trata_Erros(ex.Message + vbCrLf + _
            "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub cmb_Metodo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Metodo.SelectedIndexChanged

        Try

            ' A method change searches again only when there is text, so an empty box never runs
            ' an unfiltered query from here.
            If Trim(txt_Texto.Text) <> "" Then Call Pesquisar()

        Catch ex As Exception

            Call Procedures.Trata_Erros(ex.Message + vbCrLf + _
            "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Campos.SelectedIndexChanged

        Try

            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' Code searches are exact matches, so the prefix/contains choice is disabled
                    ' for field 0.
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select

            ' Clearing the text is also why Shown can set cmb_Metodo right after cmb_Campos
            ' without starting a search.
            txt_Texto.Text = ""
            txt_Texto.Focus()

        Catch ex As Exception

            Call Procedures.Trata_Erros(ex.Message + vbCrLf + _
            "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub txt_Texto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Texto.KeyDown

        Try

            Select Case e.KeyCode
                Case Keys.Enter
                    Call Pesquisar()
            End Select

        Catch ex As Exception

            Call Procedures.Trata_Erros(ex.Message + vbCrLf + _
            "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub txt_Texto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Texto.KeyPress

        Try

            Select Case cmb_Campos.SelectedIndex
                ' Each typed character is replaced by what Numeros or Letras returns, depending on
                ' whether the code field or the name field is selected.
                Case 0 : e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                Case 1 : e.KeyChar = CChar(Letras(e.KeyChar))
            End Select

        Catch ex As Exception

            Call Procedures.Trata_Erros(ex.Message + vbCrLf + _
            "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try


    End Sub

    Private Sub txt_Texto_GotFocus(sender As Object, e As EventArgs) Handles txt_Texto.GotFocus

        Try

            Call Procedures.ComFocus(txt_Texto, "", 0)

            Select Case cmb_Campos.SelectedIndex
                ' A status-bar hint describes the field being searched.
                Case 0 : st_Pesquisa.Text = "Código da Forma de Pagamento."
                Case 1 : st_Pesquisa.Text = "Nome da Forma de Pagamento."
            End Select

        Catch ex As Exception

            Call Procedures.Trata_Erros(ex.Message + vbCrLf + _
            "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub frm_PesqForma_Pagamento_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' The header alignment and AutoGenerateColumns are set in Load, before Shown sets the
        ' combos and before any search binds data.
        Call Alinha_Header()

    End Sub

    Private Sub frm_PesqForma_Pagamento_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Try

            Call Carrega_Imagens()
            Call Procedures.Dicas_BarraMenu(Me, Nav_Bar)
            Call Procedures.Carrega_Configuracoes_Formulario(Me) 'Carrega Configurações dos Formulários

            If frm_Chamou = "" Then frm_Chamou = frm_Nome
            ' Setting cmb_Campos first runs its handler, which clears the text. The following
            ' cmb_Metodo change then finds no text and does not search.
            cmb_Campos.SelectedIndex = Codigo_Campo
            ' X_Metodo is converted to the method combo's index, where 0 means prefix and 1 means
            ' contains.
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)

        Catch ex As Exception

            Call Procedures.Trata_Erros(ex.Message + vbCrLf + _
            "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

#Region "foco"

    Private Sub txt_Texto_LostFocus(sender As Object, e As EventArgs) Handles txt_Texto.LostFocus

        Try

            Call Procedures.SemFocus(txt_Texto, 1)

        Catch ex As Exception

            Call Procedures.Trata_Erros(ex.Message + vbCrLf + _
            "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

#End Region

#Region "botões"

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click

        Try

            Call Pesquisar()

        Catch ex As Exception

            Call Procedures.Trata_Erros(ex.Message + vbCrLf + _
            "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub btn_MultiSelecao_Click(sender As Object, e As EventArgs) Handles btn_MultiSelecao.Click

        Try

            ' This button runs the single-row Selecionar, not Multi_Selecao.
            Call Selecionar()

        Catch ex As Exception

            Call Procedures.Trata_Erros(ex.Message + vbCrLf + _
            "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try


    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click

        Try

            Me.Close()

        Catch ex As Exception

            Call Procedures.Trata_Erros(ex.Message + vbCrLf + _
            "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

#End Region

#Region "grid"

    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick

        ' A double-click selects the current row. This handler has no Try of its own, but
        ' Selecionar catches its own errors.
        Call Selecionar()

    End Sub

    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown

        Try

            Select Case e.KeyCode

                Case Keys.Enter

                    ' Enter in the grid selects the current row, just like a double-click.
                    Call Selecionar()

            End Select

        Catch ex As Exception

            Call Procedures.Trata_Erros(ex.Message + vbCrLf + _
            "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

#End Region

#End Region

End Class

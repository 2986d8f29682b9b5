''' <summary>
''' Lets the user search service orders in the SEL_ORDEM_SERVICO view, browse the products or
''' services of the highlighted order, and hand the chosen order code back to the calling form.
''' Pesquisar builds a WHERE string from the session's branch and company, the period shown on the
''' main form, the field chosen in cmb_Campos, the match method in cmb_Metodo and the typed text. It
''' binds the result to dgv_Pesquisa and the navigation bar through one BindingSource. Row, tab and
''' click events then reload the detail grid for the visible tab. Selecionar writes the first cell
''' of the current row into the shared Codigo_Pesquisado for known callers and closes the form,
''' whose FormClosed handler clears the shared caller names.
''' </summary>
Public Class frm_PesqOrdem_Servico

    ''' <summary>
    ''' Holds the status code returned by Busca_Campo_Tabela; it is reassigned only on searches
    ''' opened from frm_Importar_Lancamentos and then excluded with CD_STATUS &lt;&gt; value.
    ''' </summary>
    Dim Filtro_Importacao As String

    ''' <summary>
    ''' Takes button and navigation bar icons by position from the main form's shared image list, so
    ''' those indexes must exist in img_Menus or the exception goes to Trata_Erros and the remaining
    ''' buttons get no image.
    ''' </summary>
    Private Sub Carrega_Imagens()

        Try

            Me.Nav_Bar.ImageList = frm_principal.img_Menus
            Me.btn_Pesquisar.Image = frm_principal.img_Menus.Images(3)
            Me.btn_Ajuda.Image = frm_principal.img_Menus.Images(7)
            Me.btn_MultiSelecao.Image = frm_principal.img_Menus.Images(11)
            Me.btn_Informacao.Image = frm_principal.img_Menus.Images(8)
            Me.btn_Sair.Image = frm_principal.img_Menus.Images(9)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the filter in a fixed order: base conditions, caller-specific exclusion, period,
    ''' field criterion, coupon flag, then the optional Monta_Filtro_Like pass. It runs the query,
    ''' binds the result and loads the detail grid of the visible tab.
    ''' </summary>
    Private Sub Pesquisar()

        Try

            ' Falls back to frm_Nome when no caller was recorded, so the caller-specific branch
            ' below still sees a name.
            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            Dim Variaveis As String
            Dim ComandoSQL As String

            Dim dsPack As New DataSet
            Dim Bind As New BindingSource

            ' Single quotes are removed because the text is spliced between quotes in the LIKE and
            ' equality literals below, where a quote would end the literal.
            txt_Texto.Text = Replace(txt_Texto.Text, "'", "")
            ' When Get_Texto_Pesquisa returns False, the search is abandoned before any filter is
            ' built or the grid is rebound.
            If Get_Texto_Pesquisa(txt_Texto, False) = False Then
                Exit Sub
            End If

            ' Every search keeps only positive order codes of the current branch and company, so a
            ' typed code of 0 can never match.
            Variaveis = "(CD_ORDEM > 0)"

            Variaveis = Variaveis & " AND " & "(CD_FILIAL = " & Codigo_Filial & ")" & " AND (CD_EMPRESA = " & Codigo_Empresa & ")"

            Select Case frm_Chamou
                Case "frm_Importar_Lancamentos"

                    Dim ds_Ordem_Servico As New DataSet
                    ' The configuration is read and its X_EXIBIR_OS_CANCELADA flag converted with
                    ' CBool; a value that CBool cannot convert raises an exception, which ends the
                    ' search in Trata_Erros.
                    ds_Ordem_Servico = Funcoes.Get_Configuracoes_OS()

                    If ds_Ordem_Servico.Tables.Count > 0 Then
                        If ds_Ordem_Servico.Tables(0).Rows.Count > 0 Then

                            Dim X_EXIBIR_OS_CANCELADA As Boolean = CBool(ds_Ordem_Servico.Tables(0).Rows(0)("X_EXIBIR_OS_CANCELADA").ToString)

                        End If
                    End If

                    frm_principal.st_Status.Text = "Aguarde... Buscando Status de Agrupamento."
                    Application.DoEvents()

                    'Cria um filtro para não pesquisar os Status de Agrupamento.
                    Filtro_Importacao = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_STATUS", "TBL_STATUS",
                                       "X_AGRUPAMENTO = 1", "", "", False)
                    ' An empty lookup result adds no status exclusion, so every status stays
                    ' visible.
                    If Filtro_Importacao <> "" Then
                        Variaveis = Variaveis & " AND (CD_STATUS <> " & Filtro_Importacao & ")"
                    End If

            End Select


            ' The period is read from the main form's status text: characters 1 to 10 as the start
            ' date and from character 14 onward as the end date, so a ten-character date, a
            ' three-character separator and a second date. When either part fails IsDate, no date
            ' condition is added.
            If IsDate(Mid(frm_principal.st_Periodo.Text, 1, 10)) And IsDate(Mid(frm_principal.st_Periodo.Text, 14, 24)) Then
                ' BETWEEN is inclusive on both ends; each date is reformatted to yyyy-MM-dd before
                ' CONVERT with style 102 turns it back into a DATETIME.
                Variaveis = Variaveis & " AND " &
                    "(DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(Mid(frm_principal.st_Periodo.Text, 1, 10)), "yyyy-MM-dd") &
                    "', 102) AND CONVERT(DATETIME, '" & Format(CDate(Mid(frm_principal.st_Periodo.Text, 14, 24)), "yyyy-MM-dd") & "', 102))"
            End If

            If Trim(txt_Texto.Text) <> "" Then
                ' The case numbers are cmb_Campos positions and must stay in step with the hints
                ' in txt_Texto_GotFocus, the key filters in txt_Texto_KeyPress and the method
                ' toggle in cmb_Campos_SelectedIndexChanged.
                Select Case cmb_Campos.SelectedIndex

                    Case 0 ' CÓDIGO
                        ' Val reads only the leading number, so "12a" searches code 12 and a
                        ' non-numeric text gives 0, which the CD_ORDEM > 0 base condition never
                        ' returns.
                        Variaveis = Variaveis & " AND (CD_ORDEM =" & Val(txt_Texto.Text) & ")"

                    Case 1 ' CLIENTE
                        ' Method index 0 matches text at the start of the column (LIKE 'abc%');
                        ' any other index matches it anywhere (LIKE '%abc%'). The same pattern
                        ' repeats for each text field below.
                        If cmb_Metodo.SelectedIndex = 0 Then
                            Variaveis = Variaveis & " AND (DS_ENTIDADE_CLIENTE Like '" & txt_Texto.Text & "%')"
                        Else
                            Variaveis = Variaveis & " AND (DS_ENTIDADE_CLIENTE Like '%" & txt_Texto.Text & "%')"
                        End If

                    Case 2 ' STATUS
                        Variaveis = Variaveis & " AND (CD_STATUS =" & Val(txt_Texto.Text) & ")"

                    Case 3 ' PLACA
                        If cmb_Metodo.SelectedIndex = 0 Then
                            Variaveis = Variaveis & " AND (NR_PLACA Like '" & txt_Texto.Text & "%')"
                        Else
                            Variaveis = Variaveis & " AND (NR_PLACA Like '%" & txt_Texto.Text & "%')"
                        End If

                    Case 4 ' NOTA FISCAL DE ENTRADA
                        ' The entry invoice number is compared as an exact string, so leading
                        ' zeros typed by the user must match the stored value.
                        Variaveis = Variaveis & " AND (NR_DOCUMENTO_ENTRADA = '" & txt_Texto.Text & "')"

                    Case 5 ' OBSERVAÇÕES
                        If cmb_Metodo.SelectedIndex = 0 Then
                            Variaveis = Variaveis & " AND (DS_OBS Like '" & txt_Texto.Text & "%')"
                        Else
                            Variaveis = Variaveis & " AND (DS_OBS Like '%" & txt_Texto.Text & "%')"
                        End If

                    Case 6  ' SITUAÇÃO DA ORDEM DE SERVIÇO
                        If cmb_Metodo.SelectedIndex = 0 Then
                            Variaveis = Variaveis & " AND (DS_STATUS_SITUACAO Like '" & txt_Texto.Text & "%')"
                        Else
                            Variaveis = Variaveis & " AND (DS_STATUS_SITUACAO Like '%" & txt_Texto.Text & "%')"
                        End If

                    Case 7  ' SÉRIE
                        If cmb_Metodo.SelectedIndex = 0 Then
                            Variaveis = Variaveis & " AND (NR_SERIE Like '" & txt_Texto.Text & "%')"
                        Else
                            Variaveis = Variaveis & " AND (NR_SERIE Like '%" & txt_Texto.Text & "%')"
                        End If

                    Case 8  ' EQUIPAMENTO
                        If cmb_Metodo.SelectedIndex = 0 Then
                            Variaveis = Variaveis & " AND (DS_EQUIPAMENTO Like '" & txt_Texto.Text & "%')"
                        Else
                            Variaveis = Variaveis & " AND (DS_EQUIPAMENTO Like '%" & txt_Texto.Text & "%')"
                        End If

                    Case 9  ' DATA DE EMISSÃO
                        ' Format_Data validates the typed date; when its result converts to False,
                        ' the search stops without touching the grid.
                        If Not CBool(Format_Data(txt_Texto, txt_Texto.Text)) Then
                            Exit Sub
                        End If
                        Variaveis = Variaveis & " AND DT_EMISSAO = CONVERT(DATETIME, '" & Format(CDate(txt_Texto.Text), "yyyy-MM-dd") & "', 102)"

                    Case 10  ' CNPJ DO CLIENTE
                        ' The stored CNPJ is passed through the database function before
                        ' comparison, so the typed text is compared against that cleaned form
                        ' rather than the raw column.
                        Variaveis = Variaveis & " AND (DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ_CLIENTE) = '" & txt_Texto.Text & "')"

                    Case 11  ' RENAVAM 
                        If cmb_Metodo.SelectedIndex = 0 Then
                            Variaveis = Variaveis & " AND (NR_RENAVAM Like '" & txt_Texto.Text & "%')"
                        Else
                            Variaveis = Variaveis & " AND (NR_RENAVAM Like '%" & txt_Texto.Text & "%')"
                        End If

                    Case 12 ' CLIENTE DIGITADO
                        If cmb_Metodo.SelectedIndex = 0 Then
                            Variaveis = Variaveis & " AND (DS_CLIENTE Like '" & txt_Texto.Text & "%')"
                        Else
                            Variaveis = Variaveis & " AND (DS_CLIENTE Like '%" & txt_Texto.Text & "%')"
                        End If

                End Select

            End If

            ' Added after all user criteria, so every search, whatever the field, also drops
            ' orders whose X_PERMITIR_GERAR_CUPOM is set to anything other than 1 or NULL.
            Variaveis = Variaveis & " AND (X_PERMITIR_GERAR_CUPOM = 1 OR X_PERMITIR_GERAR_CUPOM IS NULL) "

            ' Runs on the whole filter string whenever method index 1 is selected; disabling
            ' cmb_Metodo for exact-match fields does not change its SelectedIndex, so this still
            ' runs for them.
            If cmb_Metodo.SelectedIndex = 1 Then
                Variaveis = Monta_Filtro_Like(Variaveis, txt_Texto)
            End If

            ' With search text the view is read with SELECT *; without it an explicit column list
            ' is used. Both share the same WHERE clause and newest-first order.
            If Trim(txt_Texto.Text) <> "" Then
                ComandoSQL = "SELECT * FROM " &
                "DBO.SEL_ORDEM_SERVICO " &
                "WHERE " &
                "(" & Variaveis & ") ORDER BY CD_ORDEM DESC"
            Else
                ComandoSQL = "SELECT CD_ORDEM, CD_USUARIO, CD_USUARIOAT, CD_STATUS, DS_ENTIDADE_CLIENTE, DT_CADASTRO, DT_ATUALIZACAO, CD_CLIENTE, " &
                                "CD_CARTEIRA, CD_FORMA_PAGAMENTO, DT_EMISSAO, CD_EQUIPAMENTO, CD_MARCA, CD_MODELO, DS_CLIENTE, DS_CONTATO, DS_OBS, DT_GARANTIA, " &
                                "DT_ENTREGA, HR_ENTREGA, NR_TELEFONE, X_ENVIAR, DS_LOGIN, DS_LOGINAT, DS_STATUS, DS_CARTEIRA, DS_FORMA_PAGAMENTO, DS_EQUIPAMENTO, DS_MARCA, " &
                                "DS_MODELO, NR_SERIE, VL_TOTAL, CD_EMPRESA, CD_FILIAL, DS_EMPRESA, DS_LOGOMARCA, DS_FANTASIA_FILIAL, DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, " &
                                "DS_LETRA_FILIAL, NR_CEP_FILIAL, NR_CAIXAPOSTAL_FILIAL, NR_NUMERO_FILIAL, DS_HOME_PAGE_FILIAL, DS_EMAIL_FILIAL, NR_DDD_FILIAL, " &
                                "NR_TELEFONE_FILIAL, NR_FAX_FILIAL, NR_CPFCNPJ_FILIAL, NR_IE_FILIAL, DS_CIDADE_FILIAL, DS_UF_FILIAL, DS_ENDERECO_CLIENTE, DS_BAIRRO_CLIENTE, " &
                                "DS_LETRA_CLIENTE, DS_ENTIDADE_CLIENTE, NR_CEP_CLIENTE, NR_CAIXAPOSTAL_CLIENTE, NR_NUMERO_CLIENTE, DS_COMPLEMENTO_CLIENTE, " &
                                "DS_HOME_PAGE_CLIENTE, DS_EMAIL_CLIENTE, DS_CIDADE_CLIENTE, DS_UF_CLIENTE, NR_TELEFONE_CLIENTE, NR_CPFCNPJ_CLIENTE, NR_ITENS, NR_ANO_FABRICACAO, " &
                                "NR_ANO_MODELO, NR_PLACA, NR_RENAVAM, NR_QUILOMETRAGEM, NR_CUPOM_FISCAL, DS_FILIAL, HR_INICIO, CD_VENDEDOR, DS_VENDEDOR, NR_IE_CLIENTE, " &
                                "CD_NOTA_ENTRADA, NR_DOCUMENTO_ENTRADA, VL_DESCONTO, VL_DESCONTO_ITEM, CD_STATUS_SITUACAO, DS_STATUS_SITUACAO, PR_DESCONTO, DS_OBS_INTERNA, " &
                                "VL_PRODUTOS, VL_SERVICOS, CD_ORDEM_CODBARRA, CD_VEICULO, DS_VEICULO FROM DBO.SEL_ORDEM_SERVICO WHERE " &
                                "(" & Variaveis & ") ORDER BY CD_ORDEM DESC"
            End If

            st_Pesquisa.Text = "Aguarde... Pesquisando Dados."
            Application.DoEvents()

            Call Loading_Inicia()
            ' The result lands in a table named SEL_ORDEM_SERVICO inside dsPack; the DataMember
            ' below looks it up by that name.
            Call Set_Data_Pesquisa(ComandoSQL, dsPack, "SEL_ORDEM_SERVICO", 0)

            Bind.DataSource = dsPack
            Bind.DataMember = dsPack.Tables("SEL_ORDEM_SERVICO").TableName
            ' The navigation bar and the grid share one BindingSource, so moving with the bar
            ' moves the grid's current row and fires SelectionChanged.
            Nav_Bar.BindingSource = Bind
            dgv_Pesquisa.DataSource = Bind

            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & Chr(13) &
                       "Verifique seus Critérios de Pesquisa.", vbInformation, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()

                ' With rows found, the detail grid of the visible tab is loaded for the current
                ' row; the literal tab captions decide which one, so renaming a tab stops its
                ' refresh.
                Select Case tab_Principal.SelectedTab.Text

                    Case "Produtos"
                        Call Pesquisar_Itens()

                    Case "Serviços"
                        Call Pesquisar_Servicos()

                End Select

            End If

            Call Loading_Fim()

            Variaveis = String.Empty
            ComandoSQL = String.Empty
            st_Pesquisa.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Loads the product lines of the order in dgv_Pesquisa's current row into dgv_Pesquisa_Itens.
    ''' </summary>
    Private Sub Pesquisar_Itens()
        Try
            Dim Variaveis As String
            Dim ComandoSQL As String

            Dim dsPack As New DataSet
            Dim Bind As New BindingSource

            ' With no order rows the filter uses code 0, which the main search never returns
            ' because it keeps only CD_ORDEM > 0.
            If dgv_Pesquisa.RowCount <= 0 Then
                Variaveis = "(CD_ORDEM = 0)"
            Else
                Variaveis = "(CD_ORDEM = " & dgv_Pesquisa.CurrentRow.Cells.Item("CD_ORDEM").Value & ")"
            End If

            ' VL_LIQUIDO is derived per line as total minus discount, for example 100.00 - 15.00 =
            ' 85.00.
            ComandoSQL = "SELECT CD_ITEM, CD_MATERIAL, DS_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_DESCONTO, (VL_TOTAL - VL_DESCONTO) AS VL_LIQUIDO " &
                "FROM " &
                "DBO.TBL_ORDEM_SERVICO_ITENS " &
                "WHERE " &
                "(" & Variaveis & ") ORDER BY CD_ORDEM"

            st_Pesquisa.Text = "Aguarde... Pesquisando Itens."
            Application.DoEvents()

            Call Set_Data_Pesquisa(ComandoSQL, dsPack, "TBL_ORDEM_SERVICO_ITENS", 0)

            Bind.DataSource = dsPack
            Bind.DataMember = dsPack.Tables("TBL_ORDEM_SERVICO_ITENS").TableName
            dgv_Pesquisa_Itens.DataSource = Bind

            Variaveis = String.Empty
            ComandoSQL = String.Empty
            st_Pesquisa.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the service lines of the current order into dgv_Pesquisa_Servico, following the same
    ''' pattern as Pesquisar_Itens.
    ''' </summary>
    Private Sub Pesquisar_Servicos()
        Try
            Dim Variaveis As String
            Dim ComandoSQL As String

            Dim dsPack As New DataSet
            Dim Bind As New BindingSource

            If dgv_Pesquisa.RowCount <= 0 Then
                Variaveis = "(CD_ORDEM = 0)"
            Else
                Variaveis = "(CD_ORDEM = " & dgv_Pesquisa.CurrentRow.Cells.Item("CD_ORDEM").Value & ")"
            End If

            ' The unit is the constant 'UN' for every service row, and no ORDER BY is given, so
            ' row order is whatever the database returns.
            ComandoSQL = "SELECT CD_SERVICO, DS_SERVICO, 'UN' AS DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL " &
                "FROM " &
                "DBO.TBL_ORDEM_SERVICO_SERVICOS " &
                "WHERE " &
                "(" & Variaveis & ")"

            st_Pesquisa.Text = "Aguarde... Pesquisando Serviços."
            Application.DoEvents()

            Call Set_Data_Pesquisa(ComandoSQL, dsPack, "TBL_ORDEM_SERVICO_SERVICOS", 0)

            Bind.DataSource = dsPack
            Bind.DataMember = dsPack.Tables("TBL_ORDEM_SERVICO_SERVICOS").TableName
            dgv_Pesquisa_Servico.DataSource = Bind

            Variaveis = String.Empty
            ComandoSQL = String.Empty
            st_Pesquisa.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Multi_Selecao()

        Try
            ' An empty grid returns without closing the form.
            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            st_Pesquisa.Text = "Aguarde... Selecionando Dados."

            Select Case frm_Chamou
                Case "frm_Importar_Lancamentos"
            End Select

            Me.Close()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Used by the select button, double-click and Enter on the grid; it stores the first cell of
    ''' the current row in the shared Codigo_Pesquisado for the three listed callers and then closes
    ''' the form in every case.
    ''' </summary>
    Private Sub Selecionar()

        Try
            ' Nothing is stored and the form stays open when the grid is empty.
            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            st_Pesquisa.Text = "Aguarde... Selecionando Dados."

            ' For any caller not listed here the form still closes, and Codigo_Pesquisado keeps
            ' whatever value it already had.
            Select Case frm_Chamou

                Case "frm_Ordem_Servico"
                    Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells(0).Value

                Case "frm_Custos_Desdobramentos"
                    Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells(0).Value

                Case "frm_Importar_DAV_OS"
                    Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells(0).Value

            End Select

            Me.Close()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Runs on Load, before the first bind. Each column name must exist in the designer; a missing
    ''' one throws, and the alignments after it are skipped.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            dgv_Pesquisa.Columns("CD_ORDEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("VL_TOTAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa.Columns("CD_EQUIPAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            ' With AutoGenerateColumns off, binding shows only designer-defined columns, so the
            ' extra fields returned by SELECT * do not appear as new columns.
            dgv_Pesquisa.AutoGenerateColumns = False

            dgv_Pesquisa_Itens.Columns("CD_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa_Itens.Columns("CD_MATERIAL_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa_Itens.Columns("NR_QUANTIDADE_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa_Itens.Columns("VL_UNITARIO_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa_Itens.Columns("VL_TOTAL_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa_Itens.AutoGenerateColumns = False

            dgv_Pesquisa_Servico.Columns("CD_SERVICO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa_Servico.Columns("NR_QUANTIDADE_SERVICO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa_Servico.Columns("VL_UNITARIO_SERVICO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa_Servico.Columns("VL_TOTAL_SERVICO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa_Servico.AutoGenerateColumns = False

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a hint in the status bar for the chosen search field each time the text box gains
    ''' focus; ComFocus here pairs with SemFocus in LostFocus.
    ''' </summary>
    Private Sub txt_Texto_GotFocus(sender As Object, e As EventArgs) Handles txt_Texto.GotFocus

        Try
            ComFocus(txt_Texto, "", 0)

            Select Case cmb_Campos.SelectedIndex

                Case 0 ' CÓDIGO
                    st_Pesquisa.Text = "Código da Ordem de Serviço."

                Case 1 ' CLIENTE
                    st_Pesquisa.Text = "Nome do Cliente."

                Case 2 ' STATUS
                    st_Pesquisa.Text = "Código do Status."

                Case 3 ' PLACA
                    st_Pesquisa.Text = "Número da Placa."

                Case 4 ' NOTA FISCAL DE ENTRADA
                    st_Pesquisa.Text = "Número da Nota Fiscal de Entrada."

                Case 5 ' OBSERVAÇÕES
                    st_Pesquisa.Text = "Observações."

                Case 6  ' SITUAÇÃO DA ORDEM DE SERVIÇO
                    st_Pesquisa.Text = "Situação da Ordem de Serviço."

                Case 7 ' SÉRIE DO EQUIPAMENTO
                    st_Pesquisa.Text = "Número de Série do Equipameto."

                Case 8 ' EQUIPAMENTO
                    st_Pesquisa.Text = "Nome do Equipamento."

                Case 9 ' DATA DE EMISSÃO
                    st_Pesquisa.Text = "Data de Emissão."

                Case 10 ' CNPJ DO CLIENTE
                    st_Pesquisa.Text = "CNPJ do Cliente."

                Case 11 ' RENAVAM
                    st_Pesquisa.Text = "Renavam do Equipamento."

                Case 12 ' CLIENTE DIGITADO
                    st_Pesquisa.Text = "Cliente Digitado."

            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Clearing the shared caller names means the next opening starts with no caller unless one is
    ''' set again before the form is shown.
    ''' </summary>
    Private Sub frm_PesqOrdem_Servico_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        Try
            frm_Nome = String.Empty
            frm_Chamou = String.Empty
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try


    End Sub

    Private Sub frm_PesqOrdem_Servico_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' The search shortcut fires only without Shift.
            If (e.KeyCode = Cd_Pesquisar And e.Shift = False) Then
                e.Handled = False
                Call Pesquisar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqOrdem_Servico_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Asc gives the character code, which is compared against Keys values: Enter is 13
            ' (carriage return) and Escape is 27. Enter is marked handled and Escape closes the
            ' form.
            Select Case Asc(e.KeyChar)
                Case Keys.Enter
                    e.Handled = True
                Case Keys.Escape
                    Me.Close()
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            ' Enter in the text box starts a search directly.
            If e.KeyCode = Keys.Enter Then
                Call Pesquisar()
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Each keystroke is passed through Numeros for code, status, invoice, date and CNPJ, and
    ''' through Letras for the other fields; the returned character replaces the typed one.
    ''' </summary>
    Private Sub txt_Texto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            Select Case cmb_Campos.SelectedIndex

                Case 0 ' CÓDIGO
                    ' The key is converted to its numeric code for Numeros, and the result is
                    ' converted back into a Char.
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

                Case 1 ' CLIENTE
                    e.KeyChar = Letras(e.KeyChar)

                Case 2 ' STATUS
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

                Case 3 ' PLACA
                    e.KeyChar = Letras(e.KeyChar)

                Case 4 ' NOTA FISCAL DE ENTRADA
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

                Case 9  ' DATA DE EMISSÃO
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

                Case 10  ' CNPJ DO CLIENTE
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

                Case Else
                    e.KeyChar = Letras(e.KeyChar)

            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Changing the match method re-runs the search only when text is present, so an empty box does
    ''' not trigger a full listing.
    ''' </summary>
    Private Sub cmb_Metodo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Metodo.SelectedIndexChanged

        Try
            If Trim(txt_Texto.Text) <> "" Then
                Call Pesquisar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Campos.SelectedIndexChanged

        Try
            ' The method selector is disabled for code, entry invoice and CNPJ, whose criteria are
            ' built with = and ignore prefix/contains.
            Select Case cmb_Campos.SelectedIndex

                Case 0 ' CÓDIGO
                    cmb_Metodo.Enabled = False

                Case 4 ' NOTA FISCAL DE ENTRADA
                    cmb_Metodo.Enabled = False

                Case 10 ' CNPJ CLIENTE
                    cmb_Metodo.Enabled = False

                Case Else
                    cmb_Metodo.Enabled = True


            End Select

            ' Clearing the text makes the previous criterion unusable for the new field; focusing
            ' the box fires GotFocus, which updates the hint.
            txt_Texto.Text = ""
            txt_Texto.Focus()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_LostFocus(sender As Object, e As EventArgs) Handles txt_Texto.LostFocus
        Call SemFocus(txt_Texto, 1)
    End Sub

    ''' <summary>
    ''' Load runs before Shown, so headers are aligned and AutoGenerateColumns is turned off before
    ''' any search binds data.
    ''' </summary>
    Private Sub frm_PesqOrdem_Servico_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call Alinha_Header()
    End Sub

    ''' <summary>
    ''' Applies images, tooltips and saved form settings, then restores the shared default field and
    ''' method.
    ''' </summary>
    Private Sub frm_PesqOrdem_Servico_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        Try
            Call Carrega_Imagens()
            Call Dicas_BarraMenu(Me, Nav_Bar)
            Call Carrega_Configuracoes_Formulario(Me)

            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            ' Setting these indexes raises SelectedIndexChanged when the value differs. The field
            ' handler clears the text first, so the method handler then finds it empty and does
            ' not search.
            cmb_Campos.SelectedIndex = Codigo_Campo
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub


    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            Call Pesquisar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_MultiSelecao_Click(sender As Object, e As EventArgs) Handles btn_MultiSelecao.Click
        Try
            Call Selecionar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            Me.Close()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Clicking the order grid refreshes the detail grid of the visible tab for the current row.
    ''' </summary>
    Private Sub dgv_Pesquisa_Click(sender As Object, e As EventArgs) Handles dgv_Pesquisa.Click
        If dgv_Pesquisa.RowCount = 0 Then
            Exit Sub
        End If

        Select Case tab_Principal.SelectedTab.Text

            Case "Produtos"
                Call Pesquisar_Itens()

            Case "Serviços"
                Call Pesquisar_Servicos()

        End Select
    End Sub

    ''' <summary>
    ''' Double-click has the same effect as the select button.
    ''' </summary>
    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        Call Selecionar()
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            ' Enter on the grid selects the current order, while Enter in the text box searches.
            If e.KeyCode = Keys.Enter Then
                Call Selecionar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click

        Try
            ' Passes both the base table and the view the search reads from.
            Informacao_Tabelas(Me, "TBL_ORDEM_SERVICO", "SEL_ORDEM_SERVICO")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Keeps the detail grid in step with the current order, including moves made through the
    ''' navigation bar, since both share the BindingSource.
    ''' </summary>
    Private Sub dgv_Pesquisa_SelectionChanged(sender As Object, e As EventArgs) Handles dgv_Pesquisa.SelectionChanged

        If dgv_Pesquisa.RowCount = 0 Then
            Exit Sub
        End If

        Select Case tab_Principal.SelectedTab.Text

            Case "Produtos"
                Call Pesquisar_Itens()

            Case "Serviços"
                Call Pesquisar_Servicos()

        End Select

    End Sub

    Private Sub dgv_Pesquisa_CellFormatting(ByVal sender As Object,
                                            ByVal e As DataGridViewCellFormattingEventArgs) Handles dgv_Pesquisa.CellFormatting

        Try
            ' Define a cor da linha conforme o Status.
            If dgv_Pesquisa.Columns(e.ColumnIndex).Name = "CD_STATUS" Then
                ' Null cells are skipped before ToString is called.
                If Not e.Value Is Nothing Then
                    Dim Cd_Status As String = e.Value.ToString()
                    Select Case Cd_Status

                        Case "2" 'FATURADO
                            dgv_Pesquisa.Rows(e.RowIndex).DefaultCellStyle.BackColor = SystemColors.ButtonFace

                        Case "4" 'CANCELADO
                            dgv_Pesquisa.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.MistyRose

                    End Select
                End If
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Switching tabs loads the newly visible detail grid, since only the visible one is refreshed
    ''' on row changes.
    ''' </summary>
    Private Sub tab_Principal_Click(sender As Object, e As EventArgs) Handles tab_Principal.Click

        If dgv_Pesquisa.RowCount = 0 Then
            Exit Sub
        End If

        Select Case tab_Principal.SelectedTab.Text

            Case "Produtos"
                Call Pesquisar_Itens()

            Case "Serviços"
                Call Pesquisar_Servicos()

        End Select
    End Sub

End Class

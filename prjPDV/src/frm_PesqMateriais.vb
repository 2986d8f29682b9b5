' Searches the material catalogue for the current branch and hands the chosen row back to
' whichever form opened this search. Variaveis.frm_Chamou names that caller: Pesquisar uses it for
' caller-specific filters, Selecionar uses it to decide which caller controls to fill, and
' FormClosed empties it again. Pesquisar builds a WHERE clause from the chosen field (cmb_Campos),
' the match mode (cmb_Metodo) and the typed text, fills Ds_Pesquisa, and binds it through
' Bs_Pesquisa to both the grid and the navigator. Selecionar and Multi_Selecao read the grid's
' current or selected rows and write into the caller's default form instance, running extra
' lookups for invoice items, and then close this form. Load reads one configuration flag, and
' Shown restores the last field and mode and may start a search at once.
Imports System.Text
Imports System.Windows.Forms
Imports ADODB

''' <summary>
''' Every method and handler sends its exceptions to Procedures.Trata_Erros with the method name,
''' with three exceptions: Carrega_Imagens shows Err.Description in a message box, Load has no
''' handler, and the grid double-click relies on Selecionar's own handler.
''' </summary>
Public Class frm_PesqMateriais

#Region "Declaracoes"
    ''' <summary>
    ''' Reused by every search. Pesquisar clears it before refilling, so the table
    ''' SEL_MATERIAIS_PESQUISA keeps its schema while its rows are replaced.
    ''' </summary>
    Dim Ds_Pesquisa As New DataSet
    ''' <summary>
    ''' A single binding source shared by the grid and Nav_Bar. Moving in the navigator therefore
    ''' moves the grid's current row, which is the row Selecionar reads.
    ''' </summary>
    Dim Bs_Pesquisa As New BindingSource

    ''' <summary>
    ''' Loaded in Load from the PDV configuration. When True, choosing a product for frm_Principal
    ''' leaves that form's search label as it is instead of resetting it through
    ''' DefinirLabelPesquisa.
    ''' </summary>
    Private _permanecerPesquisa As Boolean
#End Region

#Region "Metodos"

    ''' <summary>
    ''' Called from Shown. Button icons are taken by fixed position from frm_Principal's image list,
    ''' so reordering that list changes the icons shown here.
    ''' </summary>
    Private Sub Carrega_Imagens()

        Try

            Me.Nav_Bar.ImageList = frm_Principal.img_Menus
            Me.btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            Me.btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            Me.btn_MultiSelecao.Image = frm_Principal.img_Menus.Images(11)
            Me.btn_Sair.Image = frm_Principal.img_Menus.Images(9)

        Catch ex As Exception
            ' Err.Description describes the exception caught here, because the Visual Basic Err
            ' object is filled when a Catch block is entered.
            MsgBox(Err.Description)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the filter from the caller, search field, match mode and typed text, runs the query
    ''' into Ds_Pesquisa and rebinds the grid. It is started by Enter in the text box, the search
    ''' button, a change of match mode while text is present, and by Shown when the PAF-ECF caller
    ''' pre-fills a description.
    ''' </summary>
    Private Sub Pesquisar()

        Try

            ' Falls back to frm_Nome when no caller was recorded, the same fallback Shown uses, so
            ' the caller-specific case below still finds a name.
            If Variaveis.frm_Chamou = "" Then
                Variaveis.frm_Chamou = Variaveis.frm_Nome
            End If

            ' This runs before the text check below, so even a search that stops there leaves the
            ' grid empty.
            Ds_Pesquisa.Clear()

            Dim strCriterio As StringBuilder = New StringBuilder()

            ' Base filter for every search: a positive code, the current branch, flagged for
            ' display in the PDV, and active. Codigo_Filial is concatenated as it stands, so
            ' branch 3 gives (CD_FILIAL = 3).
            strCriterio.AppendLine("(CD_MATERIAL > 0) AND (CD_FILIAL = " & Variaveis.Codigo_Filial & ") AND (X_EXIBIR_PDV = 1) AND (X_ATIVO = 1)")

            Select Case Variaveis.frm_Chamou
                ' For this caller, services are excluded, and the caller's product code and label
                ' are blanked before anything else. A previous choice therefore does not survive a
                ' new search, even one that stops at the text check.
                Case "frm_Registros_PAF_ECF"
                    strCriterio.AppendLine(" AND (X_SERVICO = 0)")
                    frm_Registros_PAF_ECF.txt_Produto.Text = ""
                    frm_Registros_PAF_ECF.lbl_Produto.Text = ""
            End Select

            ' When Funcoes.Get_Texto_Pesquisa returns False, the method stops here, before the
            ' status text, loading indicator or query are touched.
            If Funcoes.Get_Texto_Pesquisa(txt_Texto, False) = False Then
                Exit Sub
            End If

            ' Single quotes are doubled so the text stays inside the SQL literal; for example
            ' O'BRIEN becomes O''BRIEN. Field 0 does not use this value and converts the raw text
            ' with Val instead.
            Dim strValor As String = Replace(txt_Texto.Text, "'", "''")

            ' With blank text no field filter is added, and every material that passes the base
            ' and branch filters is listed.
            If Trim(txt_Texto.Text) <> "" Then
                Select Case cmb_Campos.SelectedIndex
                    Case 0
                        ' Val reads leading digits only. '12AB' gives 12, and 'AB' gives 0, which
                        ' together with CD_MATERIAL > 0 returns no rows.
                        strCriterio.AppendLine(" AND (CD_MATERIAL =" & Val(txt_Texto.Text) & ")")
                    Case 1
                        ' Match mode 0 anchors the text at the start (ABC%); any other mode finds
                        ' it anywhere (%ABC%). Fields 2 to 8 follow the same pattern on their own
                        ' columns.
                        If cmb_Metodo.SelectedIndex = 0 Then
                            strCriterio.AppendLine(" AND (DS_MATERIAL Like '" & strValor & "%')")
                        Else
                            strCriterio.AppendLine(" AND (DS_MATERIAL Like '%" & strValor & "%')")
                        End If
                    Case 2
                        If cmb_Metodo.SelectedIndex = 0 Then
                            strCriterio.AppendLine(" AND (DS_MATERIAL_NF Like '" & strValor & "%')")
                        Else
                            strCriterio.AppendLine(" AND (DS_MATERIAL_NF Like '%" & strValor & "%')")
                        End If
                    Case 3
                        If cmb_Metodo.SelectedIndex = 0 Then
                            strCriterio.AppendLine(" AND (CD_CODBARRA Like '" & strValor & "%')")
                        Else
                            strCriterio.AppendLine(" AND (CD_CODBARRA Like '%" & strValor & "%')")
                        End If
                    Case 4
                        If cmb_Metodo.SelectedIndex = 0 Then
                            strCriterio.AppendLine(" AND (CD_IDENTIFICACAO Like '" & strValor & "%')")
                        Else
                            strCriterio.AppendLine(" AND (CD_IDENTIFICACAO Like '%" & strValor & "%')")
                        End If
                    Case 5
                        If cmb_Metodo.SelectedIndex = 0 Then
                            strCriterio.AppendLine(" AND (DS_SUBGRUPO Like '" & strValor & "%')")
                        Else
                            strCriterio.AppendLine(" AND (DS_SUBGRUPO Like '%" & strValor & "%')")
                        End If
                    Case 6
                        If cmb_Metodo.SelectedIndex = 0 Then
                            strCriterio.AppendLine(" AND (DS_MARCA Like '" & strValor & "%')")
                        Else
                            strCriterio.AppendLine(" AND (DS_MARCA Like '%" & strValor & "%')")
                        End If
                    Case 7
                        If cmb_Metodo.SelectedIndex = 0 Then
                            strCriterio.AppendLine(" AND (CD_CEST Like '" & strValor & "%')")
                        Else
                            strCriterio.AppendLine(" AND (CD_CEST Like '%" & strValor & "%')")
                        End If
                    Case 8
                        If cmb_Metodo.SelectedIndex = 0 Then
                            strCriterio.AppendLine(" AND (DS_NCM Like '" & strValor & "%')")
                        Else
                            strCriterio.AppendLine(" AND (DS_NCM Like '%" & strValor & "%')")
                        End If
                End Select
            End If

            ' Keeps materials whose CD_FILIAL_MATERIAL list contains the current branch, or that
            ' have no list. Wrapping both the list and the branch in semicolons avoids partial
            ' matches: for list '3;12', branch 12 matches inside ';3;12;', but branch 1 does not,
            ' because ';1;' is not there. This filter is added even when the text is blank.
            strCriterio.AppendLine($" AND (CONCAT(';', CD_FILIAL_MATERIAL, ';') LIKE '%;{Variaveis.Codigo_Filial};%' OR CD_FILIAL_MATERIAL IS NULL OR CD_FILIAL_MATERIAL = '')")

            ' In contains mode, the whole criterion built so far, base and branch filters
            ' included, is passed to Funcoes.Monta_Filtro_Like together with the text box, and its
            ' return replaces the criterion. Only cmb_Metodo's index is tested, so this also runs
            ' for field 0, where the mode box is disabled but keeps its last index.
            If cmb_Metodo.SelectedIndex = 1 Then
                Dim strTexto = strCriterio.ToString()
                strCriterio.Clear()
                strCriterio.Append(Funcoes.Monta_Filtro_Like(strTexto, txt_Texto))
            End If

            Dim strConsulta As StringBuilder = New StringBuilder()
            ' These column names are what Selecionar and Alinha_Header look up by name in the
            ' grid. Renaming or dropping one here breaks those lookups.
            strConsulta.AppendLine("SELECT CD_MATERIAL, DS_MATERIAL, CD_CODBARRA, DS_ABREVIATURA, DS_MARCA, AL_ICMS_DENTRO_UF, NR_INDICE_CALCULO_QUANTIDADE_PESO,")
            strConsulta.AppendLine("       VL_VENDA_DOIS, VL_CUSTO_GERENCIAL, NR_ESTOQUE_DISPONIVEL, NR_PERCENTUAL_RED_ICMS, VL_VENDA, AL_IPI, DS_MATERIAL_NF, NR_SITTRIBUTARIA_ECF,")
            ' Derived flag: CD_TIPO_ITEM 0 or 99 yields 'T', and any other value yields 'P'. The
            ' alias keeps a source column name, so the grid shows the letter rather than the code.
            strConsulta.AppendLine("       CASE")
            strConsulta.AppendLine("           WHEN CD_TIPO_ITEM = 00")
            strConsulta.AppendLine("                OR CD_TIPO_ITEM = 99 THEN 'T'")
            strConsulta.AppendLine("           ELSE 'P'")
            strConsulta.AppendLine("       END AS NR_INDICADOR_PRODUCAO,")
            ' Derived flag: NR_INDICADOR_ARREDONDAMENTO 0 yields 'A'. Any other value, NULL
            ' included, falls to ELSE and yields 'T'.
            strConsulta.AppendLine("       CASE")
            strConsulta.AppendLine("           WHEN NR_INDICADOR_ARREDONDAMENTO = 0 THEN 'A'")
            strConsulta.AppendLine("           ELSE 'T'")
            strConsulta.AppendLine("       END AS NR_INDICADOR_ARREDONDAMENTO,")
            strConsulta.AppendLine("       IM_FOTO, DT_ATUALIZACAO_VL_VENDA, CD_CEST, DS_NCM")
            strConsulta.AppendLine("FROM DBO.SEL_MATERIAIS_PESQUISA")
            ' Each criterion fragment after the base filter starts with ' AND' and ends with the
            ' line break from AppendLine, so the fragments chain into one multi-line WHERE clause.
            strConsulta.AppendLine($"WHERE {strCriterio.ToString()}")
            strConsulta.AppendLine("ORDER BY DS_MATERIAL")

            ' The status text is set before Loading_Inicia so it stays visible while the query
            ' runs.
            Me.sta_Info.Text = "Aguarde... Pesquisando Dados."

            Procedures.Loading_Inicia()

            ' Fills table SEL_MATERIAIS_PESQUISA inside Ds_Pesquisa. The DataMember below names
            ' the same table, so both strings must change together.
            Procedures.Set_Data_Pesquisa(strConsulta.ToString(), Ds_Pesquisa, "SEL_MATERIAIS_PESQUISA", 0)

            Me.Bs_Pesquisa.DataSource = Ds_Pesquisa
            Me.Bs_Pesquisa.DataMember = Ds_Pesquisa.Tables("SEL_MATERIAIS_PESQUISA").TableName

            Me.Nav_Bar.BindingSource = Bs_Pesquisa
            Me.dgv_Pesquisa.DataSource = Bs_Pesquisa

            ' With no rows, the message box appears while the loading indicator is still active,
            ' because Loading_Fim runs only after this check.
            If Me.dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", vbInformation, My.Application.Info.Title)
            Else
                Me.dgv_Pesquisa.Focus()
            End If

            Procedures.Loading_Fim()

            ' Focus goes to the grid in both outcomes, so the next Enter selects a row through
            ' dgv_Pesquisa_KeyDown instead of repeating the search. On an empty grid, Selecionar
            ' exits at once.
            Me.dgv_Pesquisa.Focus()
            Me.sta_Info.Text = "Pronto."

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Joins the codes of every selected row for the PAF-ECF caller and closes the form. It is
    ''' called only from Selecionar when more than one row is selected, which guarantees a trailing
    ''' separator for the trim below.
    ''' </summary>
    Private Sub Multi_Selecao()

        Try

            Dim lngI As Integer : lngI = 0

            If Me.dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            Me.sta_Info.Text = "Aguarde... Selecionando Dados."

            Select Case Variaveis.frm_Chamou
                Case "frm_Registros_PAF_ECF"
                    frm_Registros_PAF_ECF.txt_Produto.Text = ""
                    ' Walks all rows in display order, not in the order they were selected, so
                    ' codes appear top to bottom. Rows with codes 5 and 17 selected give '5;17;'.
                    For lngI = 0 To Me.dgv_Pesquisa.RowCount - 1
                        If Me.dgv_Pesquisa.Rows(lngI).Selected = True Then
                            frm_Registros_PAF_ECF.txt_Produto.Text = frm_Registros_PAF_ECF.txt_Produto.Text & Me.dgv_Pesquisa.Rows(lngI).Cells(0).Value & ";"
                            ' The label is overwritten on each selected row, so after the loop it
                            ' always reads the fixed multiple-selection text rather than any
                            ' description.
                            frm_Registros_PAF_ECF.lbl_Produto.Text = "SELEÇÃO MULTIPLA"
                        End If
                    Next
                    ' Drops the final separator: '5;17;' (length 5) is cut to its first 4
                    ' characters, '5;17'.
                    frm_Registros_PAF_ECF.txt_Produto.Text = Mid(frm_Registros_PAF_ECF.txt_Produto.Text, 1, Len(frm_Registros_PAF_ECF.txt_Produto.Text) - 1)
                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, frm_Registros_PAF_ECF.txt_Produto, "")
                    ' TAB is queued for the active window and handled by the message loop after
                    ' this handler finishes, so the caller's focus moves on as if the user had
                    ' pressed it.
                    SendKeys.Send("{TAB}")
            End Select

            ' For a caller other than PAF-ECF, nothing is written and the form simply closes.
            Me.Close()

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Hands the grid's current row to the caller named in frm_Chamou and closes the form. It is
    ''' reached from the selection button, a double-click and Enter on the grid. Each branch writes
    ''' straight into controls of the caller's default instance. A caller without a case gets only
    ''' Nr_Indice_Calculo_Peso_Produto before the form closes.
    ''' </summary>
    Private Sub Selecionar()

        Try

            If Me.dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            Me.sta_Info.Text = "Aguarde... Selecionando Dados."

            ' Set for every caller, before the dispatch, from the current row. A null weight index
            ' makes CDbl raise an exception here, and then no caller field is filled.
            Variaveis.Nr_Indice_Calculo_Peso_Produto = CDbl(Me.dgv_Pesquisa.CurrentRow.Cells("NR_INDICE_CALCULO_QUANTIDADE_PESO").Value)

            Select Case Variaveis.frm_Chamou
                ' Only Codigo_Pesquisado is set for this caller, as for
                ' frm_Tabela_Indice_Tecnico_Producao below; none of its controls is touched.
                Case "frm_Materiais"
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value
                Case "frm_Principal"
                    ' The label text decides what is sent back. Exactly 'CÓDIGO BARRAS' sends the
                    ' barcode, and any other label sends CD_MATERIAL. DefinirLabelPesquisa writes
                    ' the same strings, so their spelling must match.
                    If frm_Principal.lbl_Codigo_Pesquisa.Text = "CÓDIGO BARRAS" Then
                        frm_Principal.txt_Codigo_Barra.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODBARRA").Value
                    Else
                        frm_Principal.txt_Codigo_Barra.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value
                    End If

                    ' When the stay-on-search setting is off, the label is reset from
                    ' Ds_Pesquisa_Produto after the value is copied, so the next entry returns to
                    ' the configured mode.
                    If Not _permanecerPesquisa Then
                        DefinirLabelPesquisa()
                    End If

                    ' Focus moves first so the ENTER queued below is aimed at txt_Codigo_Barra.
                    ' The caller then processes the code as if it had been typed.
                    frm_Principal.txt_Codigo_Barra.Focus()
                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, frm_Principal.txt_Codigo_Barra, "")
                    SendKeys.Send("{ENTER}")
                Case "frm_Tabela_Indice_Tecnico_Producao"
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value
                Case "frm_Registros_PAF_ECF"
                    ' With more than one row selected, the joined list from Multi_Selecao is used
                    ' instead. Exit Select then skips the single-row fill and reaches the Close at
                    ' the end.
                    If Me.dgv_Pesquisa.SelectedRows.Count > 1 Then
                        Multi_Selecao()
                        Exit Select
                    End If
                    ' A single selection puts the code in txt_Produto and the short description
                    ' DS_MATERIAL in lbl_Produto, replacing any earlier multiple-selection text.
                    ' Later callers use the invoice description DS_MATERIAL_NF for their labels
                    ' instead.
                    frm_Registros_PAF_ECF.txt_Produto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value
                    frm_Registros_PAF_ECF.lbl_Produto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_MATERIAL").Value
                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, frm_Registros_PAF_ECF.txt_Produto, "")
                Case "frm_Ordem_Servico"
                    frm_Ordem_Servico.txt_Equipamento.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value
                    frm_Ordem_Servico.lbl_Equipamento.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_MATERIAL_NF").Value
                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico.txt_Equipamento, "")
                    SendKeys.Send("{TAB}")
                Case "frm_Ordem_Servico_Produtos"
                    frm_Ordem_Servico_Produtos.txt_Produto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value
                    frm_Ordem_Servico_Produtos.lbl_Produto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_MATERIAL_NF").Value
                    ' Cell values are converted to text implicitly, so decimal values such as the
                    ' sale price take the separator of the current culture.
                    frm_Ordem_Servico_Produtos.txt_VlUnitario.Text = Me.dgv_Pesquisa.CurrentRow.Cells("VL_VENDA").Value
                    frm_Ordem_Servico_Produtos.lbl_Unidade.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_ABREVIATURA").Value
                    frm_Ordem_Servico_Produtos.txt_PrComissao.Text = Me.dgv_Pesquisa.CurrentRow.Cells("NR_PERCENTUAL_COMISSAO").Value
                    ' The minimum sale price goes into the stock label. CDbl needs VL_MINIMO_VENDA
                    ' to be non-null.
                    frm_Ordem_Servico_Produtos.lbl_Estoque.Text = "Vl. Mínimo Venda: " & Format(CDbl(Me.dgv_Pesquisa.CurrentRow.Cells("VL_MINIMO_VENDA").Value), "#,#### #0.00000")
                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico_Produtos.txt_Produto, "")
                Case "frm_Ordem_Servico_Servicos"
                    frm_Ordem_Servico_Servicos.txt_Servico.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value
                    frm_Ordem_Servico_Servicos.lbl_Servico.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_MATERIAL_NF").Value
                    frm_Ordem_Servico_Servicos.txt_VlUnitario.Text = Me.dgv_Pesquisa.CurrentRow.Cells("VL_VENDA").Value
                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico_Servicos.txt_Servico, "")
                    SendKeys.Send("{TAB}")
                Case "frm_Pre_Venda_Itens"
                    Dim byteImage() As Byte
                    Dim msImage As IO.MemoryStream
                    frm_Pre_Venda_Itens.txt_Produto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value
                    frm_Pre_Venda_Itens.lbl_Produto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_MATERIAL_NF").Value
                    frm_Pre_Venda_Itens.txt_VlUnitario.Text = Me.dgv_Pesquisa.CurrentRow.Cells("VL_VENDA").Value
                    frm_Pre_Venda_Itens.lbl_Unidade.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_ABREVIATURA").Value
                    ' Discount fields are reset to comma-decimal zero strings for each product
                    ' chosen, so a discount from the previous item is not carried over.
                    frm_Pre_Venda_Itens.txt_VlDesconto.Text = "0,00"
                    frm_Pre_Venda_Itens.txt_PrDesconto.Text = "0,00"
                    ' Photo bytes are decoded into the picture box. A null photo clears any image
                    ' left from a previous product.
                    If IsDBNull(Me.dgv_Pesquisa.CurrentRow.Cells("IM_FOTO").Value) = False Then
                        byteImage = Me.dgv_Pesquisa.CurrentRow.Cells("IM_FOTO").Value
                        ' The MemoryStream is not disposed. GDI+ needs the source stream open for
                        ' the lifetime of an image created by Image.FromStream, so wrapping it in
                        ' Using would break the picture.
                        msImage = New IO.MemoryStream(byteImage)
                        frm_Pre_Venda_Itens.pic_Produto.Image = Image.FromStream(msImage)
                    Else
                        frm_Pre_Venda_Itens.pic_Produto.Image = Nothing
                    End If
                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, frm_Pre_Venda_Itens.txt_Produto, "")
                Case "frm_Ordem_Servico_Equipamentos"
                    frm_Ordem_Servico_Equipamentos.txt_Equipamento.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value
                    frm_Ordem_Servico_Equipamentos.lbl_Equipamento.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_MATERIAL_NF").Value
                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico_Equipamentos.txt_Equipamento, "")
                    SendKeys.Send("{TAB}")
                Case "frm_Notas_Faturamento_Itens"
                    frm_Notas_Faturamento_Itens.txt_Produto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value
                    frm_Notas_Faturamento_Itens.lbl_Produto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_MATERIAL_NF").Value
                    frm_Notas_Faturamento_Itens.txt_VlDesconto.Text = "0,00"
                    frm_Notas_Faturamento_Itens.txt_PrDesconto.Text = "0,00"
                    frm_Notas_Faturamento_Itens.txt_VlUnitario.Text = Me.dgv_Pesquisa.CurrentRow.Cells("VL_VENDA").Value
                    frm_Notas_Faturamento_Itens.lbl_Unidade.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_ABREVIATURA").Value
                    frm_Notas_Faturamento_Itens.txt_AliquotaIPI.Text = Me.dgv_Pesquisa.CurrentRow.Cells("AL_IPI").Value
                    frm_Notas_Faturamento_Itens.txt_PrReducao.Text = Me.dgv_Pesquisa.CurrentRow.Cells("NR_PERCENTUAL_RED_ICMS").Value
                    frm_Notas_Faturamento_Itens.txt_PrComissao.Text = Me.dgv_Pesquisa.CurrentRow.Cells("NR_PERCENTUAL_COMISSAO").Value

                    ' Invoice notes are appended to whatever txt_OBS already holds, each fragment
                    ' ending in a space, so repeated selections keep adding to the same text
                    ' unless the caller clears it.
                    If IsDBNull(Me.dgv_Pesquisa.CurrentRow.Cells("DS_OBSNF").Value) = False Then
                        If Trim(Me.dgv_Pesquisa.CurrentRow.Cells("DS_OBSNF").Value) <> "" Then
                            frm_Notas_Faturamento_Itens.txt_OBS.Text = frm_Notas_Faturamento_Itens.txt_OBS.Text & Me.dgv_Pesquisa.CurrentRow.Cells("DS_OBSNF").Value & " "
                        End If
                    End If

                    ' Certificate text is added only when the number is non-blank, and
                    ' DS_UF_CERTIFICADO is appended after it unchecked. For example, number 123
                    ' with state SP adds 'Certificado Nr. 123 SP '.
                    If IsDBNull(Me.dgv_Pesquisa.CurrentRow.Cells("NR_CERTIFICADO").Value) = False Then
                        If Trim(Me.dgv_Pesquisa.CurrentRow.Cells("NR_CERTIFICADO").Value) <> "" Then
                            frm_Notas_Faturamento_Itens.txt_OBS.Text = frm_Notas_Faturamento_Itens.txt_OBS.Text & "Certificado Nr. " & Me.dgv_Pesquisa.CurrentRow.Cells("NR_CERTIFICADO").Value & " " & Me.dgv_Pesquisa.CurrentRow.Cells("DS_UF_CERTIFICADO").Value & " "
                        End If
                    End If

                    Dim strTextoSql = ""

                    ' ********************************************************************************************************************************************************************************************************************
                    ' Verifica Informações Polícia Federal - Produto Controlado
                    ' ********************************************************************************************************************************************************************************************************************
                    st_Pesquisa.Text = "Aguarde... Pesquisando Informações Polícia Federal - Produto Controlado."
                    ' DoEvents lets the status text repaint before the blocking lookups. It also
                    ' lets queued input events run in the middle of this method.
                    System.Windows.Forms.Application.DoEvents()

                    ' For controlled products, the customer comes from
                    ' frm_Notas_Faturamento.txt_Cliente through Val, so a blank or non-numeric
                    ' customer is looked up as 0.
                    If Me.dgv_Pesquisa.CurrentRow.Cells("X_CONTROLADO").Value = True Then
                        Dim rstDados_Entidade As New Recordset
                        With rstDados_Entidade
                            ' A client-side cursor is used so RecordCount returns the real row
                            ' count. With a forward-only server cursor, ADO reports -1, and the
                            ' RecordCount tests below would not behave as written.
                            .ActiveConnection = ConexaoBd.CnBanco
                            .CursorLocation = CursorLocationEnum.adUseClient
                        End With
                        strTextoSql = "SELECT NR_LICENCA_PF, DT_LICENCA_PF, DT_PROTOCOLO_PF FROM DBO.TBL_ENTIDADES_DADOS_ADICIONAIS WHERE CD_ENTIDADE = " & Val(frm_Notas_Faturamento.txt_Cliente.Text)
                        Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rstDados_Entidade, strTextoSql)
                        strTextoSql = String.Empty
                        ' Three outcomes end the selection with an error on the product box and
                        ' close this form: no licence row for the customer, a null expiry date, or
                        ' an emission date after the expiry. In each case, the product code, label
                        ' and notes already written above stay in the caller.
                        If rstDados_Entidade.RecordCount > 0 Then
                            If Not IsDBNull(rstDados_Entidade.Fields("NR_LICENCA_PF").Value) Then
                                frm_Notas_Faturamento_Itens.txt_OBS.Text = frm_Notas_Faturamento_Itens.txt_OBS.Text & "Licença PF. " & rstDados_Entidade.Fields("NR_LICENCA_PF").Value & " "
                            End If
                            If Not IsDBNull(rstDados_Entidade.Fields("DT_LICENCA_PF").Value) Then
                                frm_Notas_Faturamento_Itens.txt_OBS.Text = frm_Notas_Faturamento_Itens.txt_OBS.Text & "Dt. Vencimento: " & rstDados_Entidade.Fields("DT_LICENCA_PF").Value & " "
                            End If
                            If Not IsDBNull(rstDados_Entidade.Fields("DT_PROTOCOLO_PF").Value) Then
                                frm_Notas_Faturamento_Itens.txt_OBS.Text = frm_Notas_Faturamento_Itens.txt_OBS.Text & "Dt. Protocolo Renovação: " & rstDados_Entidade.Fields("DT_PROTOCOLO_PF").Value & " "
                            End If
                            If Not IsDBNull(rstDados_Entidade.Fields("DT_LICENCA_PF").Value) Then
                                ' Only an emission strictly after the expiry fails. An invoice
                                ' issued on the expiry day itself passes.
                                If CDate(frm_Notas_Faturamento.txt_DtEmissao.Text) > CDate(rstDados_Entidade.Fields("DT_LICENCA_PF").Value) Then
                                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento_Itens.txt_Produto, "Data de Emissão da Nota Fiscal é Maior que a Data de Licença da Polícia Federal.")
                                    ' The recordset is closed before the form, and Exit Sub skips
                                    ' the Close at the end of the method.
                                    rstDados_Entidade.Close()
                                    Me.Close()
                                    Exit Sub
                                End If
                            Else
                                Procedures.Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento_Itens.txt_Produto, "Data de Licença da Polícia Federal Inválida - Verifique Cadastro do Cliente.")
                                rstDados_Entidade.Close()
                                Me.Close()
                                Exit Sub
                            End If
                        Else
                            Procedures.Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento_Itens.txt_Produto, "Data de Licença da Polícia Federal não Localizada - Verifique Cadastro do Cliente.")
                            rstDados_Entidade.Close()
                            Me.Close()
                            Exit Sub
                        End If

                        ' Authorisation is checked with the text of ed_Cliente on the items form
                        ' and the material code. A refusal blanks the product code and label but,
                        ' unlike the checks above, returns without closing, so the user can pick
                        ' another row.
                        If Funcoes.Verifica_Produto_Autorizados_PF(frm_Notas_Faturamento_Itens.ed_Cliente.Text, Me.dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value) = False Then
                            MsgBox("Produto não Autorizado Polícia Federal - Verifique Cadastro do Cliente.", vbExclamation, My.Application.Info.Title)
                            frm_Notas_Faturamento_Itens.txt_Produto.Text = ""
                            frm_Notas_Faturamento_Itens.lbl_Produto.Text = ""
                            rstDados_Entidade.Close()
                            Exit Sub
                        End If

                        rstDados_Entidade.Close()
                        rstDados_Entidade = Nothing

                        ' ********************************************************************************************************************************************************************************************************************
                        ' Grupo de Operação e Classe Risco
                        ' ********************************************************************************************************************************************************************************************************************
                        st_Pesquisa.Text = "Aguarde... Pesquisando Informações Sub-Grupo - Produto Controlado."
                        System.Windows.Forms.Application.DoEvents()

                        ' The subgroup code comes back as text from Busca_Campo_Tabela and is
                        ' concatenated into the next query as it stands.
                        Dim strCodigoSubGrupo As String = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_SUBGRUPO", "TBL_MATERIAIS", "CD_MATERIAL = " & Me.dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value, "", "", False)

                        Dim rstDados_SubGrupo As New Recordset

                        With rstDados_SubGrupo
                            .ActiveConnection = ConexaoBd.CnBanco
                            .CursorLocation = CursorLocationEnum.adUseClient
                        End With

                        strTextoSql = "SELECT DS_GRUPO_EMBARQUE, NR_CLASSE_RISCO, NR_ONU FROM DBO.TBL_MATERIAIS_SUBGRUPO WHERE CD_SUBGRUPO = " & strCodigoSubGrupo
                        Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rstDados_SubGrupo, strTextoSql)

                        strTextoSql = String.Empty

                        ' Shipping group, risk class and UN number are appended in that order,
                        ' each only when non-null.
                        If Not IsDBNull(rstDados_SubGrupo.Fields("DS_GRUPO_EMBARQUE").Value) Then
                            frm_Notas_Faturamento_Itens.txt_OBS.Text = frm_Notas_Faturamento_Itens.txt_OBS.Text & "Grupo Embarque. " & rstDados_SubGrupo.Fields("DS_GRUPO_EMBARQUE").Value & " "
                        End If
                        If Not IsDBNull(rstDados_SubGrupo.Fields("NR_CLASSE_RISCO").Value) Then
                            frm_Notas_Faturamento_Itens.txt_OBS.Text = frm_Notas_Faturamento_Itens.txt_OBS.Text & "Classe Risco: " & rstDados_SubGrupo.Fields("NR_CLASSE_RISCO").Value & " "
                        End If
                        If Not IsDBNull(rstDados_SubGrupo.Fields("NR_ONU").Value) Then
                            frm_Notas_Faturamento_Itens.txt_OBS.Text = frm_Notas_Faturamento_Itens.txt_OBS.Text & "ONU: " & rstDados_SubGrupo.Fields("NR_ONU").Value & " "
                        End If

                        rstDados_SubGrupo.Close()
                        rstDados_SubGrupo = Nothing
                    End If

                    ' ********************************************************************************************************************************************************************************************************************
                    ' Se Produto for Agrotóxico -> Busca: Registro MinAgricultura, Classe Risco, Numero ONU e Principio Ativo
                    ' ********************************************************************************************************************************************************************************************************************
                    If Me.dgv_Pesquisa.CurrentRow.Cells("X_AGROTOXICO").Value = True Then

                        st_Pesquisa.Text = "Aguarde... Pesquisando Dados de Agrotóxicos."
                        System.Windows.Forms.Application.DoEvents()

                        Dim rstDados_Materiais_Agrotoxicos As New Recordset

                        With rstDados_Materiais_Agrotoxicos
                            .ActiveConnection = ConexaoBd.CnBanco
                            .CursorLocation = CursorLocationEnum.adUseClient
                        End With

                        strTextoSql = "SELECT NR_REGISTRO_MIN_AGRICULTURA, NR_NUMERO_ONU, DS_SUBCLASSIFICACAO, DS_PRINCIPIO_ATIVO, NR_NUMERO_RISCO FROM DBO.TBL_MATERIAIS_AGROTOXICOS WHERE CD_MATERIAL = " & Me.dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value
                        Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rstDados_Materiais_Agrotoxicos, strTextoSql)

                        strTextoSql = String.Empty

                        ' Nothing is appended when the material has no pesticide row, but the
                        ' recordset is still closed below.
                        If rstDados_Materiais_Agrotoxicos.RecordCount > 0 Then
                            If Not IsDBNull(Me.dgv_Pesquisa.CurrentRow.Cells("DS_MATERIAL_NF").Value) Then
                                frm_Notas_Faturamento_Itens.txt_OBS.Text = frm_Notas_Faturamento_Itens.txt_OBS.Text & Me.dgv_Pesquisa.CurrentRow.Cells("DS_MATERIAL_NF").Value & " "
                            End If
                            If Not IsDBNull(rstDados_Materiais_Agrotoxicos.Fields("NR_NUMERO_ONU").Value) Then
                                frm_Notas_Faturamento_Itens.txt_OBS.Text = frm_Notas_Faturamento_Itens.txt_OBS.Text & "ONU: " & rstDados_Materiais_Agrotoxicos.Fields("NR_NUMERO_ONU").Value & " "
                            End If
                            If Not IsDBNull(rstDados_Materiais_Agrotoxicos.Fields("NR_NUMERO_RISCO").Value) Then
                                frm_Notas_Faturamento_Itens.txt_OBS.Text = frm_Notas_Faturamento_Itens.txt_OBS.Text & "Classe Risco: " & rstDados_Materiais_Agrotoxicos.Fields("NR_NUMERO_RISCO").Value & " "
                            End If
                            If Not IsDBNull(rstDados_Materiais_Agrotoxicos.Fields("DS_PRINCIPIO_ATIVO").Value) Then
                                frm_Notas_Faturamento_Itens.txt_OBS.Text = frm_Notas_Faturamento_Itens.txt_OBS.Text & "Principio Ativo: " & rstDados_Materiais_Agrotoxicos.Fields("DS_PRINCIPIO_ATIVO").Value & " "
                            End If
                            If Not IsDBNull(rstDados_Materiais_Agrotoxicos.Fields("NR_REGISTRO_MIN_AGRICULTURA").Value) Then
                                frm_Notas_Faturamento_Itens.txt_OBS.Text = frm_Notas_Faturamento_Itens.txt_OBS.Text & "Nr. RMA: " & rstDados_Materiais_Agrotoxicos.Fields("NR_REGISTRO_MIN_AGRICULTURA").Value & " "
                            End If
                        End If

                        rstDados_Materiais_Agrotoxicos.Close()
                        rstDados_Materiais_Agrotoxicos = Nothing

                    End If

                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento_Itens.txt_Produto, "")

                ' Builds the notes the same way as the invoice branch, with the entity taken from
                ' frm_Outras_Notas.txt_Entidade. Here licence data is only appended. A missing
                ' row, a missing date or an expired licence neither blocks the selection nor
                ' closes the form early, and no authorisation check runs.
                Case "frm_Outras_Notas_Itens"
                    frm_Outras_Notas_Itens.txt_Produto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value
                    frm_Outras_Notas_Itens.lbl_Produto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_MATERIAL_NF").Value
                    frm_Outras_Notas_Itens.txt_VlDesconto.Text = "0,00"
                    frm_Outras_Notas_Itens.txt_PrDesconto.Text = "0,00"
                    frm_Outras_Notas_Itens.txt_VlUnitario.Text = Me.dgv_Pesquisa.CurrentRow.Cells("VL_VENDA").Value
                    frm_Outras_Notas_Itens.lbl_Unidade.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_ABREVIATURA").Value
                    frm_Outras_Notas_Itens.txt_PrReducao.Text = Me.dgv_Pesquisa.CurrentRow.Cells("NR_PERCENTUAL_RED_ICMS").Value
                    frm_Outras_Notas_Itens.txt_AliquotaIPI.Text = Me.dgv_Pesquisa.CurrentRow.Cells("AL_IPI").Value

                    If IsDBNull(Me.dgv_Pesquisa.CurrentRow.Cells("DS_OBSNF").Value) = False Then
                        If Trim(Me.dgv_Pesquisa.CurrentRow.Cells("DS_OBSNF").Value) <> "" Then
                            frm_Outras_Notas_Itens.txt_OBS.Text = frm_Outras_Notas_Itens.txt_OBS.Text & Me.dgv_Pesquisa.CurrentRow.Cells("DS_OBSNF").Value & " "
                        End If
                    End If

                    If IsDBNull(Me.dgv_Pesquisa.CurrentRow.Cells("NR_CERTIFICADO").Value) = False Then
                        If Trim(Me.dgv_Pesquisa.CurrentRow.Cells("NR_CERTIFICADO").Value) <> "" Then
                            frm_Outras_Notas_Itens.txt_OBS.Text = frm_Outras_Notas_Itens.txt_OBS.Text & "Certificado Nr. " & Me.dgv_Pesquisa.CurrentRow.Cells("NR_CERTIFICADO").Value & " " & Me.dgv_Pesquisa.CurrentRow.Cells("DS_UF_CERTIFICADO").Value & " "
                        End If
                    End If

                    Dim strTextoSql = ""

                    ' ********************************************************************************************************************************************************************************************************************
                    ' Verifica Informações Polícia Federal - Produto Controlado
                    ' ********************************************************************************************************************************************************************************************************************
                    st_Pesquisa.Text = "Aguarde... Pesquisando Informações Polícia Federal - Produto Controlado."
                    System.Windows.Forms.Application.DoEvents()

                    If Me.dgv_Pesquisa.CurrentRow.Cells("X_CONTROLADO").Value = True Then
                        Dim rstDados_Entidade As New Recordset
                        With rstDados_Entidade
                            .ActiveConnection = ConexaoBd.CnBanco
                            .CursorLocation = CursorLocationEnum.adUseClient
                        End With
                        strTextoSql = "SELECT NR_LICENCA_PF, DT_LICENCA_PF, DT_PROTOCOLO_PF FROM DBO.TBL_ENTIDADES_DADOS_ADICIONAIS WHERE CD_ENTIDADE = " & Val(frm_Outras_Notas.txt_Entidade.Text)
                        Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rstDados_Entidade, strTextoSql)
                        strTextoSql = String.Empty
                        If rstDados_Entidade.RecordCount > 0 Then
                            If Not IsDBNull(rstDados_Entidade.Fields("NR_LICENCA_PF").Value) Then
                                frm_Outras_Notas_Itens.txt_OBS.Text = frm_Outras_Notas_Itens.txt_OBS.Text & "Licença PF. " & rstDados_Entidade.Fields("NR_LICENCA_PF").Value & " "
                            End If
                            If Not IsDBNull(rstDados_Entidade.Fields("DT_LICENCA_PF").Value) Then
                                frm_Outras_Notas_Itens.txt_OBS.Text = frm_Outras_Notas_Itens.txt_OBS.Text & "Dt. Vencimento: " & rstDados_Entidade.Fields("DT_LICENCA_PF").Value & " "
                            End If
                            If Not IsDBNull(rstDados_Entidade.Fields("DT_PROTOCOLO_PF").Value) Then
                                frm_Outras_Notas_Itens.txt_OBS.Text = frm_Outras_Notas_Itens.txt_OBS.Text & "Dt. Protocolo Renovação: " & rstDados_Entidade.Fields("DT_PROTOCOLO_PF").Value & " "
                            End If
                        End If
                        ' Closed whether or not a licence row existed.
                        rstDados_Entidade.Close()
                        rstDados_Entidade = Nothing

                        ' ********************************************************************************************************************************************************************************************************************
                        ' Grupo de Operação e Classe Risco
                        ' ********************************************************************************************************************************************************************************************************************
                        st_Pesquisa.Text = "Aguarde... Pesquisando Informações Sub-Grupo - Produto Controlado."
                        System.Windows.Forms.Application.DoEvents()

                        ' The same subgroup lookup as in the invoice branch, with its result
                        ' likewise concatenated into the query below.
                        Dim strCodigoSubGrupo As String = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_SUBGRUPO", "TBL_MATERIAIS", "CD_MATERIAL = " & Me.dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value, "", "", False)

                        Dim rstDados_SubGrupo As New Recordset

                        With rstDados_SubGrupo
                            .ActiveConnection = ConexaoBd.CnBanco
                            .CursorLocation = CursorLocationEnum.adUseClient
                        End With

                        strTextoSql = "SELECT DS_GRUPO_EMBARQUE, NR_CLASSE_RISCO, NR_ONU FROM DBO.TBL_MATERIAIS_SUBGRUPO WHERE CD_SUBGRUPO = " & strCodigoSubGrupo
                        Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rstDados_SubGrupo, strTextoSql)

                        strTextoSql = String.Empty

                        If Not IsDBNull(rstDados_SubGrupo.Fields("DS_GRUPO_EMBARQUE").Value) Then
                            frm_Outras_Notas_Itens.txt_OBS.Text = frm_Outras_Notas_Itens.txt_OBS.Text & "Grupo Embarque. " & rstDados_SubGrupo.Fields("DS_GRUPO_EMBARQUE").Value & " "
                        End If
                        If Not IsDBNull(rstDados_SubGrupo.Fields("NR_CLASSE_RISCO").Value) Then
                            frm_Outras_Notas_Itens.txt_OBS.Text = frm_Outras_Notas_Itens.txt_OBS.Text & "Classe Risco: " & rstDados_SubGrupo.Fields("NR_CLASSE_RISCO").Value & " "
                        End If
                        If Not IsDBNull(rstDados_SubGrupo.Fields("NR_ONU").Value) Then
                            frm_Outras_Notas_Itens.txt_OBS.Text = frm_Outras_Notas_Itens.txt_OBS.Text & "ONU: " & rstDados_SubGrupo.Fields("NR_ONU").Value & " "
                        End If

                        rstDados_SubGrupo.Close()
                        rstDados_SubGrupo = Nothing
                    End If

                    ' ********************************************************************************************************************************************************************************************************************
                    ' Se Produto for Agrotóxico -> Busca: Registro MinAgricultura, Classe Risco, Numero ONU e Principio Ativo
                    ' ********************************************************************************************************************************************************************************************************************
                    If Me.dgv_Pesquisa.CurrentRow.Cells("X_AGROTOXICO").Value = True Then

                        st_Pesquisa.Text = "Aguarde... Pesquisando Dados de Agrotóxicos."
                        System.Windows.Forms.Application.DoEvents()

                        Dim rstDados_Materiais_Agrotoxicos As New Recordset

                        With rstDados_Materiais_Agrotoxicos
                            .ActiveConnection = ConexaoBd.CnBanco
                            .CursorLocation = CursorLocationEnum.adUseClient
                        End With

                        strTextoSql = "SELECT NR_REGISTRO_MIN_AGRICULTURA, NR_NUMERO_ONU, DS_SUBCLASSIFICACAO, DS_PRINCIPIO_ATIVO, NR_NUMERO_RISCO FROM DBO.TBL_MATERIAIS_AGROTOXICOS WHERE CD_MATERIAL = " & Me.dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value
                        Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rstDados_Materiais_Agrotoxicos, strTextoSql)

                        strTextoSql = String.Empty
                        If rstDados_Materiais_Agrotoxicos.RecordCount > 0 Then
                            If Not IsDBNull(Me.dgv_Pesquisa.CurrentRow.Cells("DS_MATERIAL_NF").Value) Then
                                frm_Outras_Notas_Itens.txt_OBS.Text = frm_Outras_Notas_Itens.txt_OBS.Text & Me.dgv_Pesquisa.CurrentRow.Cells("DS_MATERIAL_NF").Value & " "
                            End If
                            If Not IsDBNull(rstDados_Materiais_Agrotoxicos.Fields("NR_NUMERO_ONU").Value) Then
                                frm_Outras_Notas_Itens.txt_OBS.Text = frm_Outras_Notas_Itens.txt_OBS.Text & "ONU: " & rstDados_Materiais_Agrotoxicos.Fields("NR_NUMERO_ONU").Value & " "
                            End If
                            If Not IsDBNull(rstDados_Materiais_Agrotoxicos.Fields("NR_NUMERO_RISCO").Value) Then
                                frm_Outras_Notas_Itens.txt_OBS.Text = frm_Outras_Notas_Itens.txt_OBS.Text & "Classe Risco: " & rstDados_Materiais_Agrotoxicos.Fields("NR_NUMERO_RISCO").Value & " "
                            End If
                            If Not IsDBNull(rstDados_Materiais_Agrotoxicos.Fields("DS_PRINCIPIO_ATIVO").Value) Then
                                frm_Outras_Notas_Itens.txt_OBS.Text = frm_Outras_Notas_Itens.txt_OBS.Text & "Principio Ativo: " & rstDados_Materiais_Agrotoxicos.Fields("DS_PRINCIPIO_ATIVO").Value & " "
                            End If
                            If Not IsDBNull(rstDados_Materiais_Agrotoxicos.Fields("NR_REGISTRO_MIN_AGRICULTURA").Value) Then
                                frm_Outras_Notas_Itens.txt_OBS.Text = frm_Outras_Notas_Itens.txt_OBS.Text & "Nr. RMA: " & rstDados_Materiais_Agrotoxicos.Fields("NR_REGISTRO_MIN_AGRICULTURA").Value & " "
                            End If
                        End If

                        rstDados_Materiais_Agrotoxicos.Close()
                        rstDados_Materiais_Agrotoxicos = Nothing

                    End If

                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, frm_Outras_Notas_Itens.txt_Produto, "")

                Case "frm_Orcamentos_Itens"
                    frm_Orcamentos_Itens.txt_Produto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value
                    frm_Orcamentos_Itens.lbl_Produto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_MATERIAL_NF").Value
                    frm_Orcamentos_Itens.txt_VlDesconto.Text = "0,00"
                    frm_Orcamentos_Itens.txt_PrDesconto.Text = "0,00"
                    frm_Orcamentos_Itens.lbl_Estoque.Text = "Vl. Mínimo Venda: " & Format(CDbl(Me.dgv_Pesquisa.CurrentRow.Cells("VL_MINIMO_VENDA").Value), "#,#### #0.00000")
                    frm_Orcamentos_Itens.txt_VlUnitario.Text = Me.dgv_Pesquisa.CurrentRow.Cells("VL_VENDA").Value
                    frm_Orcamentos_Itens.lbl_Unidade.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_ABREVIATURA").Value
                    frm_Orcamentos_Itens.txt_AliquotaIPI.Text = Me.dgv_Pesquisa.CurrentRow.Cells("AL_IPI").Value

                    ' Defaults to True, so without a configuration row the product's invoice note
                    ' is suggested.
                    Dim xGerarObsNF As Boolean = True
                    Dim config As DataSet = New DataSet

                    ' The result replaces the empty DataSet created on the line above. Only the
                    ' first row of the first table is read.
                    config = Funcoes.Get_Configuracoes_Orcamentos()
                    If (config.Tables.Count > 0) Then
                        If (config.Tables(0).Rows.Count > 0) Then
                            ' The value goes through ToString before CBool, so a bit column that
                            ' yields 'True' or 'False' converts directly.
                            xGerarObsNF = CBool(config.Tables(0).Rows(0)("X_SUGERIR_OBS_NF_PRODUTO").ToString())
                        End If
                    End If

                    If xGerarObsNF Then
                        If IsDBNull(Me.dgv_Pesquisa.CurrentRow.Cells("DS_OBSNF").Value) = False Then
                            If Trim(Me.dgv_Pesquisa.CurrentRow.Cells("DS_OBSNF").Value) <> "" Then
                                ' Unlike the invoice branches, no trailing space is added after
                                ' the note.
                                frm_Orcamentos_Itens.txt_OBS.Text = frm_Orcamentos_Itens.txt_OBS.Text & Me.dgv_Pesquisa.CurrentRow.Cells("DS_OBSNF").Value
                            End If
                        End If
                    End If

                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos_Itens.txt_Produto, "")

                Case "frm_Orcamentos_Balcao"
                    ' Counter sales show the description with extra figures appended on one label
                    ' line. The stock figure is added last, after its own lookup.
                    frm_Orcamentos_Balcao.txt_Produto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value
                    frm_Orcamentos_Balcao.lbl_Produto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_MATERIAL_NF").Value
                    ' Both the second sale price and the management cost pass through CDbl, so
                    ' both must be non-null for the selection to finish.
                    frm_Orcamentos_Balcao.lbl_Produto.Text = frm_Orcamentos_Balcao.lbl_Produto.Text & "  Vl. Venda Dois: " & Format(CDbl(Me.dgv_Pesquisa.CurrentRow.Cells("VL_VENDA_DOIS").Value), "#,#######0.0000000")
                    frm_Orcamentos_Balcao.lbl_Produto.Text = frm_Orcamentos_Balcao.lbl_Produto.Text & "  Vl. Custo Gerencial: " & Format(CDbl(Me.dgv_Pesquisa.CurrentRow.Cells("VL_CUSTO_GERENCIAL").Value), "#,#### #0.00000")
                    frm_Orcamentos_Balcao.lbl_Estoque.Text = "Vl. Mínimo Venda: " & Format(CDbl(Me.dgv_Pesquisa.CurrentRow.Cells("VL_MINIMO_VENDA").Value), "#,#### #0.00000")
                    frm_Orcamentos_Balcao.txt_VlUnitario.Text = Me.dgv_Pesquisa.CurrentRow.Cells("VL_VENDA").Value
                    frm_Orcamentos_Balcao.lbl_Unidade.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_ABREVIATURA").Value

                    ' The status goes to frm_Principal's status bar, not this form's, and DoEvents
                    ' repaints it before the lookup.
                    frm_Principal.st_Status.Text = "Aguarde... Buscando Estoque Disponível."
                    System.Windows.Forms.Application.DoEvents()
                    Dim vlEstoque As String = String.Empty
                    ' Stock is read again for the current company and branch instead of being
                    ' taken from the grid. "Standard" formats it with thousands separators and two
                    ' decimals, so 1234.5 becomes 1.234,50 under a pt-BR culture. A product with no
                    ' stock row in the branch has none (0).
                    vlEstoque = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_ESTOQUE_DISPONIVEL", "SEL_MATERIAIS_ESTOQUE", "CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CD_FILIAL = " & Variaveis.Codigo_Filial & " AND CD_MATERIAL = " & Me.dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value, "", "", False)
                    If vlEstoque = "" Then vlEstoque = "0"
                    frm_Orcamentos_Balcao.lbl_Produto.Text = frm_Orcamentos_Balcao.lbl_Produto.Text & "  Estoque Atual: " & Format(CDbl(vlEstoque), "Standard")

                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos_Balcao.txt_Produto, "")
                    ' TAB is queued as for the other callers that advance focus after a selection.
                    SendKeys.Send("{TAB}")
            End Select

            ' Reached by every caller branch that does not Exit Sub. FormClosed then clears
            ' frm_Chamou, so all caller-dependent work must be finished before this line.
            Me.Close()

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Maps the configured product search mode to frm_Principal's label: '1' gives 'CÓDIGO BARRAS',
    ''' '2' 'CÓDIGO PRODUTO', '3' 'CÓDIGO BALANÇA', '4' 'CÓDIGO MÚLTIPLO', and any other value the
    ''' barcode label. Only the barcode label makes Selecionar send CD_CODBARRA; the other three
    ''' send CD_MATERIAL.
    ''' </summary>
    Private Sub DefinirLabelPesquisa()
        Select Case Variaveis.Ds_Pesquisa_Produto
            Case "1"
                frm_Principal.lbl_Codigo_Pesquisa.Text = "CÓDIGO BARRAS"
            Case "2"
                frm_Principal.lbl_Codigo_Pesquisa.Text = "CÓDIGO PRODUTO"
            Case "3"
                frm_Principal.lbl_Codigo_Pesquisa.Text = "CÓDIGO BALANÇA"
            Case "4"
                frm_Principal.lbl_Codigo_Pesquisa.Text = "CÓDIGO MÚLTIPLO"
            Case Else
                frm_Principal.lbl_Codigo_Pesquisa.Text = "CÓDIGO BARRAS"
        End Select
    End Sub

    ''' <summary>
    ''' Called from Load, before any data is bound, so it works on the grid's own columns. A name
    ''' missing from them raises an exception that goes to Trata_Erros and leaves
    ''' AutoGenerateColumns unchanged.
    ''' </summary>
    Private Sub Alinha_Header() 'Alinha Colunas

        Try

            dgv_Pesquisa.Columns("CD_MATERIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("CD_CODBARRA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("NR_INDICADOR_PRODUCAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("DS_ABREVIATURA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("NR_SITTRIBUTARIA_ECF").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("NR_INDICADOR_ARREDONDAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("NR_INDICADOR_PRODUCAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("NR_ESTOQUE_DISPONIVEL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa.Columns("VL_VENDA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa.Columns("DT_ATUALIZACAO_VL_VENDA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("AL_ICMS_DENTRO_UF").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa.Columns("CD_CEST").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("DS_NCM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            ' With automatic columns off, binding a dataset adds no columns. A column added to the
            ' query shows in the grid only if the grid defines it.
            dgv_Pesquisa.AutoGenerateColumns = False

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

#Region "Eventos"

    ''' <summary>
    ''' Shows a hint for the current search field. Indexes 7 and 8 (CEST and NCM) have no hint and
    ''' leave the previous text in place.
    ''' </summary>
    Private Sub txt_Texto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Texto.GotFocus

        Try

            ' ComFocus here and SemFocus in LostFocus are called as a pair around editing of
            ' txt_Texto.
            Procedures.ComFocus(txt_Texto, "", 0) ' Chamando Metodo de Foco
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    st_Pesquisa.Text = "Código do Produto."
                Case 1
                    st_Pesquisa.Text = "Nome do Produto."
                Case 2
                    st_Pesquisa.Text = "Nome do Produto NF."
                Case 3
                    st_Pesquisa.Text = "Código de Barras."
                Case 4
                    st_Pesquisa.Text = "Código de Identificação."
                Case 5
                    st_Pesquisa.Text = "Nome SubGrupo."
                Case 6
                    st_Pesquisa.Text = "Nome da Marca."
            End Select


        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Both names are emptied on close. The fallback in Pesquisar and Shown copies frm_Nome into
    ''' frm_Chamou only when frm_Chamou is empty.
    ''' </summary>
    Private Sub frm_PesqMateriais_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try

            Variaveis.frm_Nome = String.Empty
            Variaveis.frm_Chamou = String.Empty

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Form-level key handling, which sees keys typed into child controls only when the form's
    ''' KeyPreview is on. In barcode mode (field 3), txt_Texto is capped at 13 characters: once it
    ''' holds 13, any key other than codes 27, 8, 100 and 13 is swallowed, whichever control has
    ''' focus.
    ''' </summary>
    Private Sub frm_PesqMateriais_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        Try

            Select Case cmb_Campos.SelectedIndex
                Case 3
                    If Not Asc(e.KeyChar) = 27 And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 100 And Not Asc(e.KeyChar) = 13 Then
                        If Len(txt_Texto.Text) = 13 Then
                            e.Handled = True
                        End If
                    End If
            End Select
            ' Enter is marked handled so no character reaches the focused control. The search
            ' itself starts from txt_Texto_KeyDown, which fires before KeyPress.
            Select Case (Asc(e.KeyChar))
                Case 13 'ENTER
                    e.Handled = True
                Case 27 'ESC
                    Close()
            End Select

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Enter runs the search. KeyDown fires before the form-level KeyPress swallows the Enter
    ''' character, so that suppression does not block it.
    ''' </summary>
    Private Sub txt_Texto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Texto.KeyDown

        Try

            If e.KeyCode = Keys.Enter Then
                Pesquisar()
            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Filters typed characters by field. For code searches, each character code passes through
    ''' Funcoes.Numeros; for description searches, each character passes through Funcoes.Letras. The
    ''' returned character replaces the typed one, and other fields accept input unchanged.
    ''' </summary>
    Private Sub txt_Texto_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Texto.KeyPress

        Try

            Select Case cmb_Campos.SelectedIndex
                Case 0
                    e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
                Case 1
                    e.KeyChar = Funcoes.Letras(e.KeyChar)
            End Select

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Re-runs the search when the match mode changes and text is present. In Shown, the field is
    ''' restored before the mode, and a field change clears the text, so restoring the mode there
    ''' finds no text to search with.
    ''' </summary>
    Private Sub cmb_Metodo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_Metodo.SelectedIndexChanged

        Try

            If Trim(txt_Texto.Text) <> "" Then
                Pesquisar()
            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' The code field (index 0) is an exact numeric match, so the mode box is disabled for it. Any
    ''' field change clears the text and returns focus to it, which also refreshes the hint through
    ''' txt_Texto_GotFocus when focus actually moves.
    ''' </summary>
    Private Sub cmb_Campos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_Campos.SelectedIndexChanged

        Try

            Select Case cmb_Campos.SelectedIndex
                Case 0
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select
            txt_Texto.Text = ""
            txt_Texto.Focus()

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Texto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Texto.LostFocus

        Try

            Procedures.SemFocus(txt_Texto, 1) ' Chamando Metodo de Foco

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Aligns headers first, then reads the stay-on-search setting for the current company, branch
    ''' and Nr_Fabricacao through a repository built on the shared base instance from
    ''' ObterInstancia.
    ''' </summary>
    Private Sub frm_PesqMateriais_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Alinha_Header()

        Dim pdvRepositorio As New Mivorio.Empresarial.Repositorio.PDV.PdvRepositorio(Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia())
        _permanecerPesquisa = pdvRepositorio.BuscarConfiguracaoPermanecerPesquisa(Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial, Variaveis.Nr_Fabricacao)
    End Sub

    ''' <summary>
    ''' Runs once the form is visible. It loads icons, tips and saved form configuration, resolves
    ''' the caller, restores the last field and match mode, and for the PAF-ECF caller may search
    ''' immediately.
    ''' </summary>
    Private Sub frm_PesqMateriais_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown

        Try

            Carrega_Imagens()
            Procedures.Dicas_BarraMenu(Me, Me.Nav_Bar)
            Call Procedures.Carrega_Configuracoes_Formulario(Me)
            ' The same fallback as in Pesquisar. It must run before the caller switch below.
            If Variaveis.frm_Chamou = "" Then
                Variaveis.frm_Chamou = Variaveis.frm_Nome
            End If

            ' Each assignment fires its SelectedIndexChanged handler only when the index actually
            ' changes.
            Me.cmb_Campos.SelectedIndex = Variaveis.Codigo_Campo
            ' Convert.ToInt32 turns the stored mode into an index: 0 is a prefix match, 1 is
            ' contains.
            Me.cmb_Metodo.SelectedIndex = Convert.ToInt32(Variaveis.X_Metodo)

            Dim blnPesquisa = False

            Select Case Variaveis.frm_Chamou
                Case "frm_Registros_PAF_ECF"
                    ' A non-numeric, non-blank product text in the caller is treated as a
                    ' description to find. For example, 'PARAFUSO' sets field 1 and contains mode
                    ' and then searches; a numeric text such as '123', or a blank one, does not
                    ' trigger a search.
                    If Not IsNumeric(frm_Registros_PAF_ECF.txt_Produto.Text) Then
                        If Not Trim(frm_Registros_PAF_ECF.txt_Produto.Text) = "" Then
                            blnPesquisa = True
                            Me.cmb_Campos.SelectedIndex = 1
                            Me.cmb_Metodo.SelectedIndex = 1
                            ' The text is set after both combo boxes because the field change
                            ' clears txt_Texto; setting it first would lose it.
                            Me.txt_Texto.Text = frm_Registros_PAF_ECF.txt_Produto.Text
                        End If
                    End If
            End Select

            If blnPesquisa = True Then
                Pesquisar()
            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Pesquisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Pesquisar.Click

        Try

            Pesquisar()

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Despite its name, this calls Selecionar, which itself decides whether several selected rows
    ''' go to Multi_Selecao.
    ''' </summary>
    Private Sub btn_MultiSelecao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_MultiSelecao.Click

        Try

            Selecionar()

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click

        Try

            Me.Close()

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Has no error handler of its own; Selecionar catches its exceptions internally.
    ''' </summary>
    Private Sub dgv_Pesquisa_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgv_Pesquisa.DoubleClick
        Selecionar()
    End Sub

    ''' <summary>
    ''' Enter on the grid selects the current row, and with an empty grid Selecionar exits at once.
    ''' </summary>
    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown

        Try

            If e.KeyCode = Keys.Enter Then
                Selecionar()
            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

End Class

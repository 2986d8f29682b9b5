' Searches products for the current branch, shows their stock and price tables, and writes the
' ones given a quantity as items of a calling quote. On load, Alinha_Header and
' Carrega_Configuracoes_Filial prepare the grids and read the branch settings. Pesquisar builds a
' WHERE filter from the caller name in frm_Chamou, the field chosen in cmb_Campos and the match
' method in cmb_Metodo, then binds the result through Bs_Pesquisa to dgv_Pesquisa. Get_Estoque and
' Get_Tabela_Preco read the current grid row to fill the detail tabs. Selecionar walks the grid's
' quantity column and asks Busca_Cme for each product's code before each insert. Both Pesquisar
' and Selecionar branch on frm_Chamou, so it must be set before either runs.
Imports ADODB

Partial Public Class frm_PesqMateriais_Gravar_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads three settings of the current branch and company into shared variables and the grid
    ''' format. With no matching row, the name flag becomes False and Ds_Renasem becomes empty,
    ''' while Numero_Casas_Decimais_Quantidade keeps its previous value.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Filial()
        Try

            st_Pesquisa.Text = "Aguarde... Carregando Configurações Filial."
            ' DoEvents lets the status label repaint before the blocking query runs.
            Application.DoEvents()

            Dim Rst_Buscas As Recordset = New Recordset
            Dim Sql As String

            With Rst_Buscas
                .ActiveConnection = CnBanco
                ' A client-side cursor is set so that RecordCount below holds the real row count
                ' rather than -1.
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            Sql = "SELECT X_NOME_VENDA_MATERIAIS, NR_RENASEM, " &
                  "NR_CASAS_DECIMAIS_QUANTIDADES " &
                  "FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & Codigo_Filial &
                  " AND CD_EMPRESA = " & Codigo_Empresa
            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Buscas, Sql)
            Sql = String.Empty
            If Rst_Buscas.RecordCount > 0 Then
                If Rst_Buscas.Fields("X_NOME_VENDA_MATERIAIS").Value = True Then
                    X_Nome_Venda_Produto = True
                Else
                    X_Nome_Venda_Produto = False
                End If
                If Not IsDBNull(Rst_Buscas.Fields("NR_RENASEM").Value) Then
                    Ds_Renasem = Rst_Buscas.Fields("NR_RENASEM").Value
                Else
                    Ds_Renasem = ""
                End If
                ' CInt throws on a null decimal count, so the Catch runs and the remaining lines,
                ' including the status reset, are skipped.
                Numero_Casas_Decimais_Quantidade = CInt(Rst_Buscas.Fields("NR_CASAS_DECIMAIS_QUANTIDADES").Value)
                If Numero_Casas_Decimais_Quantidade > 0R Then
                    ' The count becomes a .NET numeric format string: a count of 3 gives "n3",
                    ' which shows 1234.5 as 1,234.500 in an en-US culture. A count of zero leaves
                    ' the designer format in place.
                    dgv_Pesquisa.Columns("NR_QUANTIDADE_VENDA").DefaultCellStyle.Format = "n" & CDbl(Numero_Casas_Decimais_Quantidade)
                End If
            Else
                X_Nome_Venda_Produto = False
                Ds_Renasem = ""
            End If
            Rst_Buscas.Close()
            Rst_Buscas = Nothing

            st_Pesquisa.Text = "Pronto."

        Catch Ex As System.Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                        Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Icons are picked by position in the main form's shared image list, so reordering that list
    ''' changes these buttons.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try

            Nav_Bar.ImageList = frm_Principal.img_Menus
            btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_MultiSelecao.Image = frm_Principal.img_Menus.Images(11)
            btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)

        Catch Ex As System.Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                        Me.Name, Nothing)
        End Try
    End Sub
    Private Sub Pesquisar()
        Try

            ' An empty caller name falls back to this form's name, so none of the caller-specific
            ' filters below match.
            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            ' The old rows are cleared first, so even a search that stops early leaves the grid
            ' empty.
            Ds_Pesquisa.Clear()

            'Tratamento Para Tirar Aspas Simples dos Textos
            txt_Texto.Text = Replace(txt_Texto.Text, "'", "")

            'Buscar Textos Por Pesquisa
            If Not Get_Texto_Pesquisa(txt_Texto, False) Then
                ' A False from Get_Texto_Pesquisa ends the search here, with the grid already
                ' emptied and nothing queried.
                Exit Sub
            End If

            ' CD_MATERIAL > 0 opens the filter, so every later clause can be appended with a
            ' leading AND.
            Dim Cls_One_Filtro As String = "(CD_MATERIAL > 0)"

            ' Outside the products screen itself, a product must either be unrestricted (null) or
            ' list the current branch in CD_FILIAL_MATERIAL, which holds one code or several codes
            ' separated by semicolons. The four patterns match the code alone, in the middle, at
            ' the end or at the start. For branch 2, the values "2", "1;2;5", "1;2" and "2;7"
            ' pass, while "12;3" does not, because each pattern needs a semicolon right next to
            ' the code.
            If Not frm_Chamou = "frm_Materiais" Then
                Cls_One_Filtro &= " AND (" &
                                  "CD_FILIAL_MATERIAL IS NULL OR " &
                                  "CD_FILIAL_MATERIAL = '" & Codigo_Filial & "' OR " &
                                  "CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & ";%' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & "' OR " &
                                  "CD_FILIAL_MATERIAL LIKE '" & Codigo_Filial & ";%')"
            End If

            ' The two invoice callers add a filter built from the entity or client typed on their
            ' parent form. The billing caller also drops items of type '07'.
            Select Case frm_Chamou
                Case "frm_Outras_Notas_Itens"
                    Cls_One_Filtro &= Get_Entidade_Especifica_Filtro(frm_Outras_Notas.txt_Entidade.Text)
                Case "frm_Notas_Faturamento_Itens"
                    Cls_One_Filtro &= Get_Entidade_Especifica_Filtro(frm_Notas_Faturamento.txt_Cliente.Text)
                    Cls_One_Filtro &= " AND (CD_TIPO_ITEM <> '07')"
            End Select
            ' Only items with X_CONTROLADO = 1 are offered to the Policia Federal products caller.
            Select Case frm_Chamou
                Case "frm_Entidades_Produtos_Policia_Federal"
                    Cls_One_Filtro &= " AND (X_CONTROLADO = 1)"
            End Select
            ' Service items are hidden for every caller except the ones listed here, which are
            ' offered both services and goods. Adding a caller to this list is what lets it see
            ' services.
            If Not frm_Chamou = "frm_Tabela_Precos_Itens" And
               Not frm_Chamou = "frm_NotaFiscal_Entrada_Itens" And
               Not frm_Chamou = "frm_Pedidos_Balcao" And
               Not frm_Chamou = "frm_Orcamentos_Balcao" And
               Not frm_Chamou = "frm_Pedidos_Rapido" And
               Not frm_Chamou = "frm_Ordem_Producao_Consumo" And
               Not frm_Chamou = "frm_Ordem_Producao_Produto_Produzido" And
               Not frm_Chamou = "frm_Ordem_Servico_Produtos" And
               Not frm_Chamou = "frm_Entidades_Condicoes_Especiais" And 'Render Metragem
               Not frm_Chamou = "frm_Ordem_Servico_Equipamentos" And
               Not frm_Chamou = "frm_Ordem_Servico" Then
                Cls_One_Filtro &= " AND (X_SERVICO = 0)"
            End If
            ' Only the products screen is shown inactive items; every other caller gets X_ATIVO =
            ' 1.
            If Not frm_Chamou = "frm_Materiais" Then
                Cls_One_Filtro &= " AND (X_ATIVO = 1)"
            End If

            'Filtrar Dados da Filial Selecionada
            Cls_One_Filtro = Cls_One_Filtro & " AND (CD_FILIAL = " & Codigo_Filial & ")"

            ' A blank box searches with the caller and branch filters alone, so it lists every
            ' product that passes them.
            Select Case Trim(txt_Texto.Text)
                Case "" 'Não Foi Digitada Pesquisa
                Case Else 'Tem Texto Para Pesquisar
                    Select Case cmb_Campos.SelectedIndex
                        Case 0 'Código Item Negócio
                            ' The code is parsed with the invariant culture, so "1,500" reads as
                            ' 1500 whatever the machine's culture is. Text that is not a number
                            ' throws, and the Catch stops the search.
                            Dim Codigo_Material As Decimal = Decimal.Parse(Trim(txt_Texto.Text), System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture)
                            Cls_One_Filtro = Cls_One_Filtro & " AND (CD_MATERIAL =" & Codigo_Material.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"
                        Case 1 'Descrição Produto
                            ' Index 0 of cmb_Metodo means "starts with" (the text followed by %).
                            ' Any other index means "contains" (% on both sides). The same pattern
                            ' repeats for each text field below.
                            If cmb_Metodo.SelectedIndex = 0 Then 'Começa Por
                                Cls_One_Filtro = Cls_One_Filtro & " AND (DS_MATERIAL Like '" & txt_Texto.Text & "%')"
                            Else 'Contém
                                Cls_One_Filtro = Cls_One_Filtro & " AND (DS_MATERIAL Like '%" & txt_Texto.Text & "%')"
                            End If
                        Case 2 'Nome Fiscal Produto
                            If cmb_Metodo.SelectedIndex = 0 Then 'Começa Por
                                Cls_One_Filtro = Cls_One_Filtro & " AND (DS_MATERIAL_NF Like '" & txt_Texto.Text & "%')"
                            Else 'Contém
                                Cls_One_Filtro = Cls_One_Filtro & " AND (DS_MATERIAL_NF Like '%" & txt_Texto.Text & "%')"
                            End If
                        ' The barcode search still reads cmb_Metodo even though that combo is
                        ' disabled for this field; the disabled combo keeps whichever method was
                        ' selected last.
                        Case 3 'Código de Barras Produto
                            If cmb_Metodo.SelectedIndex = 0 Then 'Começa Por
                                Cls_One_Filtro = Cls_One_Filtro & " AND (CD_CODBARRA Like '" & txt_Texto.Text & "%')"
                            Else 'Contém
                                Cls_One_Filtro = Cls_One_Filtro & " AND (CD_CODBARRA Like '%" & txt_Texto.Text & "%')"
                            End If
                        Case 4 'Código de Identificação
                            ' When the linked-code setting read in Shown is on, the text returned
                            ' by Get_Materiais_Codigo_Identificacao is placed inside the same
                            ' parentheses. It therefore extends the CD_IDENTIFICACAO condition
                            ' rather than adding a separate AND clause.
                            If Not X_Pesquisa_Cod_Identificacao_Vinculado Then
                                If cmb_Metodo.SelectedIndex = 0 Then 'Começa Por
                                    Cls_One_Filtro = Cls_One_Filtro & " AND (CD_IDENTIFICACAO Like '" & txt_Texto.Text & "%')"
                                Else 'Contém
                                    Cls_One_Filtro = Cls_One_Filtro & " AND (CD_IDENTIFICACAO Like '%" & txt_Texto.Text & "%')"
                                End If
                            Else
                                If cmb_Metodo.SelectedIndex = 0 Then 'Começa Por
                                    Cls_One_Filtro = Cls_One_Filtro & " AND (CD_IDENTIFICACAO Like '" & txt_Texto.Text & "%'" & Get_Materiais_Codigo_Identificacao(txt_Texto.Text, False, "") & ")"
                                Else 'Contém
                                    Cls_One_Filtro = Cls_One_Filtro & " AND (CD_IDENTIFICACAO Like '%" & txt_Texto.Text & "%'" & Get_Materiais_Codigo_Identificacao(txt_Texto.Text, False, "") & ")"
                                End If
                            End If
                        Case 5 'SubGrupo
                            If cmb_Metodo.SelectedIndex = 0 Then 'Começa Por
                                Cls_One_Filtro = Cls_One_Filtro & " AND (DS_SUBGRUPO Like '" & txt_Texto.Text & "%')"
                            Else 'Contém
                                Cls_One_Filtro = Cls_One_Filtro & " AND (DS_SUBGRUPO Like '%" & txt_Texto.Text & "%')"
                            End If
                        Case 6 'Marca
                            If cmb_Metodo.SelectedIndex = 0 Then 'Começa Por
                                Cls_One_Filtro = Cls_One_Filtro & " AND (DS_MARCA Like '" & txt_Texto.Text & "%')"
                            Else 'Contém
                                Cls_One_Filtro = Cls_One_Filtro & " AND (DS_MARCA Like '%" & txt_Texto.Text & "%')"
                            End If
                        Case 7 'Observações
                            If cmb_Metodo.SelectedIndex = 0 Then 'Começa Por
                                Cls_One_Filtro = Cls_One_Filtro & " AND (DS_OBS Like '" & txt_Texto.Text & "%')"
                            Else 'Contém
                                Cls_One_Filtro = Cls_One_Filtro & " AND (DS_OBS Like '%" & txt_Texto.Text & "%')"
                            End If
                        Case 8 'Inteligente
                            If cmb_Metodo.SelectedIndex = 0 Then 'Começa Por
                                Cls_One_Filtro = Cls_One_Filtro & " AND (CD_INTELIGENTE Like '" & txt_Texto.Text & "%')"
                            Else 'Contém
                                Cls_One_Filtro = Cls_One_Filtro & " AND (CD_INTELIGENTE Like '%" & txt_Texto.Text & "%')"
                            End If
                        Case 9 'Código Tipo Item
                            ' The item type code is matched exactly and ignores the method combo.
                            Cls_One_Filtro = Cls_One_Filtro & " AND (CD_TIPO_ITEM = '" & txt_Texto.Text & "')"
                        Case 10 'Tipo Item
                            If cmb_Metodo.SelectedIndex = 0 Then 'Começa Por
                                Cls_One_Filtro = Cls_One_Filtro & " AND (DS_TIPO Like '" & txt_Texto.Text & "%')"
                            Else 'Contém
                                Cls_One_Filtro = Cls_One_Filtro & " AND (DS_TIPO Like '%" & txt_Texto.Text & "%')"
                            End If
                    End Select
            End Select

            ' In "contains" mode the whole filter goes through Monta_Filtro_Like, and its return
            ' value replaces the filter. Only the method index is checked, so this also happens
            ' for code and type-code searches and for a blank box.
            If cmb_Metodo.SelectedIndex = 1 Then 'Contém
                Cls_One_Filtro = Monta_Filtro_Like(Cls_One_Filtro, txt_Texto)
            End If
            ' The filter is wrapped in one outer pair of parentheses, and the results are sorted
            ' by product description.
            Dim Sql As String = "SELECT * FROM DBO.SEL_MATERIAIS_PESQUISA WHERE " & "(" & Cls_One_Filtro & ")" & " ORDER BY DS_MATERIAL"

            st_Pesquisa.Text = "Aguarde... Pesquisando Dados."
            Application.DoEvents()

            Loading_Inicia()
            ' Set_Data_Pesquisa fills the SEL_MATERIAIS_PESQUISA table of Ds_Pesquisa. The binding
            ' source then feeds both the navigator and the grid, so they move together over the
            ' same rows.
            Set_Data_Pesquisa(Sql, Ds_Pesquisa, "SEL_MATERIAIS_PESQUISA", 0)
            Bs_Pesquisa.DataSource = Ds_Pesquisa
            Bs_Pesquisa.DataMember = Ds_Pesquisa.Tables("SEL_MATERIAIS_PESQUISA").TableName
            Nav_Bar.BindingSource = Bs_Pesquisa
            dgv_Pesquisa.DataSource = Bs_Pesquisa

            ' RowCount is read after binding, so it reflects the new result.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
                ' The cursor lands on the first row's quantity cell, ready for the user to type
                ' the amounts that Selecionar later reads. That column must exist in the grid, or
                ' this line throws.
                dgv_Pesquisa.CurrentCell = dgv_Pesquisa.Item("NR_QUANTIDADE_VENDA", 0)
            End If
            Loading_Fim()

            Cls_One_Filtro = String.Empty
            Sql = String.Empty

            st_Pesquisa.Text = "Pronto."

        Catch Ex As System.Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                        Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' With rows in the grid, this sets the status text and closes the form; with an empty grid
    ''' nothing happens.
    ''' </summary>
    Private Sub Multi_Selecao()
        Try

            If dgv_Pesquisa.RowCount > 0 Then

                st_Pesquisa.Text = "Aguarde... Selecionando Dados."

                Select Case frm_Chamou
                    Case ""
                End Select

                Call Close()

            End If

        Catch Ex As System.Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                        Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Returns a code for a product and client by trying four sources in turn: the company-level
    ''' view, the product record, the product's subgroup, then the branch. At each level,
    ''' Verifica_UF_Filial_Entidade picks CD_CME_DUF when it returns True and CD_CME_FUF otherwise,
    ''' and the first numeric value wins. The function yields 0, the default Long, when Cod_Produto
    ''' is not numeric, when no level yields a number, or when an exception reaches the Catch.
    ''' </summary>
    Private Function Busca_Cme(Cod_Produto As String, Cod_Cliente As String) As Long
        Try

            If IsNumeric(Cod_Produto) Then

                Dim Sql As String = ""

                Dim Rst_Buscas_CME_Empresa As Recordset = New Recordset
                With Rst_Buscas_CME_Empresa
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With
                Sql = "SELECT CD_CME_DUF, CD_CME_FUF, DS_CME_DUF, DS_CME_FUF FROM DBO.SEL_MATERIAIS_CME_EMPRESA" &
                      " WHERE CD_MATERIAL = " & Cod_Produto &
                      " AND CD_EMPRESA = " & Codigo_Empresa
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Buscas_CME_Empresa, Sql)
                Sql = String.Empty
                If Rst_Buscas_CME_Empresa.RecordCount > 0 Then

                    ' Cod_Cliente must convert with CInt. Blank or non-numeric client text throws
                    ' here as soon as any level has a row, and the caller then gets 0.
                    If Verifica_UF_Filial_Entidade(CInt(Codigo_Filial), CInt(Cod_Cliente)) Then
                        ' A null or non-numeric column at this level falls through to the next
                        ' level instead of returning.
                        If IsNumeric(Rst_Buscas_CME_Empresa.Fields("CD_CME_DUF").Value) Then
                            Return CLng(Rst_Buscas_CME_Empresa.Fields("CD_CME_DUF").Value)
                        End If
                    Else
                        If IsNumeric(Rst_Buscas_CME_Empresa.Fields("CD_CME_FUF").Value) Then
                            Return CLng(Rst_Buscas_CME_Empresa.Fields("CD_CME_FUF").Value)
                        End If
                    End If
                End If

                Rst_Buscas_CME_Empresa = Nothing

                Dim Rst_Buscas_CME_Cadastro_Material As Recordset = New Recordset

                frm_Principal.st_Status.Text = "Aguarde... Buscando Natureza Estoque Cadastro Produto."
                Application.DoEvents()

                With Rst_Buscas_CME_Cadastro_Material
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    If .State = ObjectStateEnum.adStateOpen Then
                        .Close()
                    End If
                End With
                ' Second level: the product's own record.
                Sql = "SELECT CD_CME_DUF, CD_CME_FUF FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = " & Cod_Produto & ""
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Buscas_CME_Cadastro_Material, Sql)
                Sql = String.Empty
                If Rst_Buscas_CME_Cadastro_Material.RecordCount > 0 Then

                    If Verifica_UF_Filial_Entidade(CInt(Codigo_Filial), CInt(Cod_Cliente)) Then
                        If IsNumeric(Rst_Buscas_CME_Cadastro_Material.Fields("CD_CME_DUF").Value) Then
                            Return CLng(Rst_Buscas_CME_Cadastro_Material.Fields("CD_CME_DUF").Value)
                        End If
                    Else
                        If IsNumeric(Rst_Buscas_CME_Cadastro_Material.Fields("CD_CME_FUF").Value) Then
                            Return CLng(Rst_Buscas_CME_Cadastro_Material.Fields("CD_CME_FUF").Value)
                        End If
                    End If
                End If

                Rst_Buscas_CME_Cadastro_Material = Nothing

                frm_Principal.st_Status.Text = "Aguarde... Buscando Natureza Estoque SubGrupo."
                Application.DoEvents()

                Dim Rst_Buscas_CME_SubGrupo As Recordset = New Recordset
                With Rst_Buscas_CME_SubGrupo
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    If .State = ObjectStateEnum.adStateOpen Then
                        .Close()
                    End If
                End With
                ' Third level: the subgroup the product belongs to, joined on CD_SUBGRUPO.
                Sql = "SELECT dbo.TBL_MATERIAIS.CD_MATERIAL, dbo.TBL_MATERIAIS_SUBGRUPO.CD_CME_DUF, dbo.TBL_MATERIAIS_SUBGRUPO.CD_CME_FUF " &
                        "FROM dbo.TBL_MATERIAIS INNER JOIN " &
                        "dbo.TBL_MATERIAIS_SUBGRUPO ON dbo.TBL_MATERIAIS.CD_SUBGRUPO = dbo.TBL_MATERIAIS_SUBGRUPO.CD_SUBGRUPO " &
                        "WHERE dbo.TBL_MATERIAIS.CD_MATERIAL = " & Cod_Produto & ""
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Buscas_CME_SubGrupo, Sql)
                Sql = String.Empty
                If Rst_Buscas_CME_SubGrupo.RecordCount > 0 Then

                    If Verifica_UF_Filial_Entidade(CInt(Codigo_Filial), CInt(Cod_Cliente)) Then
                        If IsNumeric(Rst_Buscas_CME_SubGrupo.Fields("CD_CME_DUF").Value) Then
                            Return CLng(Rst_Buscas_CME_SubGrupo.Fields("CD_CME_DUF").Value)
                        End If
                    Else
                        If IsNumeric(Rst_Buscas_CME_SubGrupo.Fields("CD_CME_FUF").Value) Then
                            Return CLng(Rst_Buscas_CME_SubGrupo.Fields("CD_CME_FUF").Value)
                        End If
                    End If
                End If

                Rst_Buscas_CME_SubGrupo = Nothing

                frm_Principal.st_Status.Text = "Aguarde... Buscando Natureza Estoque Filial."
                Application.DoEvents()

                Dim Rst_Buscas_CME_Filial As Recordset = New Recordset
                With Rst_Buscas_CME_Filial
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    If .State = ObjectStateEnum.adStateOpen Then
                        .Close()
                    End If
                End With
                ' Last level: the current branch, filtered only by CD_FILIAL.
                Sql = "SELECT CD_CME_DUF, CD_CME_FUF FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & Codigo_Filial & ""
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Buscas_CME_Filial, Sql)
                Sql = String.Empty
                If Rst_Buscas_CME_Filial.RecordCount > 0 Then

                    If Verifica_UF_Filial_Entidade(CInt(Codigo_Filial), CInt(Cod_Cliente)) Then
                        If IsNumeric(Rst_Buscas_CME_Filial.Fields("CD_CME_DUF").Value) Then
                            Return CLng(Rst_Buscas_CME_Filial.Fields("CD_CME_DUF").Value)
                        End If
                    Else
                        If IsNumeric(Rst_Buscas_CME_Filial.Fields("CD_CME_FUF").Value) Then
                            Return CLng(Rst_Buscas_CME_Filial.Fields("CD_CME_FUF").Value)
                        End If
                    End If
                End If

                Rst_Buscas_CME_Filial = Nothing

            End If

            ' The status is reset only when no level returned a value; an early Return leaves the
            ' last "Aguarde" message on the main form.
            frm_Principal.st_Status.Text = "Pronto."

        Catch Ex As System.Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                        Me.Name, Nothing)
        End Try
    End Function
    ''' <summary>Centres the headers of the product grid and keeps it to its designer columns.</summary>
    Private Sub Alinha_Header()
        Try
            For Each Coluna As DataGridViewColumn In dgv_Pesquisa.Columns
                Coluna.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Next
            ' With automatic columns off, binding a table fills only the columns defined in the
            ' designer. The same is set for the stock, totals and price grids, and Load calls this
            ' before any binding.
            dgv_Pesquisa.AutoGenerateColumns = False
            dgv_Estoque.AutoGenerateColumns = False
            dgv_Estoque_Totais.AutoGenerateColumns = False
            dgv_Tabela_Preco.AutoGenerateColumns = False
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Takes a product name typed in the report form that called (frm_Chamou "frm_Rel_..."): the
    ''' box named in txt_Relatorio becomes a "contains" search on the name.
    ''' </summary>
    Private Sub Get_Campo_Digitado_Relatorios()
        Try
            ' OpenForms is indexed by form Name and returns Nothing when that form is not open,
            ' which ends the method without a message.
            Dim Relatorio As Form = Application.OpenForms(frm_Chamou)
            If Relatorio Is Nothing Then Exit Sub
            ' The search is recursive, so a box placed inside panels or tabs of the report is
            ' found. Only the first match is used.
            Dim Campo() As Control = Relatorio.Controls.Find(txt_Relatorio, True)
            If Campo.Length = 0 Then Exit Sub
            ' Numeric or blank text is not carried over. X_Pesquisa_Nome_Digitado, set here, is
            ' what makes the Shown handler run Pesquisar afterwards.
            If Not IsNumeric(Campo(0).Text) AndAlso Trim(Campo(0).Text) <> "" Then
                X_Pesquisa_Nome_Digitado = True
                cmb_Campos.SelectedIndex = 1
                cmb_Metodo.SelectedIndex = 1
                txt_Texto.Text = Campo(0).Text
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>Stock of the current product in every branch of the company, with the totals.</summary>
    Private Sub Get_Estoque()
        Try
            ' Nothing is queried when there is no current row, or when its CD_MATERIAL is null
            ' (which & "" turns into an empty string). In both cases the tab keeps its previous
            ' data.
            If dgv_Pesquisa.CurrentRow Is Nothing Then Exit Sub
            Dim Material As String = dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value & ""
            If Not IsNumeric(Material) Then Exit Sub

            ' Both queries share this list of sums and this filter, so the per-branch rows and the
            ' totals row add up the same columns.
            Dim Campos As String = "SUM(NR_QUANTIDADE_ORDEM_COMPRA) AS NR_QUANTIDADE_ORDEM_COMPRA, SUM(NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO) AS NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO, " &
                                   "SUM(NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO) AS NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO, SUM(NR_QUANTIDADE_ORCAMENTO) AS NR_QUANTIDADE_ORCAMENTO, " &
                                   "SUM(NR_QUANTIDADE_ORDEM_SERVICO) AS NR_QUANTIDADE_ORDEM_SERVICO, SUM(NR_QUANTIDADE_PEDIDOS) AS NR_QUANTIDADE_PEDIDOS, " &
                                   "SUM(NR_QUANTIDADE_REQUISICAO) AS NR_QUANTIDADE_REQUISICAO, SUM(NR_ESTOQUE) AS NR_ESTOQUE, SUM(NR_ESTOQUE_DISPONIVEL) AS NR_ESTOQUE_DISPONIVEL"
            Dim Filtro As String = " FROM DBO.SEL_CONSULTA_ESTOQUE_KARDEX WHERE (CD_MATERIAL = " & CLng(Material) & ") AND (CD_EMPRESA = " & Codigo_Empresa & ")"

            ' A new DataSet on each call replaces whatever the grids showed for the previous
            ' product.
            Dim Ds_Estoque As New DataSet
            ' The first query gives one row per branch and identification code. The second has no
            ' GROUP BY and returns a single totals row. For example, NR_ESTOQUE of 10 in branch 1
            ' and 5 in branch 2 gives rows of 10 and 5 and a total of 15.
            Set_Data_Pesquisa("SELECT CD_FILIAL, DS_FILIAL, CD_IDENTIFICACAO, " & Campos & Filtro & " GROUP BY CD_FILIAL, DS_FILIAL, CD_IDENTIFICACAO ORDER BY CD_FILIAL", Ds_Estoque, "ESTOQUE", 0L)
            Set_Data_Pesquisa("SELECT " & Campos & Filtro, Ds_Estoque, "ESTOQUE_TOTAIS", 0L)
            dgv_Estoque.DataSource = Ds_Estoque.Tables("ESTOQUE")
            dgv_Estoque_Totais.DataSource = Ds_Estoque.Tables("ESTOQUE_TOTAIS")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>The price-table entries of the current product.</summary>
    Private Sub Get_Tabela_Preco()
        Try
            If dgv_Pesquisa.CurrentRow Is Nothing Then Exit Sub
            Dim Material As String = dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value & ""
            If Not IsNumeric(Material) Then Exit Sub

            Dim Ds_Tabela As New DataSet
            ' Rows come in price-table, then item order. Unlike the stock query, this one has no
            ' company or branch condition.
            Set_Data_Pesquisa("SELECT CD_TABELA_PRECO, DS_TABELA_PRECO, CD_ITEM, DS_FORMA_PAGAMENTO, DS_UNIDADE, VL_UNITARIO, PR_COMISSAO FROM DBO.SEL_TABELA_PRECOS_ITENS " &
                              "WHERE (CD_MATERIAL = " & CLng(Material) & ") ORDER BY CD_TABELA_PRECO, CD_ITEM", Ds_Tabela, "SEL_TABELA_PRECOS_ITENS", 0L)
            dgv_Tabela_Preco.DataSource = Ds_Tabela.Tables("SEL_TABELA_PRECOS_ITENS")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Writes every product whose quantity was typed in NR_QUANTIDADE_VENDA as an item of the
    ''' quote of the calling form (frm_Orcamentos_Balcao, frm_Orcamentos_Itens), at its sale price
    ''' and with the CME of Busca_Cme; the caller reloads its items and totals once this window
    ''' closes. The stock consult ("_Estoque") only closes the window.
    ''' </summary>
    Private Sub Selecionar()
        Try
            ' EndEdit commits a quantity still being typed; otherwise the cell under edit would be
            ' read with its old value.
            dgv_Pesquisa.EndEdit()

            Dim Orcamento As String = ""
            Dim Cliente As String = ""
            ' Only the two quote callers supply a quote and a client. For any other caller
            ' Orcamento stays empty, IsNumeric fails, nothing is written and the form just closes.
            Select Case frm_Chamou
                Case "frm_Orcamentos_Balcao"
                    Orcamento = frm_Orcamentos_Balcao.lbl_Cod.Text
                    Cliente = frm_Orcamentos_Balcao.txt_Cliente.Text
                Case "frm_Orcamentos_Itens"
                    Orcamento = frm_Orcamentos_Itens.ed_Orcamento.Text
                    ' For the items caller, the client comes from frm_Orcamentos, not from the
                    ' items form itself.
                    Cliente = frm_Orcamentos.txt_Cliente.Text
            End Select

            If IsNumeric(Orcamento) Then
                st_Pesquisa.Text = "Aguarde... Gravando Itens."
                Application.DoEvents()

                For Each Linha As DataGridViewRow In dgv_Pesquisa.Rows
                    Dim Quantidade As String = Linha.Cells("NR_QUANTIDADE_VENDA").Value & ""
                    ' Rows with a blank, non-numeric, zero or negative quantity are skipped, so
                    ' only products given an amount are written.
                    If Not IsNumeric(Quantidade) OrElse CDbl(Quantidade) <= 0 Then Continue For

                    Dim Material As String = Linha.Cells("CD_MATERIAL").Value & ""
                    ' A missing or non-numeric sale price is written as 0.
                    Dim Unitario As Double = If(IsNumeric(Linha.Cells("VL_VENDA").Value), CDbl(Linha.Cells("VL_VENDA").Value), 0)
                    ' The item number is fetched inside the loop, after the previous row's INSERT,
                    ' so each lookup sees the rows already written.
                    Dim Item As Long = Busca_MaxItem("CD_ITEM", "TBL_ORCAMENTOS_ITENS", "CD_ORCAMENTO = " & CLng(Orcamento))

                    ' A new command for each row keeps its parameter list at exactly ten. The
                    ' parameters bind to the ? marks by position, so their Append order must match
                    ' the column list.
                    Dim Cmd As New ADODB.Command
                    Cmd.ActiveConnection = CnBanco
                    Cmd.CommandText = "INSERT INTO DBO.TBL_ORCAMENTOS_ITENS (CD_ORCAMENTO, CD_ITEM, CD_USUARIO, CD_USUARIOAT, CD_MATERIAL, DS_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, CD_CME, DT_CADASTRO, DT_ATUALIZACAO) " &
                                      "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE(), GETDATE())"
                    Cmd.Parameters.Append(Cmd.CreateParameter("CD_ORCAMENTO", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , CLng(Orcamento)))
                    Cmd.Parameters.Append(Cmd.CreateParameter("CD_ITEM", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , Item))
                    Cmd.Parameters.Append(Cmd.CreateParameter("CD_USUARIO", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , Codigo_Usuario))
                    Cmd.Parameters.Append(Cmd.CreateParameter("CD_USUARIOAT", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , Codigo_Usuario))
                    Cmd.Parameters.Append(Cmd.CreateParameter("CD_MATERIAL", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , CLng(Material)))
                    Cmd.Parameters.Append(Cmd.CreateParameter("DS_MATERIAL", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 250, Linha.Cells("DS_MATERIAL").Value & ""))
                    Cmd.Parameters.Append(Cmd.CreateParameter("NR_QUANTIDADE", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, , CDbl(Quantidade)))
                    Cmd.Parameters.Append(Cmd.CreateParameter("VL_UNITARIO", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, , Unitario))
                    ' The total is rounded to two places with Math.Round's default to-even rule.
                    ' For example, 1.5 × 2.25 = 3.375 gives 3.38, while 0.5 × 0.125 = 0.0625 gives
                    ' 0.06.
                    Cmd.Parameters.Append(Cmd.CreateParameter("VL_TOTAL", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, , Math.Round(Unitario * CDbl(Quantidade), 2)))
                    ' CD_CME is 0 when Busca_Cme finds nothing.
                    Cmd.Parameters.Append(Cmd.CreateParameter("CD_CME", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , Busca_Cme(Material, Cliente)))
                    Cmd.Execute()

                    ' Atualiza_Registro_D4 runs once for each inserted item, keyed by quote and
                    ' item number.
                    Atualiza_Registro_D4(Orcamento, CStr(Item), "ORCAMENTO_ITEM", False, 0)
                Next

                ' GravarMD5 runs once after the loop, over the whole quote's item rows, so it
                ' covers every item written in this pass.
                GravarMD5(String.Format("CD_ORCAMENTO = {0}", CLng(Orcamento)), "TBL_ORCAMENTOS_ITENS", "")
            End If

            ' The form closes whether or not any row was written. An exception in any row sends
            ' control to the Catch: rows inserted before it stay in the table and the form stays
            ' open.
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

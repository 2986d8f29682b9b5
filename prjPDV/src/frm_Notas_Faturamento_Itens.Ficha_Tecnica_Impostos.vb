' Expands a product that has a technical sheet into its component items on the current invoice,
' and works out the tax rates each component is written with. Gerar_Produtos_Ficha_Tecnica_Faturar
' reads the CME's generation mode and loads the sheet rows marked for the invoice. For each row it
' builds an Impostos_Produtos object, which Get_Aliquota_Impostos_Produtos fills in place before
' the row is inserted into TBL_NOTAS_FATURAMENTO_ITENS. Get_Aliquota_Impostos_Produtos tries the
' tax grade first and only falls back to CME flags, the entity's state registration and material
' or state-view rates when the grade returns no row. Parametro_Texto builds the text parameters
' bound to the '?' placeholders of both the item INSERT and the observation UPDATE.
Imports Pririro.Fiscal
Imports ADODB

Partial Public Class frm_Notas_Faturamento_Itens
    Inherits System.Windows.Forms.Form

#Region "Subs"

    ''' <summary>
    ''' Returns True only in mode 2 of the CME's NR_GERAR_PRODUTOS_FICHA_TECNICA, the mode that also
    ''' appends a note to the invoice observation; mode 1 generates the component items and returns
    ''' False. Any exception is reported through Trata_Erros, and the function then returns whatever
    ''' x_Retorno held at that moment, so a failure after the mode-2 flag was set still returns
    ''' True.
    ''' </summary>
    Private Function Gerar_Produtos_Ficha_Tecnica_Faturar() As Boolean
        Dim x_Retorno As Boolean = False
        Try

            ' Formata_Campos is called before the guards, so the checks below read the text boxes
            ' as it leaves them.
            Call Formata_Campos()

            ' Generation proceeds only when lbl_ID is not numeric, the CME and product codes are
            ' numeric and the quantity is above zero. CDbl on a non-numeric quantity throws and
            ' ends in the Catch, which returns False.
            If IsNumeric(lbl_ID.Text) Then Exit Function
            If Not IsNumeric(txt_CME.Text) Then Exit Function
            If Not IsNumeric(txt_Produto.Text) Then Exit Function
            If CDbl(txt_NrQuantidade.Text) <= 0 Then Exit Function


            ' Each status message is followed by Application.DoEvents so the label repaints before
            ' the next blocking database call.
            st_Status.Text = "Aguarde... Verificando se Gera Ficha Técnica."
            Application.DoEvents()

            ' Busca_Campo_Tabela reads one column of TBL_CME for the CME typed on the form, and
            ' the result is held as text.
            Dim X_NR_GERAR_PRODUTOS_FICHA_TECNICA As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                                                 Me.Name,
                                                                                 "NR_GERAR_PRODUTOS_FICHA_TECNICA",
                                                                                 "TBL_CME",
                                                                                 "CD_CME = " & txt_CME.Text,
                                                                                 "",
                                                                                 "",
                                                                                 False)
            ' A null, empty or non-numeric setting counts as 0, which matches neither 1 nor 2, so
            ' nothing is generated and False is returned.
            If Not IsNumeric(X_NR_GERAR_PRODUTOS_FICHA_TECNICA) Then X_NR_GERAR_PRODUTOS_FICHA_TECNICA = 0

            ' Modes 1 and 2 both generate component items; any other value skips everything below.
            If CDbl(X_NR_GERAR_PRODUTOS_FICHA_TECNICA) = 1 Or CDbl(X_NR_GERAR_PRODUTOS_FICHA_TECNICA) = 2 Then

                st_Status.Text = "Aguarde... Pesquisando Produto a Produzir."
                Application.DoEvents()

                ' x_Retorno is set before any work is done, so mode 2 returns True whether or not
                ' any component rows are found.
                If CDbl(X_NR_GERAR_PRODUTOS_FICHA_TECNICA) = 2 Then
                    x_Retorno = True
                End If

                Dim ssql As String = ""
                Dim Tabela As New ADODB.Recordset
                Dim x_Existe_Ficha As Boolean = False

                ' A client-side cursor makes RecordCount report the real row count once
                ' Abrir_RecordSet has opened the recordset.
                Dim Tabela_A As New ADODB.Recordset

                With Tabela_A
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' The aggregate query always yields exactly one row. It holds 1 when the material
                ' has any technical sheet rows at all, whatever their X_GERAR_ITEM_NFE value, and
                ' 0 otherwise.
                ssql = "SELECT " &
                            " CASE " &
                                " WHEN COUNT(*) > 0 THEN 1 " &
                                " ELSE 0 " &
                            " END AS X_TEM_NOTA_TECNICA " &
                       " FROM dbo.SEL_MATERIAIS_FICHA_TECNICA " &
                       " WHERE CD_MATERIAL = " & txt_Produto.Text

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                     "",
                                     Tabela_A,
                                     ssql)
                ssql = String.Empty

                If Tabela_A.RecordCount > 0 Then
                    x_Existe_Ficha = CBool(Tabela_A.Fields("X_TEM_NOTA_TECNICA").Value)
                End If

                Tabela_A.Close()
                Tabela_A = Nothing

                ' The missing-sheet warning does not stop the method. The next query then finds no
                ' rows, nothing is inserted, and only the mode-2 observation step can still run.
                If Not x_Existe_Ficha Then MsgBox("NÃO EXISTE ITENS DA FICHA TÉCNICA!", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                With Tabela
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With
                ' Only sheet rows flagged X_GERAR_ITEM_NFE = 1 become invoice items, so a material
                ' can have a sheet and still generate nothing here.
                ssql = "SELECT * FROM DBO.SEL_MATERIAIS_FICHA_TECNICA WHERE X_GERAR_ITEM_NFE = 1 AND CD_MATERIAL = " & txt_Produto.Text
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tabela, ssql)
                ' The inner Try/Finally closes Tabela even when an insert throws; the exception
                ' still reaches the outer Catch afterwards.
                Try
                ssql = String.Empty

                If Tabela.RecordCount > 0 Then

                    ' Progress during item generation is written to the main form's status label
                    ' rather than this form's.
                    frm_Principal.st_Status.Text = "Aguarde... Gerando Código Item Consumo."
                    Application.DoEvents()

                    ' The value Busca_MaxItem returns for this invoice's CD_ITEM column becomes
                    ' the first component's item number, and it is incremented after each insert.
                    ' Components therefore get consecutive numbers: 7, 8 and 9 for three sheet
                    ' rows when the call returns 7.
                    Dim Cod_ItemFicha As Integer = Busca_MaxItem("CD_ITEM",
                                                               "TBL_NOTAS_FATURAMENTO_ITENS",
                                                               "CD_LANCAMENTO = " & frm_Notas_Faturamento.lbl_Cod.Text)

                    Dim dsConsulta As New DataSet

                    While Not Tabela.EOF

                        ' A new tax object is built for each sheet row from the invoice, the
                        ' component material, the client and Ds_UF_Entidade.
                        ' Get_Aliquota_Impostos_Produtos fills its CME, CME description and rates
                        ' in place before the INSERT reads them.
                        Dim dadosImpactoProdutos As New frm_Notas_Faturamento_Itens.Impostos_Produtos(ed_Lancamento.Text,
                                                                                                      Tabela.Fields("CD_MATERIAL_FICHA_TECNICA").Value,
                                                                                                      ed_Cliente.Text,
                                                                                                      Ds_UF_Entidade)

                        ' Errors inside this call are caught and reported there, so the loop goes
                        ' on and inserts the row with whatever rates were set before the failure.
                        Call Get_Aliquota_Impostos_Produtos(dadosImpactoProdutos)

                        ' The component quantity is the sheet's per-unit quantity times the
                        ' quantity typed for the main product, e.g. 0.5 per unit with 4 typed
                        ' gives 2. It is held as text and converted again with CDbl when the SQL
                        ' is built.
                        Dim x_NR_Quantidade_Produto_Ficha_Tecnica As String = CDbl(Tabela.Fields("NR_QUANTIDADE").Value * CDbl(txt_NrQuantidade.Text))
                        frm_Principal.st_Status.Text = "Aguarde... Gravando Itens."
                        Application.DoEvents()


                        Dim cmdInserirItem As New ADODB.Command
                        cmdInserirItem.ActiveConnection = CnBanco
                        cmdInserirItem.CommandType = CommandTypeEnum.adCmdText
                        ' Numeric values are spliced into the SQL text, while the five '?'
                        ' placeholders take the text parameters appended below. CDbl values become
                        ' text in the current culture, so Replace swaps a decimal comma for the
                        ' point SQL Server expects, e.g. 12,5 becomes 12.5.
                        ' NR_QUANTIDADE_PRODUTO_PRINCIPAL_FT keeps the main product's quantity,
                        ' and VL_TOTAL is the component quantity times VL_VENDA_FICHA_TECNICA,
                        ' e.g. 2 × 3,75 = 7,5, written as 7.5.
                        cmdInserirItem.CommandText = "INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS " &
                                        "(    CD_LANCAMENTO," &
                                              " CD_ITEM," &
                                              " CD_MATERIAL," &
                                              " CD_USUARIO," &
                                              " CD_USUARIOAT," &
                                              " CD_CME," &
                                              " DS_CME," &
                                              " AL_ICMS," &
                                              " Al_ICMS_SUBST," &
                                              " AL_MARGEM_SUBST," &
                                              " PR_REDUCAO," &
                                              " CD_VENDEDOR," &
                                              " NR_QUANTIDADE_PRODUTO_PRINCIPAL_FT," &
                                              " NR_QUANTIDADE," &
                                              " VL_UNITARIO," &
                                              " VL_TOTAL," &
                                              " DS_MATERIAL," &
                                              " DS_UNIDADE," &
                                              " DT_ATUALIZACAO)" &
                                      "VALUES " &
                                      "(?, " &
                                              CStr(Cod_ItemFicha) & ", " &
                                              Tabela.Fields("CD_MATERIAL_FICHA_TECNICA").Value & ", " &
                                              Variaveis.Codigo_Usuario & ", " &
                                              Variaveis.Codigo_Usuario & ", " &
                                              dadosImpactoProdutos.Cod_CME & ", " &
                                              "?, " &
                                              Replace(CDbl(dadosImpactoProdutos.Aliquota_ICMS), ",", ".") & ", " &
                                              Replace(CDbl(dadosImpactoProdutos.Aliquota_ICMS_ST), ",", ".") & ", " &
                                              Replace(CDbl(dadosImpactoProdutos.Aliquota_Margem_ST), ",", ".") & ", " &
                                              Replace(CDbl(dadosImpactoProdutos.Pr_Reducao_ICMS), ",", ".") & ", " &
                                              "?, " &
                                              Replace(CDbl(txt_NrQuantidade.Text), ",", ".") & ", " &
                                              Replace(CDbl(x_NR_Quantidade_Produto_Ficha_Tecnica), ",", ".") & ", " &
                                              Replace(CDbl(Tabela.Fields("VL_VENDA_FICHA_TECNICA").Value), ",", ".") & ", " &
                                              Replace(CDbl(x_NR_Quantidade_Produto_Ficha_Tecnica) * CDbl(Tabela.Fields("VL_VENDA_FICHA_TECNICA").Value), ",", ".") & ", " &
                                              "?, " &
                                              "?, " &
                                              "GETDATE())"

                        ' ADO binds '?' placeholders by position, so these appends must stay in
                        ' placeholder order: CD_LANCAMENTO, DS_CME, CD_VENDEDOR, DS_MATERIAL,
                        ' DS_UNIDADE. Reordering them would store values in the wrong columns.
                        cmdInserirItem.Parameters.Append(Parametro_Texto(cmdInserirItem, "CD_LANCAMENTO", ed_Lancamento.Text))
                        cmdInserirItem.Parameters.Append(Parametro_Texto(cmdInserirItem, "DS_CME", dadosImpactoProdutos.Ds_CME & ""))
                        cmdInserirItem.Parameters.Append(Parametro_Texto(cmdInserirItem, "CD_VENDEDOR", txt_Vendedor.Text))
                        cmdInserirItem.Parameters.Append(Parametro_Texto(cmdInserirItem, "DS_MATERIAL", Tabela.Fields("DS_MATERIAL_FICHA_TECNICA").Value & ""))
                        cmdInserirItem.Parameters.Append(Parametro_Texto(cmdInserirItem, "DS_UNIDADE", Tabela.Fields("DS_ABREVIATURA_FICHA_TECNICA").Value & ""))
                        cmdInserirItem.Execute()
                        cmdInserirItem = Nothing

                        ' The item number advances only after a successful insert; a failed insert
                        ' leaves the loop through the Finally and the outer Catch.
                        Cod_ItemFicha = Cod_ItemFicha + 1

                        Tabela.MoveNext()

                    End While

                    ' GravarMD5 runs once, after the loop, over all item rows of the invoice
                    ' identified by frm_Notas_Faturamento.lbl_Cod, so it covers every component
                    ' just inserted.
                    GravarMD5(String.Format("CD_LANCAMENTO = {0}", frm_Notas_Faturamento.lbl_Cod.Text),
                              "TBL_NOTAS_FATURAMENTO_ITENS",
                              "")

                    ' Novo(0) and Carrega_Grid_Itens run only when at least one sheet row was
                    ' processed.
                    Call Novo(0)

                    Call Carrega_Grid_Itens()

                End If

                Finally
                Tabela.Close()
                Tabela = Nothing
                End Try

                ' Mode 2 also records the main product in the invoice observation when the CME's
                ' X_GERAR_OBS_PRODUTO_PRINCIPAL_FICHA_TECNICA flag is set. The value returned by
                ' the lookup is converted implicitly to Boolean.
                If CDbl(X_NR_GERAR_PRODUTOS_FICHA_TECNICA) = 2 Then
                    st_Status.Text = "Aguarde... Verificando se Gera Obs. Ficha Técnica."
                    Application.DoEvents()

                    Dim x_X_GERAR_OBS_PRODUTO_PRINCIPAL_FICHA_TECNICA As Boolean = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                                                                     Me.Name,
                                                                                                     "X_GERAR_OBS_PRODUTO_PRINCIPAL_FICHA_TECNICA",
                                                                                                     "TBL_CME",
                                                                                                     "CD_CME = " & txt_CME.Text,
                                                                                                     "",
                                                                                                     "",
                                                                                                     False)
                    If x_X_GERAR_OBS_PRODUTO_PRINCIPAL_FICHA_TECNICA Then
                        Dim x_Obs_Antiga As String = frm_Notas_Faturamento.txt_OBS.Text
                        ' The note combines the product code, its description, the typed quantity
                        ' and the unit, e.g. "Produto Ficha Tecnica: 15-MESA Qtde: 2 UN".
                        Dim x_Obs_Nova As String = "Produto Ficha Tecnica: " & txt_Produto.Text & "-" & lbl_Produto.Text & " Qtde: " & txt_NrQuantidade.Text & " " & lbl_Unidade.Text

                        ' The note is appended only when the same text is not already in the
                        ' observation, so generating twice for the same product and quantity adds
                        ' it once. An empty or blank observation becomes just the note; otherwise
                        ' a space separates them, e.g. "Entrega manha" becomes "Entrega manha
                        ' Produto Ficha Tecnica: 15-MESA Qtde: 2 UN".
                        If x_Obs_Antiga.IndexOf(x_Obs_Nova) < 0 Then

                            If Trim(x_Obs_Antiga) = "" Then
                                x_Obs_Antiga = x_Obs_Nova
                            Else
                                x_Obs_Antiga = x_Obs_Antiga & " " & x_Obs_Nova
                            End If

                            st_Status.Text = "Aguarde... Atualizando Obs. Produto Principal Ficha Técnica."
                            Application.DoEvents()

                            Dim cmdAtualizarObs As New ADODB.Command
                            cmdAtualizarObs.ActiveConnection = CnBanco
                            cmdAtualizarObs.CommandType = CommandTypeEnum.adCmdText
                            ' The observation text and invoice key go in as parameters, appended
                            ' in the order of the two '?' placeholders.
                            cmdAtualizarObs.CommandText = "UPDATE DBO.TBL_NOTAS_FATURAMENTO " &
                                                          "SET DS_OBS = ? " &
                                                          "WHERE CD_LANCAMENTO = ?"
                            cmdAtualizarObs.Parameters.Append(Parametro_Texto(cmdAtualizarObs, "DS_OBS", x_Obs_Antiga))
                            cmdAtualizarObs.Parameters.Append(Parametro_Texto(cmdAtualizarObs, "CD_LANCAMENTO", ed_Lancamento.Text))
                            cmdAtualizarObs.Execute()
                            cmdAtualizarObs = Nothing

                            ' The parent form's text box gets the saved value, so the screen
                            ' matches the row and the next IndexOf check sees the note.
                            frm_Notas_Faturamento.txt_OBS.Text = x_Obs_Antiga

                        End If
                    End If

                End If

            End If


        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

        Return x_Retorno
    End Function

    ''' <summary>
    ''' Builds an input adVarChar parameter for the given command but does not append it; the caller
    ''' appends it in placeholder order. A Nothing value becomes an empty string, and the declared
    ''' size is the text length but never below 1: "" gives size 1 and "ABC" gives 3.
    ''' </summary>
    Private Function Parametro_Texto(Comando As ADODB.Command, Nome As String, Valor As String) As ADODB.Parameter
        Dim x_Valor As String = If(Valor, String.Empty)
        Return Comando.CreateParameter(Nome, DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, Math.Max(1, Len(x_Valor)), x_Valor)
    End Function

    ''' <summary>
    ''' Fills the tax fields of the given Impostos_Produtos in place instead of returning a value.
    ''' The tax grade from Get_Grade_Tributaria, queried with ed_Cliente.Text and the object's
    ''' product and UF, is tried first, and its first row supplies the CME and all rates. The
    ''' fallback rules below apply only when the grade returns no table or no row. Errors go to
    ''' Trata_Erros and leave the object with whatever was set before the failure.
    ''' </summary>
    Private Sub Get_Aliquota_Impostos_Produtos(Impostos_Produtos As Impostos_Produtos)
        Try
            ' A non-numeric product code leaves the object untouched and returns before any status
            ' message.
            If Not IsNumeric(Impostos_Produtos.Produto) Then Exit Sub

            Dim ds As New DataSet
            ds = Get_Grade_Tributaria(Me, "", ed_Cliente.Text, Impostos_Produtos.Produto, Impostos_Produtos.UF, False, 0L, 0L)

            Dim action = False

            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then

                    ' The grade's CME replaces the object's CME only when it is numeric, but the
                    ' reduction, margin and ICMS rates are copied as text regardless.
                    If IsNumeric(ds.Tables(0).Rows(0)("CD_CME_SAIDA").ToString) Then
                        Impostos_Produtos.Cod_CME = ds.Tables(0).Rows(0)("CD_CME_SAIDA").ToString
                        Impostos_Produtos.Ds_CME = ds.Tables(0).Rows(0)("DS_CME_SAIDA").ToString
                    End If

                    Impostos_Produtos.Pr_Reducao_ICMS = ds.Tables(0).Rows(0)("NR_PERCENTUAL_RED_ICMS").ToString
                    Impostos_Produtos.Pr_Reducao_ICMS_ST = ds.Tables(0).Rows(0)("NR_PERCENTUAL_RED_ICMSST").ToString
                    Impostos_Produtos.Aliquota_Margem_ST = ds.Tables(0).Rows(0)("NR_MARGEM_SITUACAO_TRIBUTARIA").ToString
                    Impostos_Produtos.Aliquota_ICMS = ds.Tables(0).Rows(0)("AL_ICMS").ToString
                    Impostos_Produtos.Aliquota_ICMS_ST = ds.Tables(0).Rows(0)("AL_ICMS_SUBST").ToString

                    action = True

                End If
            End If

            ' Fallback path: the grade had nothing for this product, client and state.
            If Not action Then

                ' Busca_Natureza_Impostos_Produtos runs first, and the code below reads Cod_CME
                ' and Aliquota_ICMS from the object after it returns.
                Call Busca_Natureza_Impostos_Produtos(Impostos_Produtos)

                st_Status.Text = "Aguarde... Pesquisando Inscrição Estadual da Entidade."
                Application.DoEvents

                Dim Tp_Isencao As Long = 0
                Dim Nr_IE_Entidade As String = ""
                Dim Nr_Tributacao As Long = 0
                Dim Ssql As String = ""
                Dim Tabela As New ADODB.Recordset

                st_Status.Text = "Aguarde... Pesquisando Dados da Entidade."
                Application.DoEvents()

                With Tabela
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With
                ' The entity is looked up by the object's Entidade to get its state registration
                ' and tax regime code.
                Ssql = "SELECT NR_IE, CD_TRIBUTACAO FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & Impostos_Produtos.Entidade
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tabela, Ssql)
                Ssql = String.Empty

                ' When no entity row is found, the registration is taken as "ISENTO" and
                ' Nr_Tributacao stays 0, so the SIMPLES margin below can never be chosen for that
                ' entity.
                If Tabela.RecordCount > 0 Then
                    Nr_IE_Entidade = Tabela.Fields("NR_IE").Value
                    Nr_Tributacao = Tabela.Fields("CD_TRIBUTACAO").Value
                Else
                    Nr_IE_Entidade = "ISENTO"
                End If
                Tabela.Close()
                Tabela = Nothing

                ' Tp_Isencao is 0 only for the exact text "ISENTO" and 1 for any other
                ' registration. It decides both which CME flag is read and which out-of-state rate
                ' column is used.
                If Nr_IE_Entidade = "ISENTO" Then
                    Tp_Isencao = 0
                Else
                    Tp_Isencao = 1
                End If

                Dim x_Verifica_ICMS_Consumidor As Boolean = False

                ' Contributors (Tp_Isencao 1) read X_ICMS_CONTRIBUINTE and all others read
                ' X_ICMS_NAO_CONTRIBUINTE from TBL_CME for the object's CME. When the chosen flag
                ' is false, Aliquota_ICMS keeps the value already in the object.
                If Tp_Isencao = 1 Then
                    x_Verifica_ICMS_Consumidor = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                                    Me.Name,
                                                                    "X_ICMS_CONTRIBUINTE",
                                                                    "TBL_CME",
                                                                    "CD_CME = " & Impostos_Produtos.Cod_CME,
                                                                    "",
                                                                    "",
                                                                    False)
                Else
                    x_Verifica_ICMS_Consumidor = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                                    Me.Name,
                                                                    "X_ICMS_NAO_CONTRIBUINTE",
                                                                    "TBL_CME",
                                                                    "CD_CME = " & Impostos_Produtos.Cod_CME,
                                                                    "",
                                                                    "",
                                                                    False)
                End If

                ' Same-state sale: the material's own AL_ICMS_DENTRO_UF is taken first. A value of
                ' zero or less is replaced by AL_ICMS_DENTRO from the branch-state view for this
                ' invoice.
                If x_Verifica_ICMS_Consumidor Then
                    If Impostos_Produtos.UF = Ds_UF_Filial Then
                        st_Status.Text = "Aguarde... Pesquisando Aliquota Dentro UF Material."
                        Application.DoEvents()

                        Impostos_Produtos.Aliquota_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                                             Me.Name,
                                                                             "AL_ICMS_DENTRO_UF",
                                                                             "TBL_MATERIAIS",
                                                                             "CD_MATERIAL = " & Impostos_Produtos.Produto,
                                                                             "",
                                                                             "",
                                                                             False)

                        If CDbl(Impostos_Produtos.Aliquota_ICMS) <= 0 Then

                            If Impostos_Produtos.UF = Ds_UF_Filial Then
                                st_Status.Text = "Aguarde... Pesquisando Aliquota Dentro UF Filial."
                                Application.DoEvents()

                                Impostos_Produtos.Aliquota_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                                                     Me.Name,
                                                                                     "AL_ICMS_DENTRO",
                                                                                     "SEL_PESQUISA_UF_FILIAL_NOTA_FATURAMENTO",
                                                                                     "CD_LANCAMENTO = " & Impostos_Produtos.Cod_Lancamento,
                                                                                     "",
                                                                                     "",
                                                                                     False)

                            Else
                                st_Status.Text = "Aguarde... Pesquisando Aliquota Fora UF Filial."
                                Application.DoEvents()

                                If Tp_Isencao = 1 Then

                                    Impostos_Produtos.Aliquota_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                                                         Me.Name,
                                                                                         "AL_ICMS_FORA",
                                                                                         "SEL_PESQUISA_UF_CLIENTE_NOTA_FATURAMENTO",
                                                                                         "CD_LANCAMENTO = " & Impostos_Produtos.Cod_Lancamento,
                                                                                         "",
                                                                                         "",
                                                                                         False)
                                Else
                                    Impostos_Produtos.Aliquota_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                                                         Me.Name,
                                                                                         "AL_ICMS_DENTRO",
                                                                                         "SEL_PESQUISA_UF_CLIENTE_NOTA_FATURAMENTO",
                                                                                         "CD_LANCAMENTO = " & Impostos_Produtos.Cod_Lancamento,
                                                                                         "",
                                                                                         "",
                                                                                         False)
                                End If

                            End If

                        End If
                    Else
                        ' Other-state sale: an ICMS rate already above zero is kept. Otherwise a
                        ' contributor gets AL_ICMS_FORA and a non-contributor gets AL_ICMS_DENTRO
                        ' from the client-state view for this invoice. For example, an "ISENTO"
                        ' entity in another state with rate 0 ends with that view's
                        ' AL_ICMS_DENTRO.
                        If CDbl(Impostos_Produtos.Aliquota_ICMS) <= 0 Then

                            If Impostos_Produtos.UF = Ds_UF_Filial Then
                                st_Status.Text = "Aguarde... Pesquisando Aliquota Dentro UF Filial."
                                Application.DoEvents()

                                Impostos_Produtos.Aliquota_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                                                     Me.Name,
                                                                                     "AL_ICMS_DENTRO",
                                                                                     "SEL_PESQUISA_UF_FILIAL_NOTA_FATURAMENTO",
                                                                                     "CD_LANCAMENTO = " & Impostos_Produtos.Cod_Lancamento,
                                                                                     "",
                                                                                     "",
                                                                                     False)

                            Else
                                st_Status.Text = "Aguarde... Pesquisando Aliquota Fora UF Filial."
                                Application.DoEvents()

                                If Tp_Isencao = 1 Then

                                    Impostos_Produtos.Aliquota_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                                                         Me.Name,
                                                                                         "AL_ICMS_FORA",
                                                                                         "SEL_PESQUISA_UF_CLIENTE_NOTA_FATURAMENTO",
                                                                                         "CD_LANCAMENTO = " & Impostos_Produtos.Cod_Lancamento,
                                                                                         "",
                                                                                         "",
                                                                                         False)
                                Else
                                    Impostos_Produtos.Aliquota_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                                                         Me.Name,
                                                                                         "AL_ICMS_DENTRO",
                                                                                         "SEL_PESQUISA_UF_CLIENTE_NOTA_FATURAMENTO",
                                                                                         "CD_LANCAMENTO = " & Impostos_Produtos.Cod_Lancamento,
                                                                                         "",
                                                                                         "",
                                                                                         False)
                                End If

                            End If

                        End If
                    End If
                End If

                ' The ST margin is revised only when the CME's X_SITTRIBUTARIA flag is set;
                ' otherwise Aliquota_Margem_ST keeps its earlier value.
                st_Status.Text = "Aguarde... Verificando se Calcula ICMS ST."
                Application.DoEvents()

                Dim Calcula_ICMS_ST As Boolean = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                                    Me.Name,
                                                                    "X_SITTRIBUTARIA",
                                                                    "TBL_CME",
                                                                    "CD_CME = " & Impostos_Produtos.Cod_CME,
                                                                    "",
                                                                    "",
                                                                    False)

                If Calcula_ICMS_ST Then

                    ' With Nr_Metodo_Calculo_ST = 1, the margin comes from TBL_MATERIAIS, and both
                    ' values of Nr_Metodo_Calculo_ST_Base choose the column the same way. The
                    ' SIMPLES margin is used only when CD_TRIBUTACAO is 4 and the sale is inside
                    ' the branch's state; the normal margin is used otherwise.
                    If Nr_Metodo_Calculo_ST = 1 Then

                        If Nr_Metodo_Calculo_ST_Base = 1 Then

                            ' For example, CD_TRIBUTACAO 4 with the client in another state still
                            ' reads NR_MARGEM_SITUACAO_TRIBUTARIA, not the SIMPLES column.
                            If Nr_Tributacao = 4 Then

                                If Impostos_Produtos.UF = Ds_UF_Filial Then

                                    st_Status.Text = "Aguarde... Pesquisando Margem ST Simples."
                                    Application.DoEvents()

                                    Impostos_Produtos.Aliquota_Margem_ST = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                                                              Me.Name,
                                                                                              "NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES",
                                                                                              "TBL_MATERIAIS",
                                                                                              "CD_MATERIAL = " & Impostos_Produtos.Produto,
                                                                                              "",
                                                                                              "",
                                                                                              False)
                                Else

                                    st_Status.Text = "Aguarde... Pesquisando Margem ST Normal."
                                    Application.DoEvents()

                                    Impostos_Produtos.Aliquota_Margem_ST = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                                                              Me.Name,
                                                                                              "NR_MARGEM_SITUACAO_TRIBUTARIA",
                                                                                              "TBL_MATERIAIS",
                                                                                              "CD_MATERIAL = " & Impostos_Produtos.Produto,
                                                                                              "",
                                                                                              "",
                                                                                              False)
                                End If

                            Else

                                st_Status.Text = "Aguarde... Pesquisando Margem ST Normal."
                                Application.DoEvents()

                                Impostos_Produtos.Aliquota_Margem_ST = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                                                          Me.Name,
                                                                                          "NR_MARGEM_SITUACAO_TRIBUTARIA",
                                                                                          "TBL_MATERIAIS",
                                                                                          "CD_MATERIAL = " & Impostos_Produtos.Produto,
                                                                                          "",
                                                                                          "",
                                                                                          False)
                            End If

                        Else

                            If Nr_Tributacao = 4 Then

                                If Impostos_Produtos.UF = Ds_UF_Filial Then

                                    st_Status.Text = "Aguarde... Pesquisando Margem ST Simples."
                                    Application.DoEvents()

                                    Impostos_Produtos.Aliquota_Margem_ST = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                                                              Me.Name,
                                                                                              "NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES",
                                                                                              "TBL_MATERIAIS",
                                                                                              "CD_MATERIAL = " & Impostos_Produtos.Produto,
                                                                                              "",
                                                                                              "",
                                                                                              False)

                                Else

                                    st_Status.Text = "Aguarde... Pesquisando Margem ST Normal."
                                    Application.DoEvents()

                                    Impostos_Produtos.Aliquota_Margem_ST = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                                                              Me.Name,
                                                                                              "NR_MARGEM_SITUACAO_TRIBUTARIA",
                                                                                              "TBL_MATERIAIS",
                                                                                              "CD_MATERIAL = " & Impostos_Produtos.Produto,
                                                                                              "",
                                                                                              "",
                                                                                              False)
                                End If

                            Else

                                st_Status.Text = "Aguarde... Pesquisando Margem ST Normal."
                                Application.DoEvents()

                                Impostos_Produtos.Aliquota_Margem_ST = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                                                          Me.Name,
                                                                                          "NR_MARGEM_SITUACAO_TRIBUTARIA",
                                                                                          "TBL_MATERIAIS",
                                                                                          "CD_MATERIAL = " & Impostos_Produtos.Produto,
                                                                                          "",
                                                                                          "",
                                                                                          False)
                            End If

                        End If

                    Else

                        ' Any other calculation method reads a per-state margin from
                        ' SEL_MATERIAIS_MARGEM_ST_ESTADOS, filtered by the material and by the
                        ' object's UF quoted as text.
                        st_Status.Text = "Aguarde... Pesquisando Margem ST Normal."
                        Application.DoEvents()

                        Impostos_Produtos.Aliquota_Margem_ST = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                                                  Me.Name,
                                                                                  "NR_MARGEM_SITUACAO_TRIBUTARIA",
                                                                                  "SEL_MATERIAIS_MARGEM_ST_ESTADOS",
                                                                                  "CD_MATERIAL = " & Impostos_Produtos.Produto & " AND DS_UF = '" & Impostos_Produtos.UF & "'",
                                                                                  "",
                                                                                  "",
                                                                                  False)
                    End If

                End If

            End If

            ' Reached on both the grade path and the fallback path, but not after the early exit
            ' for a non-numeric product.
            st_Status.Text = "Pronto."

        Catch ex As Exception
            ' The error report names this method. The caller's loop keeps going and writes the
            ' item with whatever rates the object held when the error occurred.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

End Class

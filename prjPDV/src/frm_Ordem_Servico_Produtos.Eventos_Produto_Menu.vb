' Resolves the product typed or picked for an order item and prices it, and routes the toolbar
' buttons into the form's key handler. txt_Produto_Validating handles numeric input itself. It
' looks the code up in SEL_MATERIAIS and fills the description, unit, commission, minimum price
' and stock. It then passes the unit price through a chain of lookups in which each result
' overwrites txt_VlUnitario, so a later step wins. Non-numeric input, like btn_Produto_Click,
' opens the material lookup form and then runs the same price chain on the code left in the field.
' Each toolbar button sends its action's key, so mouse and keyboard reach the same checks in
' KeyDown.
Imports System
Imports System.ComponentModel
Imports ADODB
Imports System.Data.SqlClient
Imports System.Data
Imports System.Windows.Forms

Partial Public Class frm_Ordem_Servico_Produtos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the no-product case sets e.Cancel, which keeps focus in the field. The other error
    ''' paths show the message and let focus leave. CalcularTotal after End Try runs on every path
    ''' except the Exit Sub ones.
    ''' </summary>
    Private Sub txt_Produto_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Produto.Validating

        ' Declared outside the Try so the Finally block can close it whichever way the method
        ' leaves.
        Dim rsProduto As ADODB.Recordset = Nothing

        Try

            ' An empty code shows the error and clears the description, but does not cancel, so
            ' the user can still move on. The total is not recalculated.
            If txt_Produto.Text = "" Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Produto, "Código do Produto é Obrigatório.")
                Me.lbl_Produto.Text = ""
                Exit Sub
            End If

            ' Text equal to Variaveis.txt_DescCampo ends validation with no field changed and no
            ' total recalculated.
            If txt_Produto.Text = Variaveis.txt_DescCampo Then

                Exit Sub

            End If

            ' The price-table labels and Cod_Tabela_Preco_Validar are cleared before any lookup,
            ' so values from the previous product do not remain when the lookups below set
            ' nothing.
            Me.lbl_Tabela_Preco.Text = ""
            Me.lbl_Tabela_Preco_Nome.Text = ""
            Cod_Tabela_Preco_Validar = ""

            If IsNumeric(txt_Produto.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Produto."
                Application.DoEvents()

                rsProduto = New ADODB.Recordset

                With rsProduto

                    ' A client-side cursor makes RecordCount return the real row count. An ADO
                    ' server-side forward-only cursor reports -1, which the zero tests below would
                    ' not catch.
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                End With

                Dim Mensagem_SQL As String

                ' The typed text is matched as material code, barcode or identification code,
                ' limited to active non-service items. The branch filter accepts a null
                ' CD_FILIAL_MATERIAL or a semicolon list holding Codigo_Filial. With branch 3, the
                ' values "3", "1;3;5", "1;3" and "3;5" all match, through the equal test and the
                ' three LIKE patterns for middle, end and start.
                Mensagem_SQL = "SELECT CD_MATERIAL, DS_MATERIAL, CD_IDENTIFICACAO, DS_ABREVIATURA, VL_VENDA, VL_MINIMO_VENDA, NR_PERCENTUAL_COMISSAO, X_LEMBRETE_VENDA_OBS, DS_OBS FROM DBO.SEL_MATERIAIS WHERE " &
                "(CD_MATERIAL = " & txt_Produto.Text & " OR " &
                "CD_CODBARRA = '" & txt_Produto.Text & "' OR " &
                "CD_IDENTIFICACAO = '" & txt_Produto.Text & "') AND " &
                "(X_ATIVO = 1) AND " &
                "(X_SERVICO = 0) AND " &
                "(CD_FILIAL_MATERIAL IS NULL OR " &
                "CD_FILIAL_MATERIAL = '" & Codigo_Filial & "' OR " &
                "CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & ";%' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & "' OR " &
                "CD_FILIAL_MATERIAL LIKE '" & Codigo_Filial & ";%')"

                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, rsProduto, Mensagem_SQL)

                Mensagem_SQL = String.Empty

                ' The second query runs only when the linked-identification setting, read in
                ' Shown, is on and the first query found nothing. ADO cannot open a recordset that
                ' is already open, so it is closed first.
                If X_Pesquisa_Cod_Identificacao_Vinculado = True AndAlso rsProduto.RecordCount = 0 Then
                    If rsProduto.State = ObjectStateEnum.adStateOpen Then rsProduto.Close()

                    ' This is the same query, except that the text from
                    ' Get_Materiais_Codigo_Identificacao is appended inside the OR group, which
                    ' extends what can match.
                    Mensagem_SQL = "SELECT CD_MATERIAL, DS_MATERIAL, CD_IDENTIFICACAO, DS_ABREVIATURA, VL_VENDA, VL_MINIMO_VENDA, NR_PERCENTUAL_COMISSAO, X_LEMBRETE_VENDA_OBS, DS_OBS FROM DBO.SEL_MATERIAIS WHERE " &
                "(CD_MATERIAL = " & txt_Produto.Text & " OR " &
                "CD_CODBARRA = '" & txt_Produto.Text & "' OR " &
                "CD_IDENTIFICACAO = '" & txt_Produto.Text & "'" & Get_Materiais_Codigo_Identificacao(txt_Produto.Text, False, "") & ") AND " &
                "(X_ATIVO = 1) AND " &
                "(X_SERVICO = 0) AND " &
                "(CD_FILIAL_MATERIAL IS NULL OR " &
                "CD_FILIAL_MATERIAL = '" & Codigo_Filial & "' OR " &
                "CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & ";%' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & "' OR " &
                "CD_FILIAL_MATERIAL LIKE '" & Codigo_Filial & ";%')"

                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, rsProduto, Mensagem_SQL)
                    Mensagem_SQL = String.Empty

                End If

                ' With no row, the error stays on the field and e.Cancel holds focus there. The
                ' recordset is still closed and the total recalculated afterwards.
                If rsProduto.RecordCount = 0 Then
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Produto, "Nenhum Produto com este Código.")
                    e.Cancel = True
                Else

                    ' An unauthorized product stops here. Finally closes the recordset, but the
                    ' label, price and total steps are all skipped.
                    If Get_Produto_Autorizado(ed_Fornecedor.Text, txt_Produto.Text, txt_Produto, Me) = False Then Exit Sub

                    ' The sale reminder appears only when the flag is set and DS_OBS holds a
                    ' value.
                    If rsProduto.Fields("X_LEMBRETE_VENDA_OBS").Value = True AndAlso IsDBNull(rsProduto.Fields("DS_OBS").Value) = False Then MsgBox(rsProduto.Fields("DS_OBS").Value, MsgBoxStyle.Information, My.Application.Info.Title)

                    Me.lbl_Produto.Text = rsProduto.Fields("DS_MATERIAL").Value
                    lbl_Unidade.Text = rsProduto.Fields("DS_ABREVIATURA").Value
                    ' VL_VENDA is only the starting price. Every step below may replace it.
                    txt_VlUnitario.Text = rsProduto.Fields("VL_VENDA").Value
                    ' A barcode or identification code typed by the user is replaced by
                    ' CD_MATERIAL, so every later call receives the material code.
                    txt_Produto.Text = rsProduto.Fields("CD_MATERIAL").Value
                    Me.X_Unidade_Inteira = Get_Unidade_Inteira(txt_Produto.Text)

                    ' The commission is replaced only when the product's own percentage is above
                    ' zero. Otherwise the value already in the field, such as the salesperson
                    ' commission set in Shown, stays.
                    If CDbl(rsProduto.Fields("NR_PERCENTUAL_COMISSAO").Value) > 0 Then Me.txt_PrComissao.Text = rsProduto.Fields("NR_PERCENTUAL_COMISSAO").Value

                    ' The price chain runs in this order: branch price table, then the order
                    ' header's price table, then average cost, then promotion. If the branch table
                    ' gives 9,50 and average-cost selling is on, the average cost replaces 9,50
                    ' before the promotion step sees it.
                    txt_VlUnitario.Text = Get_Tabela_Preco_Filial(txt_Produto.Text, txt_VlUnitario.Text, lbl_Tabela_Preco.Text, "", frm_Ordem_Servico.txt_DtEmissao.Text)

                    Call Get_Tabela_Preco()
                    Call Get_Condicao_Especial()

                    If frm_Chamou_Item = "frm_Ordem_Servico" Then

                        ' The header price table applies only when the main order form holds a
                        ' numeric table code. Its result then overrides the branch table price.
                        If IsNumeric(frm_Ordem_Servico.txt_Tabela_Preco.Text) Then
                            '-----------------------------------------------------------
                            ' TRAZER CÓDIGO E DESCRIÇÃO DA TABELA DE PREÇO VINCULADA
                            '-----------------------------------------------------------
                            txt_VlUnitario.Text = Get_Tabela_Preco_Cabecalho_Lcto(txt_Produto.Text, txt_VlUnitario.Text, frm_Ordem_Servico.txt_Tabela_Preco.Text, frm_Ordem_Servico.txt_FrPagto.Text, frm_Ordem_Servico.txt_DtEmissao.Text, frm_Ordem_Servico.txt_Moeda.Text, frm_Ordem_Servico.txt_Carteira.Text, frm_Ordem_Servico.txt_Cliente.Text)

                        End If

                        If IsNumeric(frm_Ordem_Servico.txt_Moeda.Text) = True Then

                            ' This takes the latest quotation, TOP 1 ordered by DT_COTACAO
                            ' descending. Quotations of zero are excluded.
                            Me.txt_Vl_Unitario_Moeda.Text = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "VL_COTACAO", "TBL_FINANCEIRO_MOEDAS_COTACAO", "VL_COTACAO > 0 AND CD_MOEDA = " & frm_Ordem_Servico.txt_Moeda.Text, "TOP 1 VL_COTACAO", " ORDER BY DT_COTACAO DESC ", False)

                        End If

                    ElseIf frm_Chamou_Item = "frm_Ordem_Servico_Simplificado" Then

                    End If

                    ' Shown sets X_Preco_Venda_Custo_Medio only for the main order caller, from
                    ' its client. It overrides every price set above.
                    If X_Preco_Venda_Custo_Medio Then

                        txt_VlUnitario.Text = Busca_CustoMedio(txt_Produto.Text, Codigo_Filial)

                    End If

                    If frm_Chamou_Item = "frm_Ordem_Servico" Then

                        txt_VlUnitario.Text = Get_Produto_Promocao(Me, False, txt_Produto.Text, frm_Ordem_Servico.txt_FrPagto.Text, frm_Ordem_Servico.txt_DtEmissao.Text, Me.txt_VlUnitario, Me.X_Produto_Promocao, Me.Ds_Mensagem_Promocao, Me.Pr_Maximo_Desconto_Promocao, True, Me.Promocao)

                    ElseIf frm_Chamou_Item = "frm_Ordem_Servico_Simplificado" Then

                    End If

                    ' An empty message clears any earlier error on the field.
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Produto, "")

                    ' The label starts with the minimum sale price at five decimals. The stock
                    ' figures are appended to it below.
                    Me.lbl_Estoque.Text = "Vl. Mínimo Venda: " & Format(CDbl(rsProduto.Fields("VL_MINIMO_VENDA").Value), "#,#####0.00000")

                    Dim Tb_Produto As New DataSet

                    Tb_Produto = Get_Estoque_Produto(txt_Produto.Text, Codigo_Filial, "")

                    If Tb_Produto.Tables.Count > 0 AndAlso Tb_Produto.Tables(0).Rows.Count > 0 Then

                        ' The allowed stock is NR_ESTOQUE minus NR_QUANTIDADE_PEDIDOS. With 10 in
                        ' stock and 3 pending, it shows 7 with seven decimals in the current
                        ' culture's format.
                        Me.lbl_Estoque.Text = Me.lbl_Estoque.Text & "   Estoque Disponível: " & Tb_Produto.Tables(0).Rows(0)("NR_ESTOQUE").ToString() & "   Pedidos Pendentes: " & Tb_Produto.Tables(0).Rows(0)("NR_QUANTIDADE_PEDIDOS").ToString() & "  Estoque Permitido: " & Format(CDbl(Tb_Produto.Tables(0).Rows(0)("NR_ESTOQUE").ToString()) - CDbl(Tb_Produto.Tables(0).Rows(0)("NR_QUANTIDADE_PEDIDOS").ToString()), "#,#######0.0000000")

                    End If

                    ' When the setting is on and the product has an identification code, the code
                    ' is added to OBS. An OBS of "ABC" with code "X1" becomes "ABC - X1", and an
                    ' empty OBS becomes just "X1".
                    If IsDBNull(rsProduto.Fields("CD_IDENTIFICACAO").Value) = False AndAlso Me.X_Cod_Identificacao_OBS = True Then

                        If Trim(Me.txt_OBS.Text) <> "" Then

                            Me.txt_OBS.Text = Trim(Me.txt_OBS.Text) & " - " & rsProduto.Fields("CD_IDENTIFICACAO").Value

                        Else

                            Me.txt_OBS.Text = rsProduto.Fields("CD_IDENTIFICACAO").Value

                        End If

                    End If

                    If frm_Chamou_Item = "frm_Ordem_Servico" Then

                        ' For the main order caller, the product is checked against the order's
                        ' wallet and payment method.
                        Call Get_Carteira_Autorizada_Material(Me.txt_Produto, frm_Ordem_Servico.txt_Carteira.Text)
                        Call Get_Forma_Pagamento_Autorizada_Material(Me.txt_Produto, frm_Ordem_Servico.txt_FrPagto.Text)

                    ElseIf frm_Chamou_Item = "frm_Ordem_Servico_Simplificado" Then

                    End If

                End If

                ' This closes the recordset on the normal path. Finally covers the early exits.
                rsProduto.Close()

                rsProduto = Nothing

            Else

                ' Non-numeric text opens the material lookup. frm_Nome tells the lookup form which
                ' form called it.
                If txt_Produto.Text <> "" Then

                    Variaveis.frm_Nome = Me.Name

                    Call Procedures.Centra_Pesquisa(frm_PesqMateriais, "frm_Materiais")

                    ' If the field is still not numeric after the lookup, the code, description
                    ' and price are reset, with price 0,00, and the required-field error is shown.
                    If Not IsNumeric(txt_Produto.Text) Then

                        Me.txt_Produto.Text = ""
                        Me.lbl_Produto.Text = ""
                        txt_VlUnitario.Text = "0,00"
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Produto, "Código do Produto é Obrigatório.")

                    Else

                        If Get_Produto_Autorizado(ed_Fornecedor.Text, txt_Produto.Text, txt_Produto, Me) = False Then Exit Sub

                        ' No recordset exists on this path. Tabela_Preco and Condicao_Especial
                        ' therefore run before the branch price step, and the commission and
                        ' description are not filled here.
                        Call Get_Tabela_Preco()
                        Call Get_Condicao_Especial()

                        Me.X_Unidade_Inteira = Get_Unidade_Inteira(txt_Produto.Text)

                        txt_VlUnitario.Text = Get_Tabela_Preco_Filial(txt_Produto.Text, txt_VlUnitario.Text, lbl_Tabela_Preco.Text, "", frm_Ordem_Servico.txt_DtEmissao.Text)

                        If frm_Chamou_Item = "frm_Ordem_Servico" Then

                            If IsNumeric(frm_Ordem_Servico.txt_Tabela_Preco.Text) Then
                                '-----------------------------------------------------------
                                ' TRAZER CÓDIGO E DESCRIÇÃO DA TABELA DE PREÇO VINCULADA
                                '-----------------------------------------------------------
                                txt_VlUnitario.Text = Get_Tabela_Preco_Cabecalho_Lcto(txt_Produto.Text, txt_VlUnitario.Text, frm_Ordem_Servico.txt_Tabela_Preco.Text, frm_Ordem_Servico.txt_FrPagto.Text, frm_Ordem_Servico.txt_DtEmissao.Text, frm_Ordem_Servico.txt_Moeda.Text, frm_Ordem_Servico.txt_Carteira.Text, frm_Ordem_Servico.txt_Cliente.Text)

                            End If

                            If IsNumeric(frm_Ordem_Servico.txt_Moeda.Text) = True Then

                                Me.txt_Vl_Unitario_Moeda.Text = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "VL_COTACAO", "TBL_FINANCEIRO_MOEDAS_COTACAO", "VL_COTACAO > 0 AND CD_MOEDA = " & frm_Ordem_Servico.txt_Moeda.Text, "TOP 1 VL_COTACAO", " ORDER BY DT_COTACAO DESC ", False)

                            End If

                        ElseIf frm_Chamou_Item = "frm_Ordem_Servico_Simplificado" Then

                        End If

                        If X_Preco_Venda_Custo_Medio Then

                            txt_VlUnitario.Text = Busca_CustoMedio(txt_Produto.Text, Codigo_Filial)

                        End If

                        If frm_Chamou_Item = "frm_Ordem_Servico" Then

                            txt_VlUnitario.Text = Get_Produto_Promocao(Me, False, txt_Produto.Text, frm_Ordem_Servico.txt_FrPagto.Text, frm_Ordem_Servico.txt_DtEmissao.Text, Me.txt_VlUnitario, Me.X_Produto_Promocao, Me.Ds_Mensagem_Promocao, Me.Pr_Maximo_Desconto_Promocao, True, Me.Promocao)

                        ElseIf frm_Chamou_Item = "frm_Ordem_Servico_Simplificado" Then

                        End If

                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "")

                        ' With no recordset, the minimum sale price is unknown. The label holds
                        ' only the stock text, which begins with spaces.
                        Me.lbl_Estoque.Text = ""

                        Dim Tb_Produto As New DataSet

                        Tb_Produto = Get_Estoque_Produto(txt_Produto.Text, Codigo_Filial, "")

                        If Tb_Produto.Tables.Count > 0 AndAlso Tb_Produto.Tables(0).Rows.Count > 0 Then

                            Me.lbl_Estoque.Text = Me.lbl_Estoque.Text & "   Estoque Disponível: " & Tb_Produto.Tables(0).Rows(0)("NR_ESTOQUE").ToString() & "   Pedidos Pendentes: " & Tb_Produto.Tables(0).Rows(0)("NR_QUANTIDADE_PEDIDOS").ToString() & "  Estoque Permitido: " & Format(CDbl(Tb_Produto.Tables(0).Rows(0)("NR_ESTOQUE").ToString()) - CDbl(Tb_Produto.Tables(0).Rows(0)("NR_QUANTIDADE_PEDIDOS").ToString()), "#,#######0.0000000")

                        End If

                        If frm_Chamou_Item = "frm_Ordem_Servico" Then

                            Call Get_Carteira_Autorizada_Material(Me.txt_Produto, frm_Ordem_Servico.txt_Carteira.Text)
                            Call Get_Forma_Pagamento_Autorizada_Material(Me.txt_Produto, frm_Ordem_Servico.txt_FrPagto.Text)

                        ElseIf frm_Chamou_Item = "frm_Ordem_Servico_Simplificado" Then

                        End If

                    End If

                Else

                    Me.lbl_Produto.Text = ""

                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Produto, "Código do Produto é Obrigatório.")

                End If

            End If

        Catch ex As Exception

            ' Errors are reported without rethrowing. Execution then continues past End Try, so
            ' the total is still recalculated.
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        Finally

            ' This also closes the recordset after the Exit Sub at the authorization check, where
            ' the normal close is never reached.
            If rsProduto IsNot Nothing AndAlso rsProduto.State = ObjectStateEnum.adStateOpen Then rsProduto.Close()

        End Try

        ' This recalculates the item total from whatever price and fields the paths above left.
        Call Me.CalcularTotal()

    End Sub

    ''' <summary>
    ''' Opens the material lookup, then runs the authorization check and price chain on whatever
    ''' code the field holds afterwards. Description, stock label and total are not refreshed here.
    ''' </summary>
    Private Sub btn_Produto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Produto.Click

        Try

            Variaveis.frm_Nome = Me.Name

            Call Procedures.Centra_Pesquisa(frm_PesqMateriais, "frm_Materiais")

            Me.lbl_Tabela_Preco.Text = ""
            Me.lbl_Tabela_Preco_Nome.Text = ""
            Cod_Tabela_Preco_Validar = ""

            ' An unauthorized product stops the method before any price is written.
            If Get_Produto_Autorizado(ed_Fornecedor.Text, txt_Produto.Text, txt_Produto, Me) = False Then Exit Sub

            Call Get_Tabela_Preco()
            Call Get_Condicao_Especial()

            Me.X_Unidade_Inteira = Get_Unidade_Inteira(txt_Produto.Text)

            txt_VlUnitario.Text = Get_Tabela_Preco_Filial(txt_Produto.Text, txt_VlUnitario.Text, lbl_Tabela_Preco.Text, "", frm_Ordem_Servico.txt_DtEmissao.Text)

            If frm_Chamou_Item = "frm_Ordem_Servico" Then

                If IsNumeric(frm_Ordem_Servico.txt_Tabela_Preco.Text) Then
                    '-----------------------------------------------------------------------------------------------
                    ' TRAZER CÓDIGO E DESCRIÇÃO DA TABELA DE PREÇO VINCULADA AOS CONDICIONAIS ESPECIAIS APLICADOS
                    '-----------------------------------------------------------------------------------------------
                    txt_VlUnitario.Text = Get_Tabela_Preco_Cabecalho_Lcto(txt_Produto.Text, txt_VlUnitario.Text, frm_Ordem_Servico.txt_Tabela_Preco.Text, frm_Ordem_Servico.txt_FrPagto.Text, frm_Ordem_Servico.txt_DtEmissao.Text, frm_Ordem_Servico.txt_Moeda.Text, frm_Ordem_Servico.txt_Carteira.Text, frm_Ordem_Servico.txt_Cliente.Text)
                End If

            ElseIf frm_Chamou_Item = "frm_Ordem_Servico_Simplificado" Then

            End If

            If X_Preco_Venda_Custo_Medio Then

                txt_VlUnitario.Text = Busca_CustoMedio(txt_Produto.Text, Codigo_Filial)

            End If

            If frm_Chamou_Item = "frm_Ordem_Servico" Then

                txt_VlUnitario.Text = Get_Produto_Promocao(Me, False, txt_Produto.Text, frm_Ordem_Servico.txt_FrPagto.Text, frm_Ordem_Servico.txt_DtEmissao.Text, Me.txt_VlUnitario, Me.X_Produto_Promocao, Me.Ds_Mensagem_Promocao, Me.Pr_Maximo_Desconto_Promocao, True, Me.Promocao)

            ElseIf frm_Chamou_Item = "frm_Ordem_Servico_Simplificado" Then

            End If

            If frm_Chamou_Item = "frm_Ordem_Servico" Then

                Call Get_Carteira_Autorizada_Material(Me.txt_Produto, frm_Ordem_Servico.txt_Carteira.Text)
                Call Get_Forma_Pagamento_Autorizada_Material(Me.txt_Produto, frm_Ordem_Servico.txt_FrPagto.Text)

            ElseIf frm_Chamou_Item = "frm_Ordem_Servico_Simplificado" Then

            End If

        Catch ex As Exception

            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub btn_Novo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Novo.Click

        Try

            ' Busca_Descricao_Tecla gives the key name, and the braces form SendKeys key syntax.
            ' The key goes to the active window, so the form's KeyDown runs the same print and
            ' receipt checks as the keyboard shortcut.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Variaveis.Cd_Novo) & "}")

        Catch ex As Exception

            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub btn_Editar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Editar.Click

        Try

            ' This goes through KeyDown, so the linked receipt and print checks run before
            ' Alterar.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Variaveis.Cd_Editar) & "}")

        Catch ex As Exception

            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub btn_Salvar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Salvar.Click

        Try

            ' This goes through KeyDown, so the save is blocked when a fiscal receipt is linked or
            ' the order has already been printed.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Variaveis.Cd_Salvar) & "}")

        Catch ex As Exception

            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Variaveis.Cd_Cancelar) & "}")

        Catch ex As Exception

            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub btn_Ajuda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ajuda.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Variaveis.Cd_Ajuda) & "}")

        Catch ex As Exception

            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub btn_Informacao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Informacao.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Variaveis.Cd_InfoTab) & "}")

        Catch ex As Exception

            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click

        Try

            ' This goes through KeyDown's Sair branch, which closes the form and so triggers the
            ' FormClosing save prompt.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Variaveis.Cd_Sair) & "}")

        Catch ex As Exception

            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub txt_VlUnitario_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_VlUnitario.GotFocus

        ' ComFocus receives the field and its hint text when the field gets focus.
        Call Procedures.ComFocus(Me.txt_VlUnitario, "Valor Unitário.", 0)

    End Sub

    Private Sub txt_VlUnitario_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlUnitario.KeyPress

        ' Without a numeric product code, Handled blocks the typed character, so no price can be
        ' typed before a product is chosen.
        If Not IsNumeric(txt_Produto.Text) Then

            e.Handled = True

        End If

        ' NumerosD receives the character code and the active control's current text. The
        ' character it returns replaces the typed key.
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))

    End Sub

End Class

' Checks a quote item's unit price against a minimum sale value, and looks up special-condition
' prices and discounts for the customer, payment method and product.
' Get_lbl_Desconto_Condicao_Especial and Get_Condicao_Especial run the same three-level search: by
' product, then by the product's subgroup, then a customer-wide row. Both first reset
' X_Produto_Condicao_Especial and Vl_Unitario_Condicao_Especial and then set them from the row
' they find. Get_Valor_Minimo_Venda passes whatever those two fields hold from the last lookup to
' Verifica_Valor_Minimo. Validar_Desconto_Maximo_Saidas_Usuario runs the label lookup first, then
' weighs the typed discount against the special percentage and the user's maximum, and may ask for
' authorization through frm_Autoriza_Credito.
Partial Public Class frm_Orcamentos_Itens
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True when the product code is not numeric, when the price meets the minimum, or when
    ''' a price below the minimum is both authorized and given a reason. It returns False otherwise.
    ''' If an exception occurs, Trata_Erros reports it and the function keeps its default of False.
    ''' </summary>
    Private Function Get_Valor_Minimo_Venda(Optional ByVal X_Credito As Boolean = True) As Boolean
        Try
            Call Formata_Campos()


            ' Without a numeric product code there is no item to check, so the item passes.
            If Not IsNumeric(txt_Produto.Text) Then
                Get_Valor_Minimo_Venda = True
                Exit Function
            End If

            ' Division binds tighter than subtraction, so the value checked is the unit price
            ' minus the discount per unit. For example, 10.00 with a 6.00 discount over 3 units
            ' gives 10 - 2 = 8. The price table, portfolio, payment method and the
            ' special-condition fields are passed along with it.
            If Not Funcoes.Verifica_Valor_Minimo(CLng(txt_Produto.Text), CStr(CDbl(txt_VlUnitario.Text) - CDbl(txt_VlDesconto.Text) / CDbl(txt_NrQuantidade.Text)), lbl_Tabela_Preco.Text, frm_Orcamentos.txt_Carteira.Text, frm_Orcamentos.txt_FrPagto.Text, X_Produto_Condicao_Especial, Vl_Unitario_Condicao_Especial) Then

                '07/05/2018 - Desconto - Vendedor
                Variaveis.frm_Chamou = Me.Name & "_Valor_Minimo_Venda"
                Procedures.Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

                ' The price error stays while authorization is missing and is cleared once it is
                ' given.
                If Not (Variaveis.X_Autorizou_Credito) Then
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "Valor de Venda Informado Menor que o Minimo Permitido.")
                Else
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "")
                End If

                '07/05/2018 - Desconto - Vendedor
                txt_Motivo_VlUnitario.Visible = True
                lab_Motivo_VlUnitario.Visible = True

                ' An empty or blank reason is flagged, so a reason is required in addition to
                ' authorization.
                If Trim(txt_Motivo_VlUnitario.Text) = "" Then
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "Informe o Motivo do Valor ser Abaixo do Mínimo Permitido.")
                Else
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "")
                End If

                If txt_Motivo_VlUnitario.Visible = True Then
                    txt_Motivo_VlUnitario.Focus()
                End If

                ' Either a missing authorization or a missing reason returns False. This path
                ' leaves X_Autorizou_Credito as it was, unlike the success path below.
                If Variaveis.X_Autorizou_Credito = False Or Trim(txt_Motivo_VlUnitario.Text) = "" Then
                    Get_Valor_Minimo_Venda = False
                    Exit Function
                End If
            Else
                '07/05/2018 - Desconto - Vendedor
                txt_Motivo_VlUnitario.Text = ""
                txt_Motivo_VlUnitario.Visible = False
                lab_Motivo_VlUnitario.Visible = False
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "")

                'Campo de Motivo do Valor Unitário abaixo do Mínimo Permitido.
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "")
            End If


            ' The shared flag is reset on success so that the next check starts out unauthorized.
            Variaveis.X_Autorizou_Credito = False
            Get_Valor_Minimo_Venda = True
            Exit Function

        Catch ex As Exception
            Call Procedures.Trata_Erros(CStr(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name), Me.Name, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the parent quote's discount value is above zero. A non-numeric value
    ''' throws, the Catch reports it, and the result stays False.
    ''' </summary>
    Private Function Verifica_Frete() As Boolean
        'Procedimento para verificar se deverá calcular frete de acordo com os parâmetros informados.
        Try
            Verifica_Frete = False

            If Not CDbl(frm_Orcamentos.txt_VlDesconto.Text) > 0 Then
                Exit Function
            End If

            Verifica_Frete = True

        Catch ex As Exception
            Call Procedures.Trata_Erros(CStr(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name), Me.Name, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Runs the same lookup as Get_Condicao_Especial, but writes only lbl_Desconto_especial and, at
    ''' product level, txt_VlUnitario. It never changes txt_PrDesconto or txt_VlDesconto. With
    ''' X_Somente_Pesquisar True, only the two shared fields are set.
    ''' </summary>
    Private Sub Get_lbl_Desconto_Condicao_Especial(Optional ByVal X_Somente_Pesquisar As Boolean = False)
        'Procedimento para carregar o Percentual de Desconto de uma Condição Especial para o Produto.
        Try
            ' These are reset first, so every early exit below leaves the item with no special
            ' condition.
            X_Produto_Condicao_Especial = False
            Vl_Unitario_Condicao_Especial = 0


            If Not IsNumeric(txt_Produto.Text) Then
                Exit Sub
            End If

            If Not IsNumeric(frm_Orcamentos.txt_FrPagto.Text) Then
                Exit Sub
            End If

            If Not IsNumeric(frm_Orcamentos.txt_Cliente.Text) Then
                Exit Sub
            End If

            Dim X_FrPagto_Cond_Especial As String = ""

            ' A general special condition of the customer takes precedence and supplies its own
            ' payment method. Only when none exists is a row for the quote's payment method
            ' searched.
            X_FrPagto_Cond_Especial = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_FORMA_PAGAMENTO", "SEL_ENTIDADES_CONDICOES_ESPECIAIS", "CD_ENTIDADE = " & frm_Orcamentos.txt_Cliente.Text & " AND X_GERAL_CONDICAO_ESPECIAL = 1", "", "", False)

            If Not IsNumeric(X_FrPagto_Cond_Especial) Then
                X_FrPagto_Cond_Especial = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_FORMA_PAGAMENTO", "TBL_ENTIDADES_CONDICOES_ESPECIAIS", "(CD_ENTIDADE = " & frm_Orcamentos.txt_Cliente.Text & ") AND (CD_FORMA_PAGAMENTO = " & frm_Orcamentos.txt_FrPagto.Text & ")", "", "", False)
            End If


            ' With no payment method found, the method leaves before any recordset is created.
            If Not IsNumeric(X_FrPagto_Cond_Especial) Then
                Exit Sub
            End If

            Dim Rst_Consulta As New ADODB.Recordset
            Dim X_Comando_SQL As String = ""
            With Rst_Consulta
                .ActiveConnection = ConexaoBd.CnBanco

                ' A client-side cursor gives the real RecordCount that the branches below test.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            X_Comando_SQL = "SELECT VL_VENDA, PR_DESCONTO FROM DBO.TBL_ENTIDADES_CONDICOES_ESPECIAIS WHERE (CD_ENTIDADE = " & frm_Orcamentos.txt_Cliente.Text & ") AND (CD_FORMA_PAGAMENTO = " & X_FrPagto_Cond_Especial & ") AND (CD_MATERIAL = " & txt_Produto.Text & ")"
            Call Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Consulta, X_Comando_SQL)
            X_Comando_SQL = String.Empty

            ' First level: a row for this exact product.
            If Rst_Consulta.RecordCount > 0 Then
                If Not X_Somente_Pesquisar Then
                    ' Only a positive VL_VENDA replaces the typed price. A row with zero keeps the
                    ' price the user typed and supplies only the discount.
                    If CDbl(Rst_Consulta.Fields("VL_VENDA").Value) > 0 Then
                        txt_VlUnitario.Text = CStr(Rst_Consulta.Fields("VL_VENDA").Value)
                    End If

                    lbl_Desconto_especial.Text = CStr(Rst_Consulta.Fields("PR_DESCONTO").Value)
                End If

                X_Produto_Condicao_Especial = True
                Vl_Unitario_Condicao_Especial = CStr(Rst_Consulta.Fields("VL_VENDA").Value)
            Else
                'Verifica se o Produto possui Subgrupo
                st_Status.Text = "Aguarde... Pesquisando SubGrupo - Condições Especiais."
                Application.DoEvents()
                ' Second level, reached only when no product row exists: the product's subgroup
                ' from TBL_MATERIAIS.
                Dim CD_SUBGRUPO As String = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_SUBGRUPO", "TBL_MATERIAIS", "CD_MATERIAL = " & txt_Produto.Text, "", "", False)

                If IsNumeric(CD_SUBGRUPO) Then
                    ' State 1 is an open recordset. It is closed before being reopened with the
                    ' new query.
                    If Rst_Consulta.State = 1 Then
                        Rst_Consulta.Close()
                    End If

                    X_Comando_SQL = "SELECT VL_VENDA, PR_DESCONTO FROM DBO.TBL_ENTIDADES_CONDICOES_ESPECIAIS WHERE (CD_ENTIDADE = " & frm_Orcamentos.txt_Cliente.Text & ") AND (CD_FORMA_PAGAMENTO = " & X_FrPagto_Cond_Especial & ") AND (CD_SUBGRUPO = " & CD_SUBGRUPO & ")"
                    Call Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Consulta, X_Comando_SQL)
                    X_Comando_SQL = String.Empty
                End If
                    ' The search falls through to the customer-wide row when the product has no
                    ' numeric subgroup or no row matches it. At subgroup level this method leaves
                    ' txt_VlUnitario unchanged.
                    If IsNumeric(CD_SUBGRUPO) AndAlso Rst_Consulta.RecordCount > 0 Then
                        If Not X_Somente_Pesquisar Then
                            lbl_Desconto_especial.Text = CStr(Rst_Consulta.Fields("PR_DESCONTO").Value)
                        End If

                        X_Produto_Condicao_Especial = True
                        Vl_Unitario_Condicao_Especial = CStr(Rst_Consulta.Fields("VL_VENDA").Value)
                    Else
                        If Rst_Consulta.State = 1 Then
                            Rst_Consulta.Close()
                        End If

                        ' Third level: a row with neither subgroup nor material, which applies to
                        ' any product of this customer and payment method.
                        X_Comando_SQL = "SELECT VL_VENDA, PR_DESCONTO FROM DBO.TBL_ENTIDADES_CONDICOES_ESPECIAIS WHERE (CD_ENTIDADE = " & frm_Orcamentos.txt_Cliente.Text & ") AND (CD_FORMA_PAGAMENTO = " & X_FrPagto_Cond_Especial & ")  AND (CD_SUBGRUPO IS NULL AND CD_MATERIAL IS NULL)"
                        Call Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Consulta, X_Comando_SQL)

                        If Rst_Consulta.RecordCount > 0 Then
                            If Not X_Somente_Pesquisar Then
                                lbl_Desconto_especial.Text = CStr(Rst_Consulta.Fields("PR_DESCONTO").Value)
                            End If

                            X_Produto_Condicao_Especial = True
                            Vl_Unitario_Condicao_Especial = CStr(Rst_Consulta.Fields("VL_VENDA").Value)
                        End If
                    End If
            End If

            Rst_Consulta.Close()

            Rst_Consulta = Nothing

            ' Fields are reformatted after the lookup may have written new values into them.
            Call Formata_Campos()

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Procedures.Trata_Erros(CStr(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name), Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Has no Try, so a non-numeric percentage throws to the caller. With the configuration flag
    ''' on, a typed percentage up to a positive special percentage is accepted without further
    ''' checks. For example, with a special 10 and a user maximum of 5, a typed 8 passes. Without
    ''' the flag, 8 against a maximum of 5 prompts for authorization.
    ''' </summary>
    Public Sub Validar_Desconto_Maximo_Saidas_Usuario()
        ' Called with the default False, so besides the label this may also overwrite
        ' txt_VlUnitario with a product-level special price.
        Call Get_lbl_Desconto_Condicao_Especial()

        If X_Permitir_Desconto_Condicao_Especial_Superior_Usuario Then
            If Not Trim(lbl_Desconto_especial.Text) = "" Then
                If (CDbl(lbl_Desconto_especial.Text) > 0 And CDbl(txt_PrDesconto.Text) <= CDbl(lbl_Desconto_especial.Text)) Then
                    Exit Sub
                End If
            End If
        End If

        ' A user maximum of zero or less disables this check.
        If CDbl(Pr_Maximo_Desconto_Usuario) > 0 Then
            If CDbl(txt_PrDesconto.Text) > CDbl(Pr_Maximo_Desconto_Usuario) Then
                '29/03/2018 - Controle para Modificar Valor Unitário.
                If MsgBox("DESCONTO SUPERIOR AO PERMITIDO PARA O USUÁRIO ATUAL!" & vbCrLf & vbCrLf &
                       "DESEJA AUTORIZAR CRÉDITO/VENDA?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.Yes Then

                    Variaveis.frm_Chamou = Me.Name & "_Desconto_Maximo"
                    Procedures.Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

                    ' If authorization is denied, the error stays on the discount field.
                    If Variaveis.X_Autorizou_Credito = False Then

                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "Percentual de Desconto Superior ao Permitido para o Usuário Atual.")
                        Exit Sub

                    End If

                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "")
                Else
                    ' Answering No sets the error without opening the authorization form.
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "Percentual de Desconto Superior ao Permitido para o Usuário Atual.")

                    Exit Sub
                End If

            End If

        End If
    End Sub


    ''' <summary>
    ''' Runs the three-level search. Unless X_Somente_Pesquisar is set, at every level it applies a
    ''' positive special price, the percentage and the derived discount value. The recordset is
    ''' declared outside the Try so the Catch can close it.
    ''' </summary>
    Private Sub Get_Condicao_Especial(Optional ByVal X_Somente_Pesquisar As Boolean = False)
        'Procedimento para o cálculo dos valores Unitários dos Produtos com Percentuais de Desconto
        'de acordo com a Condição Especial do Cliente.

        Dim Rst_Consulta As ADODB.Recordset = Nothing
        Try
            ' These are reset first, so an early exit means the item has no special condition.
            X_Produto_Condicao_Especial = False
            Vl_Unitario_Condicao_Especial = 0


            If Not IsNumeric(txt_Produto.Text) Then
                Exit Sub
            End If

            If Not IsNumeric(frm_Orcamentos.txt_FrPagto.Text) Then
                Exit Sub
            End If

            If Not IsNumeric(frm_Orcamentos.txt_Cliente.Text) Then
                Exit Sub
            End If

            Dim X_FrPagto_Cond_Especial As String = ""

            'Verifica se possui Condição Especial Geral
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Condições Especiais - Fr. Pagto Geral."
            Application.DoEvents()
            X_FrPagto_Cond_Especial = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_FORMA_PAGAMENTO", "SEL_ENTIDADES_CONDICOES_ESPECIAIS", "CD_ENTIDADE = " & frm_Orcamentos.txt_Cliente.Text & " AND X_GERAL_CONDICAO_ESPECIAL = 1", "", "", False)

            If Not IsNumeric(X_FrPagto_Cond_Especial) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando se Cliente Possui Condições Especiais."
                Application.DoEvents()
                X_FrPagto_Cond_Especial = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_FORMA_PAGAMENTO", "TBL_ENTIDADES_CONDICOES_ESPECIAIS", "(CD_ENTIDADE = " & frm_Orcamentos.txt_Cliente.Text & ") AND (CD_FORMA_PAGAMENTO = " & frm_Orcamentos.txt_FrPagto.Text & ")", "", "", False)
            End If

            If Not IsNumeric(X_FrPagto_Cond_Especial) Then
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Condições Especiais Produto."
            Application.DoEvents()

            Rst_Consulta = New ADODB.Recordset
            Dim X_Comando_SQL As String = ""
            With Rst_Consulta
                .ActiveConnection = ConexaoBd.CnBanco

                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            X_Comando_SQL = "SELECT VL_VENDA, PR_DESCONTO FROM DBO.TBL_ENTIDADES_CONDICOES_ESPECIAIS WHERE (CD_ENTIDADE = " & frm_Orcamentos.txt_Cliente.Text & ") AND (CD_FORMA_PAGAMENTO = " & X_FrPagto_Cond_Especial & ") AND (CD_MATERIAL = " & txt_Produto.Text & ")"
            Call Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Consulta, X_Comando_SQL)
            X_Comando_SQL = String.Empty

            If Rst_Consulta.RecordCount > 0 Then
                If Not X_Somente_Pesquisar Then
                    If CDbl(Rst_Consulta.Fields("VL_VENDA").Value) > 0 Then
                        txt_VlUnitario.Text = CStr(Rst_Consulta.Fields("VL_VENDA").Value)
                    End If

                    txt_PrDesconto.Text = CStr(Rst_Consulta.Fields("PR_DESCONTO").Value)

                    ' Runs after txt_VlUnitario may have changed, so the discount uses the special
                    ' price. For example, 12.50 × 4 units × 10 / 100 gives 5.
                    txt_VlDesconto.Text = CStr(CDbl(txt_VlUnitario.Text) * CDbl(txt_NrQuantidade.Text) * CDbl(Rst_Consulta.Fields("PR_DESCONTO").Value) / 100)

                    lbl_Desconto_especial.Text = CStr(Rst_Consulta.Fields("PR_DESCONTO").Value)
                End If

                X_Produto_Condicao_Especial = True
                Vl_Unitario_Condicao_Especial = CStr(Rst_Consulta.Fields("VL_VENDA").Value)
            Else
                'Verifica se o Produto possui Subgrupo
                st_Status.Text = "Aguarde... Pesquisando SubGrupo - Condições Especiais."
                Application.DoEvents()
                Dim CD_SUBGRUPO As String = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_SUBGRUPO", "TBL_MATERIAIS", "CD_MATERIAL = " & txt_Produto.Text, "", "", False)

                If IsNumeric(CD_SUBGRUPO) Then
                    If Rst_Consulta.State = 1 Then
                        Rst_Consulta.Close()
                    End If

                    X_Comando_SQL = "SELECT VL_VENDA, PR_DESCONTO FROM DBO.TBL_ENTIDADES_CONDICOES_ESPECIAIS WHERE (CD_ENTIDADE = " & frm_Orcamentos.txt_Cliente.Text & ") AND (CD_FORMA_PAGAMENTO = " & X_FrPagto_Cond_Especial & ") AND (CD_SUBGRUPO = " & CD_SUBGRUPO & ")"
                    Call Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Consulta, X_Comando_SQL)
                    X_Comando_SQL = String.Empty
                End If
                    ' Unlike the label lookup, a subgroup match here also replaces the unit price
                    ' and fills both discount fields.
                    If IsNumeric(CD_SUBGRUPO) AndAlso Rst_Consulta.RecordCount > 0 Then
                        If Not X_Somente_Pesquisar Then
                            If CDbl(Rst_Consulta.Fields("VL_VENDA").Value) > 0 Then
                                txt_VlUnitario.Text = CStr(Rst_Consulta.Fields("VL_VENDA").Value)
                            End If

                            txt_PrDesconto.Text = CStr(Rst_Consulta.Fields("PR_DESCONTO").Value)

                            txt_VlDesconto.Text = CStr(CDbl(txt_VlUnitario.Text) * CDbl(txt_NrQuantidade.Text) * CDbl(Rst_Consulta.Fields("PR_DESCONTO").Value) / 100)

                            lbl_Desconto_especial.Text = CStr(Rst_Consulta.Fields("PR_DESCONTO").Value)
                        End If

                        X_Produto_Condicao_Especial = True
                        Vl_Unitario_Condicao_Especial = CStr(Rst_Consulta.Fields("VL_VENDA").Value)
                    Else
                        If Rst_Consulta.State = 1 Then
                            Rst_Consulta.Close()
                        End If

                        X_Comando_SQL = "SELECT VL_VENDA, PR_DESCONTO FROM DBO.TBL_ENTIDADES_CONDICOES_ESPECIAIS WHERE (CD_ENTIDADE = " & frm_Orcamentos.txt_Cliente.Text & ") AND (CD_FORMA_PAGAMENTO = " & X_FrPagto_Cond_Especial & ")  AND (CD_SUBGRUPO IS NULL AND CD_MATERIAL IS NULL)"
                        Call Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Consulta, X_Comando_SQL)

                        If Rst_Consulta.RecordCount > 0 Then
                            If Not X_Somente_Pesquisar Then
                                If CDbl(Rst_Consulta.Fields("VL_VENDA").Value) > 0 Then
                                    txt_VlUnitario.Text = CStr(Rst_Consulta.Fields("VL_VENDA").Value)
                                End If

                                txt_PrDesconto.Text = CStr(Rst_Consulta.Fields("PR_DESCONTO").Value)

                                ' The same formula as the product level, applied to the
                                ' customer-wide row.
                                txt_VlDesconto.Text = CStr(CDbl(txt_VlUnitario.Text) * CDbl(txt_NrQuantidade.Text) * CDbl(Rst_Consulta.Fields("PR_DESCONTO").Value) / 100)

                                lbl_Desconto_especial.Text = CStr(Rst_Consulta.Fields("PR_DESCONTO").Value)
                            End If

                            X_Produto_Condicao_Especial = True
                            Vl_Unitario_Condicao_Especial = CStr(Rst_Consulta.Fields("VL_VENDA").Value)
                        End If
                    End If
            End If

            Rst_Consulta.Close()

            Rst_Consulta = Nothing

            Call Formata_Campos()

            ' The status returns to ready only when the lookup finishes without an exception.
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Procedures.Trata_Erros(CStr(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name), Me.Name, Nothing)
            ' A recordset left open by a failed query is closed here, so it is not left open after
            ' the error.
            If Rst_Consulta IsNot Nothing AndAlso Rst_Consulta.State = 1 Then
                Rst_Consulta.Close()
            End If
        End Try
    End Sub
End Class

' Recomputes a quote's discount from its payment method, reprices the quote's items, and releases
' the form's recordsets when it closes. The discount check reads the limits of the payment method
' in txt_FrPagto and refuses a discount when the sale is below the method's minimum. It then fills
' in the suggested percent and, when asked, sends an over-limit discount to the credit
' authorization screen. The two repricing functions share one path. They optionally validate and
' save the quote, open its items with a client cursor, and rewrite VL_UNITARIO and VL_TOTAL row by
' row with log entries. They then reload the screen. Both read the quote code from lbl_Cod, so a
' saved quote must be loaded first.
Imports ADODB

Partial Public Class frm_Orcamentos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both flags default to False, and txt_FrPagto_Validating and btn_FrPagto_Click call it with
    ''' False, False. On those calls only the minimum-sale step and the suggested-percent step
    ''' change the discount fields. X_Verifica_Valor turns on the VL_MAXIMO_DESCONTO limit and
    ''' X_Verifica_Percentual turns on the PR_MAXIMO_DESCONTO limit.
    ''' </summary>
    Private Sub Get_Verifica_Percentual_Desconto_FrPagto(Optional X_Verifica_Valor As Boolean = False, Optional X_Verifica_Percentual As Boolean = False)
        Try
            Dim X_CdFormaPagamento As Long
            ' A blank or non-numeric payment code returns before the status text changes, so
            ' nothing is queried or reset.
            If Not Long.TryParse(txt_FrPagto.Text, X_CdFormaPagamento) Then
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Desconto Forma de Pagamento."
            Application.DoEvents()

            Dim TbFrPagto As New ADODB.Recordset
            Dim strSQL As String = ""

            With TbFrPagto
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                If .State = 1 Then .Close()
            End With
            ' The code is formatted with the invariant culture, so the SQL literal is a plain
            ' integer. A method not flagged X_SOMENTE_VENDA returns no row, and X_ATIVO is not
            ' checked here.
            strSQL = ("SELECT VL_MAXIMO_DESCONTO, PR_MAXIMO_DESCONTO, PR_DESCONTO_SUGERIDO, VL_MINIMO_VENDA_PERMITIR_DESCONTO FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = " & X_CdFormaPagamento.ToString(System.Globalization.CultureInfo.InvariantCulture)) & " AND (X_SOMENTE_VENDA = 1)"

            Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbFrPagto, strSQL)
            strSQL = String.Empty
            ' With no matching row, the discount fields keep their values and only the recordset
            ' is closed.
            If TbFrPagto.RecordCount > 0 Then
                ' The minimum applies only when it is above zero and some discount is already
                ' typed, and it compares products plus services. Example: minimum 500 with
                ' products 300 and services 150 gives 450, so a typed 5% is refused and both
                ' fields are zeroed. Blank or non-numeric text in these fields makes CDbl throw.
                If CDbl(TbFrPagto.Fields("VL_MINIMO_VENDA_PERMITIR_DESCONTO").Value) > 0 _
                    AndAlso ((CDbl(txt_PrDesconto.Text) > 0) Or (CDbl(txt_VlDesconto.Text) > 0)) _
                        AndAlso ((CDbl(ed_VlProdutos.Text) + CDbl(ed_VlServicos.Text)) < CDbl(TbFrPagto.Fields("VL_MINIMO_VENDA_PERMITIR_DESCONTO").Value)) Then
                    MsgBox("DESCONTO NÃO PERMITIDO!" & vbCrLf & "VALOR DE VENDA INFERIOR AO MINIMO PERMITIDO!" & vbCrLf & "Total Produtos/Serviços: " & Format(CDbl(ed_VlProdutos.Text) + CDbl(ed_VlServicos.Text), "Standard") & vbCrLf & "Valor Mínimo de Venda: " & Format(CDbl(TbFrPagto.Fields("VL_MINIMO_VENDA_PERMITIR_DESCONTO").Value), "Standard"), MsgBoxStyle.Exclamation,
                             My.Application.Info.Title)
                    txt_PrDesconto.Text = 0
                    txt_VlDesconto.Text = 0

                    Formata_Campos()

                    ' This exit closes the recordset itself because it skips the shared close
                    ' below. After a refusal, neither the suggested percent nor the maximum limits
                    ' are applied.
                    TbFrPagto.Close()
                    TbFrPagto = Nothing
                    frm_Principal.st_Status.Text = "Pronto."
                    Exit Sub
                End If

                ' This runs after the minimum check, so that check saw only the discount typed
                ' before. A suggested percent replaces any typed percent, and its value is taken
                ' from products alone, with services excluded. Example: products 200 and a
                ' suggested 5 give a discount of 10.
                If CDbl(TbFrPagto.Fields("PR_DESCONTO_SUGERIDO").Value) > 0 Then
                    txt_PrDesconto.Text = TbFrPagto.Fields("PR_DESCONTO_SUGERIDO").Value

                    If CDbl(txt_PrDesconto.Text) > 0 Then
                        txt_VlDesconto.Text = CDbl(Me.ed_VlProdutos.Text) * (CDbl(txt_PrDesconto.Text) / 100)
                    Else
                        txt_VlDesconto.Text = 0
                    End If
                End If

                'Se o cara tem autorizacao especial de desconto/credito, nao da alerta...
                If Not X_Autorizou_Credito Then
                    'Caso a forma de pagamento possua maximo para desconto percentual ou valor.
                    If X_Verifica_Valor Then
                        ' This check is reached only when X_Autorizou_Credito was False on entry.
                        ' A maximum of zero means no value limit. Example: maximum 30 and a
                        ' discount of 35 opens the authorization screen.
                        If CDbl(TbFrPagto.Fields("VL_MAXIMO_DESCONTO").Value) > 0 Then
                            If CDbl(txt_VlDesconto.Text) > CDbl(TbFrPagto.Fields("VL_MAXIMO_DESCONTO").Value) Then
                                MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & vbCrLf & "Valor Máximo de Desconto Configurado: " & TbFrPagto.Fields("VL_MAXIMO_DESCONTO").Value, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                ' frm_Chamou is set before the authorization screen opens.
                                ' X_Autorizou_Credito is read again after the screen returns to
                                ' decide whether the discount stands.
                                frm_Chamou = Me.Name & "_Desconto"
                                Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

                                ' Without authorization, both fields are zeroed and focus returns
                                ' to the value field; with it, the error mark is cleared. After a
                                ' refusal the percent is zero, so the percent check below cannot
                                ' also fire.
                                If Not X_Autorizou_Credito Then
                                    Provider_Erro(frm_Principal.ErrorProvider, txt_VlDesconto, "O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual.")
                                    txt_PrDesconto.Text = 0
                                    txt_VlDesconto.Text = 0
                                    txt_VlDesconto.Focus()
                                Else
                                    Provider_Erro(frm_Principal.ErrorProvider, txt_VlDesconto, "")
                                End If
                            End If
                        End If
                    End If
                If X_Verifica_Percentual Then
                    ' The percent limit follows the same flow, keyed on PR_MAXIMO_DESCONTO.
                    ' Example: maximum 10 and a typed 12 opens authorization, and a refusal zeroes
                    ' both fields and focuses the percent field.
                    If CDbl(TbFrPagto.Fields("PR_MAXIMO_DESCONTO").Value) > 0 Then
                        If CDbl(txt_PrDesconto.Text) > CDbl(TbFrPagto.Fields("PR_MAXIMO_DESCONTO").Value) Then
                            MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & vbCrLf & "Percentual Máximo de Desconto Configurado: " & TbFrPagto.Fields("PR_MAXIMO_DESCONTO").Value, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            frm_Chamou = Me.Name & "_Desconto"
                            Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

                            If Not X_Autorizou_Credito Then
                                Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual.")
                                txt_PrDesconto.Text = 0
                                txt_VlDesconto.Text = 0
                                txt_PrDesconto.Focus()
                            Else
                                Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "")
                            End If

                        End If
                    End If
                End If
                End If

                ' Formata_Campos runs for every found payment method that passed the minimum
                ' check, whether or not a field changed.
                Formata_Campos()
            End If
            TbFrPagto.Close()
            TbFrPagto = Nothing

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            ' Any failed conversion, query or call is reported through Trata_Erros with the method
            ' name appended.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub frm_Orcamentos_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Set_Registro_Bloqueado receives TbOrcamentos before it is closed and set to Nothing
            ' below, so this call has to come first.
            Set_Registro_Bloqueado(True, 0, TbOrcamentos, Me)
            ' Each recordset is closed only when its State is 1 (open), because ADO raises an
            ' error on Close for a recordset that is not open. An error here would skip releasing
            ' the remaining recordsets.
            If TbOrcamentos.State = 1 Then
                TbOrcamentos.Close()
            End If
            TbOrcamentos = Nothing

            If TbOrcamentos_Total.State = 1 Then
                TbOrcamentos_Total.Close()
            End If
            TbOrcamentos_Total = Nothing

            If TbPermissoes.State = 1 Then
                TbPermissoes.Close()
            End If
            TbPermissoes = Nothing

            frm_Principal.st_Status.Text = "PRONTO."
            frm_Principal.lbl_Produto.Text = "PRONTO."

            ' DoEvents lets the status and product labels repaint before Libera_Form runs.
            Application.DoEvents()

            Libera_Form(Me)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' X_Validar controls the whole guard block, including the first save. The txt_FrPagto
    ''' Validating handler passes True, False, so it validates and saves without the confirmation
    ''' prompt. Every early exit returns X_Retorno, which is False.
    ''' </summary>
    Private Function Atualizar_Valor_Unitario_Com_Base_Valor_Unitario_Venda_Cad_Produto(Optional ByVal X_Validar As Boolean = True, Optional Atualizar_Via_Detalhamento As Boolean = False) As Boolean
        Dim X_Retorno As Boolean = False

        Try
            If X_Validar Then
                frm_Principal.st_Status.Text = "Aguarde... Verificando dados do documento atual."
                Application.DoEvents()

                If Not IsNumeric(lbl_Cod.Text) Then
                    Atualizar_Valor_Unitario_Com_Base_Valor_Unitario_Venda_Cad_Produto = X_Retorno
                    Exit Function
                End If

                ' Status 2 stops the update with the message that the document is already
                ' invoiced. Any other status passes.
                If CDbl(ed_Status.Text) = 2 Then
                    MsgBox("Atenção!. O Documento Atual já se Encontra Faturado.", MsgBoxStyle.Information, My.Application.Info.Title)
                    Atualizar_Valor_Unitario_Com_Base_Valor_Unitario_Venda_Cad_Produto = X_Retorno
                    Exit Function
                End If

                ' A zero or negative total stops here, so such a quote is never repriced.
                If CDbl(ed_VlTotal.Text) <= 0 Then
                    MsgBox("Documento sem Valor.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Atualizar_Valor_Unitario_Com_Base_Valor_Unitario_Venda_Cad_Produto = X_Retorno
                    Exit Function
                End If

                If Atualizar_Via_Detalhamento Then
                    If MsgBox("Confirma Atualizar Valor Unitário?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
                        Atualizar_Valor_Unitario_Com_Base_Valor_Unitario_Venda_Cad_Produto = X_Retorno
                        Exit Function
                    End If
                End If

                ' The quote is saved before any item changes. If the save leaves a field flagged
                ' in the ErrorProvider, the update stops and focus is sent to the flagged field.
                Call Gravar(0)

                If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                    Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                    Atualizar_Valor_Unitario_Com_Base_Valor_Unitario_Venda_Cad_Produto = X_Retorno
                    Exit Function
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Itens da Nota Atual."
            Application.DoEvents()

            Dim TbOrcamentos_Itens As New ADODB.Recordset
            Dim strSQL As String = ""

            With TbOrcamentos_Itens
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            ' CLng throws when lbl_Cod is not numeric, and only the X_Validar block checks that
            ' beforehand.
            strSQL = "SELECT CD_ID, CD_ORCAMENTO, CD_ITEM, CD_MATERIAL, VL_UNITARIO, NR_QUANTIDADE FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & CLng(lbl_Cod.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)

            Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbOrcamentos_Itens, strSQL)
            strSQL = String.Empty

            If TbOrcamentos_Itens.RecordCount > 0 Then
                Dim X_CustoMedio As New Decimal(0)
                Dim X_VlUnitarioVendaNoCadastro As New Decimal(0)
                Dim X_Total As New Decimal(0)
                Dim X_Markup As New Decimal(0)
                Dim X_VlTotalComQtde As New Decimal(0)

                While Not TbOrcamentos_Itens.EOF
                    ' X_CustoMedio holds the item quantity here.
                    X_CustoMedio = CDbl(TbOrcamentos_Itens.Fields("NR_QUANTIDADE").Value)
                    X_VlUnitarioVendaNoCadastro = CDbl(Funcoes.Busca_Valor_Venda_Cad_Produto(TbOrcamentos_Itens.Fields("CD_MATERIAL").Value))
                    ' The price from Busca_Valor_Venda_Cad_Produto is raised by Pr_Indice_Venda of
                    ' the form's current FormaPagamento. Example: price 50 and index 10 give a
                    ' markup of 5 and a unit of 55, and quantity 3 gives a line total of 165. A
                    ' negative index lowers the price.
                    X_Markup = X_VlUnitarioVendaNoCadastro * (FormaPagamento.Pr_Indice_Venda / 100)
                    X_Total = X_VlUnitarioVendaNoCadastro + X_Markup
                    X_VlTotalComQtde = X_Total * X_CustoMedio

                    With ConexaoBd.CnBanco
                        ' The Decimal values become text in the current culture, so a comma
                        ' separator is swapped for a dot before going into the SQL. The row is
                        ' matched on quote, item and material.
                        .Execute("UPDATE TBL_ORCAMENTOS_ITENS SET VL_UNITARIO = " & Replace(X_Total, ",", ".") & ", VL_TOTAL = " & Replace(X_VlTotalComQtde, ",", ".") & " WHERE CD_ORCAMENTO = " & TbOrcamentos_Itens.Fields("CD_ORCAMENTO").Value & " AND CD_ITEM =" & TbOrcamentos_Itens.Fields("CD_ITEM").Value & " AND CD_MATERIAL = " & TbOrcamentos_Itens.Fields("CD_MATERIAL").Value)
                    End With
                    ' The log gets the new unit price and the old VL_UNITARIO. The recordset still
                    ' holds the old value because it was read before the UPDATE and is not
                    ' requeried.
                    Procedures.Gravar_Log_Manual(TbOrcamentos_Itens.Fields("CD_ID").Value, "TBL_ORCAMENTOS_ITENS", "txt_VlUnitario", X_Total, TbOrcamentos_Itens.Fields("VL_UNITARIO").Value, Me)
                    ' Totals are recomputed after every item, and once more after the loop.
                    ConexaoBd.CnBanco.Execute("SP_TOTAL_ORCAMENTOS " & TbOrcamentos_Itens.Fields("CD_ORCAMENTO").Value)

                    Funcoes.Atualiza_Registro_D4(lbl_Cod.Text, TbOrcamentos_Itens.Fields("CD_ITEM").Value, "ORCAMENTO_ITEM", True, 1)

                    TbOrcamentos_Itens.MoveNext()
                End While
                ' One header-level log entry follows the loop, and only when the quote had items.
                Procedures.Gravar_Log_Manual(lbl_Cod.Text, "TBL_ORCAMENTOS", "txt_VlUnitario", "ATUALIZOU VALOR UNITARIO DE ACORDO COM VALOR DO CADASTRO DO PRODUTO - FUNCAO: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Me)
            End If

            TbOrcamentos_Itens.Close()
            TbOrcamentos_Itens = Nothing

            ' An empty item list still reaches this part, so the quote is saved again, its totals
            ' are recomputed and the screen is reloaded.
            Codigo_Pesquisado = lbl_Cod.Text
            Call Gravar(0)

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Totais."
            Application.DoEvents()
            ConexaoBd.CnBanco.Execute("SP_TOTAL_ORCAMENTOS " & Codigo_Pesquisado)

            Localizar()
            Carrega_Totais_NF()
            Dim X_CdOrcamento As Long
            ' The MD5 step runs only when txt_Codigo parses as a Long, and its filter is built
            ' with the invariant culture.
            If Long.TryParse(Me.txt_Codigo.Text, X_CdOrcamento) Then
                Procedures.GravarMD5(String.Format(System.Globalization.CultureInfo.InvariantCulture, "CD_ORCAMENTO = {0}", X_CdOrcamento), "TBL_ORCAMENTOS_ITENS", "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function
    ''' <summary>
    ''' Unlike the sale-price version, validation and the confirmation prompt always run and no
    ''' payment-method index is applied. Neither SP_TOTAL_ORCAMENTOS nor a second Gravar runs after
    ''' the loop.
    ''' </summary>
    Private Function Atualizar_Valor_Unitario_Com_Base_Custo_Medio() As Boolean
        Dim X_Retorno As Boolean = False

        Try
            frm_Principal.st_Status.Text = "Aguarde... Verificando dados do documento atual."
            Application.DoEvents()

            If Not IsNumeric(lbl_Cod.Text) Then
                Atualizar_Valor_Unitario_Com_Base_Custo_Medio = X_Retorno
                Exit Function
            End If

            If CDbl(ed_Status.Text) = 2 Then
                MsgBox("Atenção!. O Documento Atual já se Encontra Faturado.", MsgBoxStyle.Information, My.Application.Info.Title)
                Atualizar_Valor_Unitario_Com_Base_Custo_Medio = X_Retorno
                Exit Function
            End If

            If CDbl(ed_VlTotal.Text) <= 0 Then
                MsgBox("Documento sem Valor.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Atualizar_Valor_Unitario_Com_Base_Custo_Medio = X_Retorno
                Exit Function
            End If

            ' DefaultButton2 makes No the default, so pressing Enter does not start the repricing.
            If MsgBox("Confirma Atualizar Valor Unitário?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
                Atualizar_Valor_Unitario_Com_Base_Custo_Medio = X_Retorno
                Exit Function
            End If

            Call Gravar(0)

            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Atualizar_Valor_Unitario_Com_Base_Custo_Medio = X_Retorno
                Exit Function
            End If

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Itens da Nota Atual."
            Application.DoEvents()

            Dim TbOrcamentos_Itens As New ADODB.Recordset
            Dim strSQL As String

            With TbOrcamentos_Itens
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            ' NR_QUANTIDADE is not read because the line total is computed in SQL below.
            strSQL = "SELECT CD_ID, CD_ORCAMENTO, CD_ITEM, CD_MATERIAL, VL_UNITARIO FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & CLng(lbl_Cod.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)

            Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbOrcamentos_Itens, strSQL)
            strSQL = String.Empty

            If TbOrcamentos_Itens.RecordCount > 0 Then
                Dim X_VlUnitario As String = ""

                While Not TbOrcamentos_Itens.EOF
                    ' The result of Busca_CustoMedio for the material and Variaveis.Codigo_Filial
                    ' is kept as text and written as the new unit price, with any comma swapped
                    ' for a dot.
                    X_VlUnitario = Funcoes.Busca_CustoMedio(TbOrcamentos_Itens.Fields("CD_MATERIAL").Value, Variaveis.Codigo_Filial)
                    ConexaoBd.CnBanco.Execute("UPDATE TBL_ORCAMENTOS_ITENS SET VL_UNITARIO = " & (Replace(X_VlUnitario, ",", ".")) & " WHERE CD_ORCAMENTO = " & TbOrcamentos_Itens.Fields("CD_ORCAMENTO").Value & " AND CD_ITEM =" & TbOrcamentos_Itens.Fields("CD_ITEM").Value & " AND CD_MATERIAL = " & TbOrcamentos_Itens.Fields("CD_MATERIAL").Value)
                    ' This second UPDATE runs after the first on the same row, so VL_TOTAL uses
                    ' the new VL_UNITARIO. Example: cost 12.5 and quantity 4 give 50.
                    ConexaoBd.CnBanco.Execute("UPDATE TBL_ORCAMENTOS_ITENS SET VL_TOTAL = VL_UNITARIO * NR_QUANTIDADE WHERE CD_ORCAMENTO = " & TbOrcamentos_Itens.Fields("CD_ORCAMENTO").Value & " AND CD_ITEM =" & TbOrcamentos_Itens.Fields("CD_ITEM").Value & " AND CD_MATERIAL = " & TbOrcamentos_Itens.Fields("CD_MATERIAL").Value)
                    Funcoes.Atualiza_Registro_D4(lbl_Cod.Text, TbOrcamentos_Itens.Fields("CD_ITEM").Value, "ORCAMENTO_ITEM", True, 1)
                    ' The old value in the log comes from the recordset, which was read before
                    ' both UPDATEs.
                    Procedures.Gravar_Log_Manual(TbOrcamentos_Itens.Fields("CD_ID").Value, "TBL_ORCAMENTOS_ITENS", "txt_VlUnitario", X_VlUnitario, TbOrcamentos_Itens.Fields("VL_UNITARIO").Value, Me)
                    TbOrcamentos_Itens.MoveNext()
                End While
                Procedures.Gravar_Log_Manual(lbl_Cod.Text, "TBL_ORCAMENTOS", "txt_VlUnitario", "ATUALIZOU VALOR UNITARIO DE ACORDO COM VALOR DO CUSTO MEDIO - FUNCAO: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Me)
            End If

            TbOrcamentos_Itens.Close()
            TbOrcamentos_Itens = Nothing

            ' The quote is looked up again by its code after the loop, and a quote with no items
            ' is reloaded unchanged.
            Codigo_Pesquisado = lbl_Cod.Text
            Localizar()

            Carrega_Totais_NF()
            Dim X_CdOrcamento As Long
            If Long.TryParse(Me.txt_Codigo.Text, X_CdOrcamento) Then
                Procedures.GravarMD5(String.Format(System.Globalization.CultureInfo.InvariantCulture, "CD_ORCAMENTO = {0}", X_CdOrcamento), "TBL_ORCAMENTOS_ITENS", "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function
End Class

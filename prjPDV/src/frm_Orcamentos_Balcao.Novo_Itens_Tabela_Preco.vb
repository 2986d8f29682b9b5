' Supports item entry on the counter quote form in three ways: resetting the entry area for a new
' item, filling price, discount and commission from the client's price table, and repricing every
' saved item of the quote to average cost. Each routine writes a wait message to frm_Principal's
' status bar and calls Application.DoEvents so the message paints before the database work blocks
' the UI thread. All database access goes through the shared ConexaoBd.CnBanco connection. lbl_Cod
' holds the code of the saved quote, and the form's text boxes carry the inputs and outputs.
' Errors are handed to Trata_Erros with the method name rather than rethrown.
Imports MRG.Controls.UI
Imports ADODB
Imports prj_PDV.funcoes
Imports System.Reflection

Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets the item entry area for a new line. When Comando is 2 it also closes TbItens if it is
    ''' open; State 1 is adStateOpen in ADO.
    ''' </summary>
    Private Sub Novo_Itens(ByVal Comando As Byte)
        Try

            frm_Principal.st_Status.Text = "Aguarde... Adicionando Novo Registro."
            Application.DoEvents()

            ' The item log call runs only for a saved quote, that is, when lbl_Cod holds a number;
            ' a blank code skips it.
            If IsNumeric(lbl_Cod.Text) = True Then
                MD5_Orcamento_Itens_LOG(lbl_Cod.Text, "")
            End If

            If Comando = 2 Then
                If TbItens.State = 1 Then
                    TbItens.Close()
                End If
            End If

            Formata_Campos()
            Controla_Botoes_Itens(1)

            ' Resets Linha_Atual to 0 and clears the discount authorizer, so an authorization
            ' given for the previous item does not stay attached to the new one.
            Linha_Atual = 0

            Variaveis.Cod_Usuario_Autorizou_Desconto = String.Empty
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Fills unit price, discount and optionally commission for the current product. It first
    ''' resolves the client's price table code, then searches that table's items with a chain of
    ''' fallbacks.
    ''' </summary>
    Private Sub Get_Tabela_Preco()
        Dim objTabelaPreco As Recordset
        Dim StrSQL As String

        Try

            ' Both the product and the client must be numeric codes. Otherwise the method returns
            ' before any query, leaving the price fields and the status bar untouched.
            If IsNumeric(txt_Produto.Text) = False Then
                Exit Sub
            End If

            If IsNumeric(txt_Cliente.Text) = False Then
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Tabela de Preço do Cliente."
            Application.DoEvents()

            objTabelaPreco = New ADODB.Recordset

            With objTabelaPreco
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                StrSQL = "SELECT CD_TABELA_PRECO FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Cliente.Text
                Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, objTabelaPreco, StrSQL)
                StrSQL = String.Empty

                ' When the entity row exists but its table code is null or not numeric, a second
                ' lookup in the view is filtered by the current filial and empresa. When the
                ' entity has no row at all, the view is never queried and the method ends at
                ' Finaliza.
                If .RecordCount > 0 Then
                    If IsNumeric(.Fields("CD_TABELA_PRECO").Value) = False Then
                        .Close()
                        StrSQL = "SELECT CD_TABELA_PRECO FROM DBO.SEL_ENTIDADES_TABELA_PRECOS WHERE CD_FILIAL = " & Variaveis.Codigo_Filial & " AND CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CD_ENTIDADE = " & txt_Cliente.Text
                        Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, objTabelaPreco, StrSQL)
                        StrSQL = String.Empty
                    End If
                End If

                If .RecordCount <= 0 Then
                    GoTo Finaliza
                End If

                If IsNumeric(.Fields("CD_TABELA_PRECO").Value) = False Then
                    GoTo Finaliza
                End If

                Dim lCodTabelaPreco As Long
                lCodTabelaPreco = .Fields("CD_TABELA_PRECO").Value

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Tabela de Preço do Forma Pagamento."
                Application.DoEvents()

                ' The price search tries four keys, most specific first: payment form plus
                ' carteira, then payment form with a null carteira, then carteira with a null
                ' payment form, then neither. The first query that returns rows wins. Val turns a
                ' blank box into 0, so an empty txt_FrPagto searches CD_FORMA_PAGAMENTO = 0, not
                ' NULL.
                .Close()

                'Tem que trazer só uma linha
                StrSQL = "SELECT CD_MOEDA, VL_UNITARIO, VL_MINIMO, PR_COMISSAO, PR_DESCONTO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE CD_TABELA_PRECO = " & lCodTabelaPreco & " AND CD_MATERIAL = " & txt_Produto.Text & " AND (CD_FORMA_PAGAMENTO = " & Val(txt_FrPagto.Text) & " AND CD_CARTEIRA = " & Val(txt_Carteira.Text) & ")"
                Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, objTabelaPreco, StrSQL)
                StrSQL = String.Empty

                If .RecordCount <= 0 Then ' Se não encontrar tenta buscar pela forma de pagamento
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Tabela de Preço só da forma de pagamento."
                    Application.DoEvents()

                    .Close()

                    'Tem que trazer só uma linha
                    StrSQL = "SELECT CD_MOEDA, VL_UNITARIO, VL_MINIMO, PR_COMISSAO, PR_DESCONTO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE CD_TABELA_PRECO = " & lCodTabelaPreco & " AND CD_MATERIAL = " & txt_Produto.Text & " AND CD_FORMA_PAGAMENTO = " & Val(txt_FrPagto.Text) & " AND CD_CARTEIRA IS NULL"
                    Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, objTabelaPreco, StrSQL)
                    StrSQL = String.Empty

                    If .RecordCount <= 0 Then ' Se não encontrar tenta buscar pela carteira
                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Tabela de Preço só da carteira."
                        Application.DoEvents()

                        .Close()

                        'Tem que trazer só uma linha
                        StrSQL = "SELECT CD_MOEDA, VL_UNITARIO, VL_MINIMO, PR_COMISSAO, PR_DESCONTO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE CD_TABELA_PRECO = " & lCodTabelaPreco & " AND CD_MATERIAL = " & txt_Produto.Text & " AND CD_FORMA_PAGAMENTO IS NULL AND CD_CARTEIRA = " & Val(txt_Carteira.Text)
                        Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, objTabelaPreco, StrSQL)
                        StrSQL = String.Empty

                        If .RecordCount <= 0 Then ' Se não encontrar busca valor do produto
                            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Tabela de Preço do Produto."
                            Application.DoEvents()

                            .Close()

                            'Tem que trazer só uma linha
                            StrSQL = "SELECT CD_MOEDA, VL_UNITARIO, VL_MINIMO, PR_COMISSAO, PR_DESCONTO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE CD_TABELA_PRECO = " & lCodTabelaPreco & " AND CD_MATERIAL = " & txt_Produto.Text & " AND CD_FORMA_PAGAMENTO IS NULL AND CD_CARTEIRA IS NULL"
                            Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, objTabelaPreco, StrSQL)
                            StrSQL = String.Empty

                            If .RecordCount <= 0 Then
                                GoTo Finaliza
                            End If

                            ' A matched row whose VL_UNITARIO is zero or negative ends the search.
                            ' No further fallback is tried and the fields are left unchanged. A
                            ' null VL_UNITARIO makes CDbl throw, and the Catch reports it.
                            If CDbl(.Fields("VL_UNITARIO").Value) <= 0 Then
                                GoTo Finaliza
                            End If

                            ' The table label and Cod_Tabela_Preco_Validar are set only once a
                            ' positive price has been found.
                            lbl_Tabela_Preco.Text = lCodTabelaPreco

                            'Seta a variável para setar de forma automática
                            Cod_Tabela_Preco_Validar = lCodTabelaPreco

                            txt_VlUnitario.Text = .Fields("VL_UNITARIO").Value
                            txt_PrDesconto_Item.Text = .Fields("PR_DESCONTO").Value

                            If IsNumeric(.Fields("CD_MOEDA").Value) = True Then
                                ' The currency step receives the emission date and the current
                                ' unit price text. It runs before the discount, so the discount
                                ' uses whatever txt_VlUnitario holds after it.
                                Get_Cotacao_Moeda_Tabela_Preco(.Fields("CD_MOEDA").Value, txt_DtEmissao.Text, txt_VlUnitario.Text)
                            End If


                            ' Discount value is unit × quantity × percent / 100; for example 10 ×
                            ' 3 × 5 / 100 = 1.5. The text boxes are converted implicitly. A zero
                            ' percent leaves the previous txt_VlDesconto_Item value in place.
                            If txt_PrDesconto_Item.Text > 0 Then
                                txt_VlDesconto_Item.Text = (txt_VlUnitario.Text * txt_NrQuantidade.Text) * (txt_PrDesconto_Item.Text / 100)
                            End If

                            ' Commission is overwritten only when the flag is on and the table's
                            ' commission is positive; otherwise txt_PrComissao keeps its current
                            ' value.
                            If X_Validar_Comissao_Tabela_Preco = True Then

                                If CDbl(.Fields("PR_COMISSAO").Value) > 0 Then
                                    txt_PrComissao.Text = .Fields("PR_COMISSAO").Value
                                End If

                            End If

                            GoTo Finaliza
                        End If

                        'Existe tabela de preço para a carteira
                        If CDbl(.Fields("VL_UNITARIO").Value) <= 0 Then
                            GoTo Finaliza
                        End If
                        lbl_Tabela_Preco.Text = lCodTabelaPreco
                        'Seta a variável para setar de forma automática
                        Cod_Tabela_Preco_Validar = lCodTabelaPreco

                        txt_VlUnitario.Text = .Fields("VL_UNITARIO").Value
                        txt_PrDesconto_Item.Text = .Fields("PR_DESCONTO").Value

                        If IsNumeric(.Fields("CD_MOEDA").Value) = True Then
                            Get_Cotacao_Moeda_Tabela_Preco(.Fields("CD_MOEDA").Value, txt_DtEmissao.Text, txt_VlUnitario.Text)
                        End If

                        If txt_PrDesconto_Item.Text > 0 Then
                            txt_VlDesconto_Item.Text = (txt_VlUnitario.Text * txt_NrQuantidade.Text) * (txt_PrDesconto_Item.Text / 100)
                        End If

                        If X_Validar_Comissao_Tabela_Preco = True Then

                            If CDbl(.Fields("PR_COMISSAO").Value) > 0 Then
                                txt_PrComissao.Text = .Fields("PR_COMISSAO").Value
                            End If

                        End If


                    Else 'Se tiver na forma de pagamento
                        ' Handles a match from the second step, payment form with a null carteira.
                        If CDbl(.Fields("VL_UNITARIO").Value) <= 0 Then
                            GoTo Finaliza
                        End If
                        lbl_Tabela_Preco.Text = lCodTabelaPreco
                        'Seta a variável para setar de forma automática
                        Cod_Tabela_Preco_Validar = lCodTabelaPreco

                        txt_VlUnitario.Text = .Fields("VL_UNITARIO").Value
                        txt_PrDesconto_Item.Text = .Fields("PR_DESCONTO").Value

                        If IsNumeric(.Fields("CD_MOEDA").Value) = True Then
                            Get_Cotacao_Moeda_Tabela_Preco(.Fields("CD_MOEDA").Value, txt_DtEmissao.Text, txt_VlUnitario.Text)
                        End If

                        If txt_PrDesconto_Item.Text > 0 Then
                            txt_VlDesconto_Item.Text = (txt_VlUnitario.Text * txt_NrQuantidade.Text) * (txt_PrDesconto_Item.Text / 100)
                        End If


                        If X_Validar_Comissao_Tabela_Preco = True Then

                            If CDbl(.Fields("PR_COMISSAO").Value) > 0 Then
                                txt_PrComissao.Text = .Fields("PR_COMISSAO").Value
                            End If

                        End If
                    End If
                Else 'Se tiver certo com a carteira
                    ' Handles a match from the first step, both payment form and carteira.
                    If CDbl(.Fields("VL_UNITARIO").Value) <= 0 Then
                        GoTo Finaliza
                    End If
                    lbl_Tabela_Preco.Text = lCodTabelaPreco
                    'Seta a variável para setar de forma automática
                    Cod_Tabela_Preco_Validar = lCodTabelaPreco

                    txt_VlUnitario.Text = .Fields("VL_UNITARIO").Value
                    txt_PrDesconto_Item.Text = .Fields("PR_DESCONTO").Value

                    If IsNumeric(.Fields("CD_MOEDA").Value) = True Then
                        Get_Cotacao_Moeda_Tabela_Preco(.Fields("CD_MOEDA").Value, txt_DtEmissao.Text, txt_VlUnitario.Text)
                    End If

                    If txt_PrDesconto_Item.Text > 0 Then
                        txt_VlDesconto_Item.Text = (txt_VlUnitario.Text * txt_NrQuantidade.Text) * (txt_PrDesconto_Item.Text / 100)
                    End If


                    If X_Validar_Comissao_Tabela_Preco = True Then

                        If CDbl(.Fields("PR_COMISSAO").Value) > 0 Then
                            txt_PrComissao.Text = .Fields("PR_COMISSAO").Value
                        End If

                    End If
                End If

' Every path, including the early GoTo exits, closes the recordset here.
Finaliza:
                .Close()
                objTabelaPreco = Nothing
            End With
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
            ' The recordset may be Nothing or already closed when the error occurs, so it is
            ' closed only when State is 1 (open).
            If objTabelaPreco IsNot Nothing AndAlso objTabelaPreco.State = 1 Then
                objTabelaPreco.Close()
            End If
            objTabelaPreco = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Atualiza de acordo com o custo medio o valor da mercadoria
    ''' </summary>
    Private Function Atualizar_Valor_Unitario_Com_Base_Custo_Medio() As Boolean
        ' Replaces each saved item's unit price with the material's average cost for the current
        ' filial, then reloads the quote. Retornar starts False and is what every guard below
        ' returns.
        Dim Retornar As Boolean = False
        Dim objBuscarValor As Recordset

        Dim sStrSQLSel As String

        Try

            frm_Principal.st_Status.Text = "Aguarde... Verificando dados do documento atual."

            Application.DoEvents()

            ' Guards, in order: the quote is saved, the grid has rows, the quote is not invoiced,
            ' the total is positive, and the user confirms.
            If IsNumeric(lbl_Cod.Text) = False Then
                Return Retornar
            End If

            If dgv_Detalhamento.RowCount <= 0 Then
                Return Retornar
            End If

            ' Status 2 is treated as invoiced, which blocks repricing.
            If ed_Status.Text = 2 Then
                MsgBox("Atenção!. O Documento Atual já se Encontra Faturado.", 64, My.Application.Info.Title)
                Return Retornar
            End If

            If ed_VlTotalNF.Text <= 0 Then
                MsgBox("Documento sem Valor.", 48, My.Application.Info.Title)
                Return Retornar
            End If

            ' 36 + 256 is vbYesNo + vbQuestion + vbDefaultButton2, so No is the default button and
            ' pressing Enter cancels.
            If MsgBox("Confirma Atualizar Valor Unitário?", 36 + 256, My.Application.Info.Title) = vbNo Then
                Return Retornar
            End If

            ' Saves the form first. If that leaves errors in the shared ErrorProvider, focus moves
            ' to the offending control and nothing is repriced.
            Gravar(0)

            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Return Retornar
            End If

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Itens da Nota Atual."

            Application.DoEvents()

            objBuscarValor = New ADODB.Recordset

            With objBuscarValor
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Reads every item row of the quote with a client-side cursor. VL_UNITARIO here is
                ' the old price, which the log below uses.
                sStrSQLSel = "SELECT CD_ID, CD_ORCAMENTO, CD_ITEM, CD_MATERIAL, VL_UNITARIO FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & lbl_Cod.Text
                Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, objBuscarValor, sStrSQLSel)
                sStrSQLSel = String.Empty

                If .RecordCount > 0 Then
                    Dim sValorUnitario As String = ""

                    Do While .EOF = False

                        ' The cost comes back as a string. Commas are replaced with dots for the
                        ' SQL literal, so "12,5" becomes 12.5.
                        sValorUnitario = Busca_CustoMedio(.Fields("CD_MATERIAL").Value, Variaveis.Codigo_Filial)

                        'Atualiza TBl_ORCAMENTOS_ITENS
                        ConexaoBd.CnBanco.Execute("UPDATE TBL_ORCAMENTOS_ITENS SET VL_UNITARIO = " & Replace(sValorUnitario, ",", ".") & " WHERE CD_ORCAMENTO = " & .Fields("CD_ORCAMENTO").Value & " AND CD_ITEM =" & .Fields("CD_ITEM").Value & " AND CD_MATERIAL = " & .Fields("CD_MATERIAL").Value)
                        ' The total is recomputed in the database after the unit price update, so
                        ' it uses the new price; for example 12.5 × 4 = 50. Swapping the two
                        ' updates would compute the total from the old price.
                        ConexaoBd.CnBanco.Execute("UPDATE TBL_ORCAMENTOS_ITENS SET VL_TOTAL = VL_UNITARIO * NR_QUANTIDADE WHERE CD_ORCAMENTO = " & .Fields("CD_ORCAMENTO").Value & " AND CD_ITEM =" & .Fields("CD_ITEM").Value & " AND CD_MATERIAL = " & .Fields("CD_MATERIAL").Value)

                        'Grava log manual
                        Gravar_Log_Manual(.Fields("CD_ID").Value, "TBL_ORCAMENTOS_ITENS", "txt_VlUnitario", sValorUnitario, .Fields("VL_UNITARIO").Value, Me)

                        ' The log above stores the new cost and the old price still held by the
                        ' recordset. This call then updates the item's record per item.
                        Atualiza_Registro_D4(lbl_Cod.Text, objBuscarValor.Fields("CD_ITEM").Value, "ORCAMENTO_ITEM", True, 1)

                        .MoveNext()
                    Loop

                    ' After the loop, one summary entry is logged on the quote header, followed by
                    ' the MD5 record keyed by txt_Codigo.
                    Gravar_Log_Manual(lbl_Cod.Text, "TBL_ORCAMENTOS", "txt_VlUnitario", "ATUALIZOU VALOR UNITARIO DE ACORDO COM VALOR DO CUSTO MEDIO - FUNCAO: " & MethodBase.GetCurrentMethod.Name, "", Me)

                    GravarMD5(String.Format("CD_ORCAMENTO = {0}", txt_Codigo.Text), "TBL_ORCAMENTOS_ITENS", "")
                End If


                .Close()
                objBuscarValor = Nothing
            End With

            ' Reloads the quote by its code so the grid and totals show the new prices. This runs
            ' even when no item rows were found.
            Variaveis.Codigo_Pesquisado = CLng(lbl_Cod.Text)

            Localizar()
            Carrega_Grid_Itens()
            Carrega_Totais_NF()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Function
End Class

' Event handlers for the quote-item form: the toolbar buttons, the product button, the item fields
' and the detail grid. The product button runs a fixed chain of lookups in which each price step
' overwrites txt_VlUnitario, so the last step that runs decides the unit price; it then refreshes
' the history grids and the stock label. The toolbar buttons do no work themselves and only send
' the keystroke mapped to each action. Each field follows the same cycle: ComFocus on entry,
' NumerosD or Numeros filtering keystrokes, SemFocus on exit and Formata_Campos on Validating.
' X_Unidade_Inteira, set when a product is chosen, later decides how quantity keystrokes are
' filtered, and many steps read header fields straight from frm_Orcamentos.
Imports ADODB
Imports Pririro
Imports System.ComponentModel
Imports Mivorio.Empresarial.Utilitarios
Imports Ninject
Imports Mivorio.Empresarial.BD
Imports nMivorio.Tools
Imports Mivorio.Empresarial.Bibliotecas

Partial Public Class frm_Orcamentos_Itens
    Inherits System.Windows.Forms.Form

#Region " Controles "

#End Region

#Region " Variaveis Locais "

#End Region

#Region " Botões "

    ''' <summary>
    ''' Handles product selection. Once Get_Produto_Autorizado accepts the product, the handler
    ''' loads taxes and then builds the unit price in this order: branch price table, header price
    ''' table, most recent currency quote, average cost, then promotion. Moving a step changes which
    ''' value ends up in txt_VlUnitario.
    ''' </summary>
    Private Sub btn_Produto_Click(sender As Object, e As EventArgs) Handles btn_Produto.Click
        Try
            Variaveis.frm_Nome = Me.Name ' para sempre pegar desta tela
            ' When X_Gravar_Item_Orcamento_Pesquisa is True, a different search form is opened,
            ' the product box is cleared, the item grid is reloaded and the handler returns before
            ' any price, tax or stock lookup.
            If X_Gravar_Item_Orcamento_Pesquisa = False Then
                Call Centra_Pesquisa(frm_PesqMateriais, "frm_Materiais") ' centraliza a pesquisa na tela
            Else
                Call Centra_Pesquisa(frm_PesqMateriais_Gravar_Itens, "frm_Materiais") ' centraliza a pesquisa na tela
                If txt_Produto.Enabled Then
                    txt_Produto.Focus()
                End If
                txt_Produto.Text = ""
                Call Carrega_Grid_Itens()
                Exit Sub ' saimos pois não tem mais nada para buscar
            End If

            ' Table labels and Cod_Tabela_Preco_Validar are cleared before the lookups, so a table
            ' shown for an earlier product is not left standing if the new product has none.
            lbl_Tabela_Preco.Text = ""
            lbl_Tabela_Preco_Nome.Text = ""
            Cod_Tabela_Preco_Validar = ""

            ' The client code, product code, product textbox and this form go to
            ' Get_Produto_Autorizado; on False the handler stops before any tax or price value is
            ' loaded.
            If Get_Produto_Autorizado(ed_Cliente.Text, txt_Produto.Text, txt_Produto, Me) = False Then
                Exit Sub
            End If

            Call Get_Impostos() ' busca os padroes de icms 
            Call Get_Aliquota_ICMS()
            Call Get_Condicao_Especial(False) ' busca os padroes de cliretor de vendas

            ' Stored for txt_NrQuantidade_KeyPress, which uses it to choose between Numeros and
            ' NumerosD for quantity keystrokes.
            X_Unidade_Inteira = Get_Unidade_Inteira(txt_Produto.Text)

            ' First price source: the result replaces the typed unit price, and
            ' lbl_Tabela_Preco.Text goes in with the product, payment form and issue date from the
            ' quote header.
            txt_VlUnitario.Text = Get_Tabela_Preco_Filial(txt_Produto.Text, _
                                                          txt_VlUnitario.Text, _
                                                          lbl_Tabela_Preco.Text, _
                                                          frm_Orcamentos.txt_FrPagto.Text, _
                                                          frm_Orcamentos.txt_DtEmissao.Text)

            Call Get_Tabela_Preco() ' buscar a tabela de precos        

            ' The header price table applies only when the header field holds a number; its result
            ' overwrites the branch price.
            If IsNumeric(frm_Orcamentos.txt_Tabela_Preco.Text) = True Then
                txt_VlUnitario.Text = Get_Tabela_Preco_Cabecalho_Lcto(txt_Produto.Text, _
                                                                      txt_VlUnitario.Text, _
                                                                      frm_Orcamentos.txt_Tabela_Preco.Text, _
                                                                      frm_Orcamentos.txt_FrPagto.Text, _
                                                                      frm_Orcamentos.txt_DtEmissao.Text, _
                                                                      frm_Orcamentos.txt_Moeda.Text, _
                                                                      frm_Orcamentos.txt_Carteira.Text, _
                                                                      frm_Orcamentos.txt_Cliente.Text)
            End If


            ' The IsNumeric guard keeps CLng from failing on an empty currency field. The code is
            ' formatted with the invariant culture so the number placed in the SQL filter has no
            ' group separators, and TOP 1 with ORDER BY DT_COTACAO DESC takes the newest quote
            ' above zero.
            If IsNumeric(frm_Orcamentos.txt_Moeda.Text) = True Then
                txt_VlUnitario_Moeda.Text = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                                                               Me.Name, _
                                                               "VL_COTACAO", _
                                                               "TBL_FINANCEIRO_MOEDAS_COTACAO", _
                                                               "VL_COTACAO > 0 AND CD_MOEDA = " & CLng(frm_Orcamentos.txt_Moeda.Text).ToString(System.Globalization.CultureInfo.InvariantCulture), _
                                                               "TOP 1 VL_COTACAO", _
                                                               " ORDER BY DT_COTACAO DESC ",
                                                               False)
            End If

            ' With X_Preco_Venda_Custo_Medio set, the average cost for the header branch replaces
            ' every table price found above.
            If X_Preco_Venda_Custo_Medio = True Then
                txt_VlUnitario.Text = Busca_CustoMedio(txt_Produto.Text, frm_Orcamentos.ed_Filial.Text)
            End If

            ' The promotion lookup gets the price built so far, both as the textbox and as its
            ' text, along with the form's promotion fields; its return is the final unit price.
            txt_VlUnitario.Text = Get_Produto_Promocao(Me, _
                                                     False,
                                                     txt_Produto.Text, _
                                                     frm_Orcamentos.txt_FrPagto.Text, _
                                                     frm_Orcamentos.txt_DtEmissao.Text, _
                                                     txt_VlUnitario, _
                                                     X_Produto_Promocao, _
                                                     Ds_Mensagem_Promocao, _
                                                     Pr_Maximo_Desconto_Promocao, _
                                                     True, _
                                                     Promocao)

            ' The current Pr_Comissao_Item goes in and is replaced by the value returned for the
            ' quote's seller.
            Pr_Comissao_Item = Get_Comissao_Vendedor_Produto_Servico(frm_Orcamentos.txt_Vendedor.Text, Pr_Comissao_Item, False)

            Call Carrega_Grid_Ultima_Venda(txt_Produto.Text)
            Call Carrega_Grid_Ultimos_Orcamentos(ed_Cliente.Text)



            ' Runs after the promotion step, so the payment-form index calculation works on the
            ' final unit price together with the typed quantity and discounts.
            Call Calcula_Venda_Indice_FrPagto(Me, _
                                              txt_VlUnitario.Text, _
                                              Pr_Indice_Forma_Pagamento, _
                                              Nr_Metodo_Calculo_Indice_Forma_Pagamento, _
                                              txt_NrQuantidade.Text, _
                                              txt_VlDesconto.Text, _
                                              txt_PrDesconto.Text)


            ' Only the first row of the first table is read. If the query returns no table or no
            ' rows, lbl_Estoque keeps its previous text.
            Dim Dados_Estoque As DataSet = New DataSet
            Dados_Estoque = Get_Estoque_Produto(txt_Produto.Text, Codigo_Filial, "")

            If Dados_Estoque.Tables.Count > 0 Then

                If Dados_Estoque.Tables(0).Rows.Count > 0 Then

                    ' The permitted stock is stock minus pending quote quantity; for example, 10
                    ' in stock with 3 on pending quotes shows 7 with seven decimal places.
                    lbl_Estoque.Text = "Estoque Disponível: " + Dados_Estoque.Tables(0).Rows(0).Item("NR_ESTOQUE").ToString() + _
                                        "   Orçamentos Pendentes: " + Dados_Estoque.Tables(0).Rows(0).Item("NR_QUANTIDADE_ORCAMENTO").ToString() + _
                                        "  Estoque Permitido: " + _
                                        Format(CDbl(Dados_Estoque.Tables(0).Rows(0).Item("NR_ESTOQUE").ToString()) - CDbl(Dados_Estoque.Tables(0).Rows(0).Item("NR_QUANTIDADE_ORCAMENTO").ToString()), "#,#######0.0000000")

                End If

            End If

            ' The wallet and payment-form checks run last, after price and stock have already been
            ' filled in, and get the product textbox itself.
            Call Get_Carteira_Autorizada_Material(txt_Produto, frm_Orcamentos.txt_Carteira.Text)

            Call Get_Forma_Pagamento_Autorizada_Material(txt_Produto, frm_Orcamentos.txt_FrPagto.Text)

        Catch ex As Exception
            ' Every handler in this file reports errors the same way: the exception message plus
            ' the name of the running handler, read through reflection, together with the form
            ' name.
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Each toolbar button wraps the key name from Busca_Descricao_Tecla in braces, the SendKeys
    ''' form for named keys, so pressing the button triggers whatever handles the mapped keystroke
    ''' rather than calling any action directly.
    ''' </summary>
    Private Sub btn_Novo_Click(sender As Object, e As EventArgs) Handles btn_Novo.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Editar_Click(sender As Object, e As EventArgs) Handles btn_Editar.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Salvar_Click(sender As Object, e As EventArgs) Handles btn_Salvar.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Leaving the form goes through the key mapped to Cd_Sair, the same path as the other toolbar
    ''' buttons.
    ''' </summary>
    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region " Campos "

    Private Sub txt_VlUnitario_GotFocus(sender As Object, e As EventArgs) Handles txt_VlUnitario.GotFocus
        Call ComFocus(txt_VlUnitario, "Valor Unitário.", 0)
    End Sub

    ''' <summary>
    ''' Keystrokes are marked as handled while txt_Produto holds no numeric code. NumerosD gets the
    ''' character code and the active control's current text, and the code it returns replaces the
    ''' typed character.
    ''' </summary>
    Private Sub txt_VlUnitario_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlUnitario.KeyPress
        If IsNumeric(txt_Produto.Text) = False Then
            e.Handled = True ' essa linha não deixa que o caractere seja digitado
        End If
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlUnitario_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_VlUnitario.KeyDown
        Try
            ' The price-table search key works only after a numeric product code has been entered;
            ' it opens the same search as btn_TabelaPreco.
            If IsNumeric(txt_Produto.Text) = False Then
                Exit Sub
            End If
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_TabelaPreco_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlUnitario_LostFocus(sender As Object, e As EventArgs) Handles txt_VlUnitario.LostFocus
        Call SemFocus(txt_VlUnitario, 1)
    End Sub

    Private Sub txt_VlUnitario_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_VlUnitario.Validating
        Try
            If txt_VlUnitario.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' A typed unit price resets both discount fields to zero before the fields are
            ' formatted and the minimum sale price is checked.
            txt_PrDesconto.Text = 0
            txt_VlDesconto.Text = 0

            Call Formata_Campos()

            Call Get_Valor_Minimo_Venda(True)

            ' The labels are cleared after the minimum-price check because the value now comes
            ' from typing and no longer from a price table.
            lbl_Tabela_Preco.Text = ""
            lbl_Tabela_Preco_Nome.Text = ""

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_NrQuantidade_GotFocus(sender As Object, e As EventArgs) Handles txt_NrQuantidade.GotFocus
        Call ComFocus(txt_NrQuantidade, "Informa a Quantidade.", 0)
    End Sub

    Private Sub txt_NrQuantidade_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_NrQuantidade.KeyDown

    End Sub

    Private Sub txt_NrQuantidade_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrQuantidade.KeyPress
        If IsNumeric(txt_Produto.Text) = False Then
            e.Handled = True ' essa linha não deixa que o caractere seja digitado
        End If
        ' Uses the flag set when the product was chosen: NumerosD when the unit is not whole,
        ' Numeros, which gets no field text, when it is.
        If X_Unidade_Inteira = False Then
            e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
        Else
            e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
        End If
    End Sub

    Private Sub txt_NrQuantidade_LostFocus(sender As Object, e As EventArgs) Handles txt_NrQuantidade.LostFocus
        Call SemFocus(txt_NrQuantidade, 1)
    End Sub

    Private Sub txt_NrQuantidade_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_NrQuantidade.Validating
        Try
            If txt_NrQuantidade.Text = txt_DescCampo Then
                Exit Sub
            End If
            ' The quantity error is cleared only for a quantity above zero; zero or a negative
            ' value leaves any earlier error in place. A non-numeric text makes CDbl throw, which
            ' lands in the Catch.
            If CDbl(txt_NrQuantidade.Text) > 0 Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_NrQuantidade, "")
            End If
            ' With a positive weight index, the typed quantity is multiplied by it; for example, 4
            ' with an index of 2.5 becomes 10.
            If CDbl(Nr_Indice_Calculo_Peso_Produto) > 0 Then
                txt_NrQuantidade.Text = CDbl(txt_NrQuantidade.Text) * CDbl(Nr_Indice_Calculo_Peso_Produto)
            End If
            ' The quantity discount gets the product, quantity and unit price, together with both
            ' discount textboxes.
            If X_Utiliza_Desconto_Quantidade = True Then
                Call Get_Desconto_Quantidade(txt_Produto.Text, txt_NrQuantidade.Text, txt_VlUnitario.Text, txt_VlDesconto, txt_PrDesconto)
            End If

            ' Formata_Campos runs before the percentage is reapplied, so the discount is computed
            ' from ed_VlTotal as it stands after this call.
            Call Formata_Campos()

            ' A percentage above zero is turned back into a value against the total; for example,
            ' a total of 200 at 5 percent gives a discount of 10. A zero total, or no percentage,
            ' resets both fields to zero.
            If CDbl(txt_PrDesconto.Text) > 0 Then
                If CDbl(ed_VlTotal.Text) > 0 Then
                    txt_VlDesconto.Text = CDbl(ed_VlTotal.Text) * (CDbl(txt_PrDesconto.Text) / 100)
                Else
                    txt_VlDesconto.Text = 0
                    txt_PrDesconto.Text = 0
                End If
            Else
                txt_VlDesconto.Text = 0
                txt_PrDesconto.Text = 0
            End If

            ' The second Formata_Campos formats the discount value just written.
            Call Formata_Campos()

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlTotal_GotFocus(sender As Object, e As EventArgs) Handles ed_VlTotal.GotFocus
        Try
            Call ComFocus(ed_VlTotal, "Valor Total do Produtos.", 0)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The total, IPI and ICMS fields filter keystrokes the same way as the unit price, but without
    ''' the product-code check.
    ''' </summary>
    Private Sub txt_VlTotal_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ed_VlTotal.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlTotal_LostFocus(sender As Object, e As EventArgs) Handles ed_VlTotal.LostFocus
        Try
            Call SemFocus(ed_VlTotal, 1)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlTotal_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ed_VlTotal.Validating
        Try
            If ed_VlTotal.Text = txt_DescCampo Then
                Exit Sub
            End If
            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_AliquotaIPI_GotFocus(sender As Object, e As EventArgs) Handles txt_AliquotaIPI.GotFocus
        Try
            Call ComFocus(txt_AliquotaIPI, "Aliquota de IPI.", 0)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_AliquotaIPI_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_AliquotaIPI.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_AliquotaIPI_LostFocus(sender As Object, e As EventArgs) Handles txt_AliquotaIPI.LostFocus
        Try
            Call SemFocus(txt_AliquotaIPI, 1)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_AliquotaIPI_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_AliquotaIPI.Validating
        Try
            If txt_AliquotaIPI.Text = txt_DescCampo Then
                Exit Sub
            End If
            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_AliquotaICMS_GotFocus(sender As Object, e As EventArgs) Handles txt_AliquotaICMS.GotFocus
        Call ComFocus(txt_AliquotaICMS, "Aliquota de ICMS.", 0)
    End Sub

    Private Sub txt_AliquotaICMS_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_AliquotaICMS.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_AliquotaICMS_LostFocus(sender As Object, e As EventArgs) Handles txt_AliquotaICMS.LostFocus
        Call SemFocus(txt_AliquotaICMS, 1)
    End Sub

    Private Sub txt_AliquotaICMS_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_AliquotaICMS.Validating
        Try
            If txt_AliquotaICMS.Text = txt_DescCampo Then
                Exit Sub
            End If
            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The tab caption picks what a single click reloads, so the strings must match the tab text
    ''' exactly; any other tab does nothing.
    ''' </summary>
    Private Sub dgv_Detalhamento_Click(sender As Object, e As EventArgs) Handles dgv_Detalhamento.Click
        Try
            If dgv_Detalhamento.RowCount <= 0 Then
                Exit Sub
            End If

            Select Case tab_Principal.SelectedTab.Text
                Case "Últimas NF"
                    Call Carrega_Grid_Ultima_Venda(dgv_Detalhamento.CurrentRow.Cells("CD_MATERIAL").Value)
                Case "Ordens de Compra"
                    Call Carrega_Grid_Ordem_Compra(dgv_Detalhamento.CurrentRow.Cells("CD_MATERIAL").Value)
                Case Else
            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' iTopRow is saved before the item is located and its values are loaded, and it is restored
    ''' afterwards, so the user's scroll position survives reloading the item.
    ''' </summary>
    Private Sub dgv_Detalhamento_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Detalhamento.DoubleClick
        Try
            With dgv_Detalhamento
                iTopRow = .FirstDisplayedScrollingRowIndex
                If dgv_Detalhamento.RowCount <= 0 Then
                    Exit Sub
                End If

                ' The CD_ITEM of the clicked row fills both the searched code and the searched
                ' item code, and Linha_Atual keeps the row index for reselecting it afterwards.
                Codigo_Pesquisado = dgv_Detalhamento.CurrentRow.Cells("CD_ITEM").Value
                Codigo_Item_Pesquisado = dgv_Detalhamento.CurrentRow.Cells("CD_ITEM").Value
                Linha_Atual = dgv_Detalhamento.CurrentRow.Index
                Call Localizar()

                Call Carrega_Valores_Item(Codigo_Item_Pesquisado)

                .FirstDisplayedScrollingRowIndex = iTopRow

                ' Reselects the first cell of the row that was double-clicked.
                dgv_Detalhamento.Rows(Linha_Atual).Cells(0).Selected = True

                ' Set only after the item's values have loaded, so an exception in Localizar or
                ' Carrega_Valores_Item leaves it unchanged.
                X_Tipo_Alteracao = True

            End With
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Motivo_VlUnitario_GotFocus(sender As Object, e As EventArgs) Handles txt_Motivo_VlUnitario.GotFocus
        Call ComFocus(txt_Motivo_VlUnitario, _
                      "Motivo Valor Unitário Abaixo Valor Mínimo Permitido", 0)
    End Sub

    Private Sub txt_Motivo_VlUnitario_LostFocus(sender As Object, e As EventArgs) Handles txt_Motivo_VlUnitario.LostFocus
        Call SemFocus(txt_Motivo_VlUnitario, 1)
    End Sub

    ''' <summary>
    ''' Only sets or clears the error provider message; e.Cancel is never set, so focus can leave a
    ''' blank reason. Text equal to txt_DescCampo is not checked at all.
    ''' </summary>
    Private Sub txt_Motivo_VlUnitario_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Motivo_VlUnitario.Validating
        If txt_Motivo_VlUnitario.Text <> txt_DescCampo Then
            If Trim(txt_Motivo_VlUnitario.Text) = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, _
                                   "Motivo Valor Unitário é Obrigatório.")
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, _
                                   "")
            End If
        End If
    End Sub

    Private Sub txt_Lote_GotFocus(sender As Object, e As EventArgs) Handles txt_Lote.GotFocus
        Call ComFocus(txt_Lote, "Código do Lote.", 0)
    End Sub

    Private Sub txt_Lote_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Lote.KeyDown
        Try
            ' Unlike the unit price field, the lot search key works without checking the product
            ' code.
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Lote_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Lote_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Lote.KeyPress
        ' Lot codes go through Numeros, which gets only the character and not the field's text.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Lote_LostFocus(sender As Object, e As EventArgs) Handles txt_Lote.LostFocus
        Call SemFocus(txt_Lote, 1)
    End Sub

#End Region

End Class

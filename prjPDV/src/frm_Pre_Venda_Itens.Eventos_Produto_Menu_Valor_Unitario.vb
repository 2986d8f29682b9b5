' Looks up the product typed on a pre-sale item form, derives its unit price, and handles the
' toolbar buttons and the unit-price box. On leaving the product box, a numeric code is searched
' in SEL_MATERIAIS by material code, barcode or identification, limited to active non-service
' items valid for the current branch. The match fills the name, unit and photo, then passes the
' price through a fixed chain of calls. Other text opens the product search and runs the same
' chain without that query. The chain shares the form fields lbl_Tabela_Preco,
' Cod_Tabela_Preco_Validar and X_Unidade_Inteira with Formata_Campos and the item-loading code.
Imports ADODB

Imports System.IO

Partial Public Class frm_Pre_Venda_Itens
    Inherits System.Windows.Forms.Form

#Region "Declaração de Variáveis"

#End Region

    ''' <summary>
    ''' e.Cancel is set only when no product matches, so every other exit, including errors, lets
    ''' focus leave the box with whatever values the form already holds.
    ''' </summary>
    Private Sub txt_Produto_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Produto.Validating
        Try


            ' An empty code shows the error and clears the name and photo but does not cancel, so
            ' the user can still move on.
            If txt_Produto.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Código do Produto é Obrigatório.")
                pic_Produto.Image = Nothing
                lbl_Produto.Text = ""
                Exit Sub
            ElseIf txt_Produto.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' Cleared before any lookup so a price table from the previously loaded item is not
            ' carried into the new one.
            lbl_Tabela_Preco.Text = ""
            Cod_Tabela_Preco_Validar = ""

            If IsNumeric(txt_Produto.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Produto."
                Application.DoEvents()

                Dim rs As New Recordset

                With rs
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' The same text is compared as a number with CD_MATERIAL and as a string with
                    ' barcode and identification. CD_FILIAL_MATERIAL is a semicolon list, or NULL
                    ' for every branch. For example, with branch 3 the list "1;3;5" matches
                    ' '%;3;%', "3;5" matches '3;%', "1;3" matches '%;3', and "3" matches the
                    ' equality test.
                    Dim SQL As String = "SELECT " &
                                            "CD_MATERIAL, " &
                                            "IM_FOTO, " &
                                            "DS_MATERIAL, " &
                                            "X_LEMBRETE_VENDA_OBS, " &
                                            "DS_OBS, " &
                                            "DS_ABREVIATURA, " &
                                            "VL_VENDA, " &
                                            "VL_VENDA_DOIS " &
                                        "FROM " &
                                            "DBO.SEL_MATERIAIS " &
                                        "WHERE (X_SERVICO = 0) AND (CD_MATERIAL = " & txt_Produto.Text & " OR CD_CODBARRA = '" & txt_Produto.Text & "' OR CD_IDENTIFICACAO = '" & txt_Produto.Text & "') AND (X_ATIVO = 1) AND (CD_FILIAL_MATERIAL IS NULL OR CD_FILIAL_MATERIAL = '" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & ";%' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '" & Codigo_Filial & ";%')"

                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name,
                                    rs, SQL)

                    SQL = String.Empty

                    ' The second attempt runs only when the option is on and the first found
                    ' nothing. The text from Get_Materiais_Codigo_Identificacao goes inside the OR
                    ' group before its closing parenthesis, so for valid SQL it must be empty or
                    ' begin with a connective such as OR. State 1 is an open recordset, which must
                    ' be closed before reopening.
                    If X_Pesquisa_Cod_Identificacao_Vinculado AndAlso .RecordCount = 0 Then
                        If .State = 1 Then .Close()

                        SQL = "SELECT " &
                                            "CD_MATERIAL, " &
                                            "IM_FOTO, " &
                                            "DS_MATERIAL, " &
                                            "X_LEMBRETE_VENDA_OBS, " &
                                            "DS_OBS, " &
                                            "DS_ABREVIATURA, " &
                                            "VL_VENDA, " &
                                            "VL_VENDA_DOIS " &
                                            "FROM " &
                                        "DBO.SEL_MATERIAIS " &
                                        "WHERE (X_SERVICO = 0) AND (CD_MATERIAL = " & txt_Produto.Text & " OR CD_CODBARRA = '" & txt_Produto.Text & "' OR CD_IDENTIFICACAO = '" & txt_Produto.Text & "'" & Get_Materiais_Codigo_Identificacao(txt_Produto.Text, False, "") & ") AND (X_ATIVO = 1) AND (CD_FILIAL_MATERIAL IS NULL OR CD_FILIAL_MATERIAL = '" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & ";%' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '" & Codigo_Filial & ";%')"

                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rs, SQL)
                        SQL = String.Empty
                    End If

                    ' Cancelling here keeps focus in the product box until a valid code is
                    ' entered.
                    If .RecordCount = 0 Then 'Se não Há Cadastro
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Nenhum Produto com este Código.")
                        e.Cancel = True
                    Else

                        ' The recordset is closed before each early exit in this branch, because
                        ' these exits skip the Close at the end of the With block.
                        If Not Get_Produto_Autorizado(ed_Fornecedor.Text, txt_Produto.Text, txt_Produto, Me) Then
                            rs.Close()
                            rs = Nothing
                            Exit Sub
                        End If

                        ' The reminder appears only when the flag is set and an observation
                        ' exists.
                        If .Fields("X_LEMBRETE_VENDA_OBS").Value = True AndAlso IsDBNull(.Fields("DS_OBS").Value) = False Then
                            MsgBox(.Fields("DS_OBS").Value, MsgBoxStyle.Information, My.Application.Info.Title)
                        End If

                        ' Discounts start at zero so the pricing steps below, which receive these
                        ' texts, do not build on a previous item's discount.
                        txt_VlDesconto.Text = "0,00"
                        txt_PrDesconto.Text = "0,00"

                        ' The check uses the client on the main pre-sale form. On failure the code
                        ' and name are cleared without cancelling, so focus still moves on.
                        If Get_Entidade_Especifica(.Fields("CD_MATERIAL").Value, frm_Pre_Venda.txt_Cliente.Text) = False Then 'Se Não está Cadastrado
                            txt_Produto.Text = ""
                            lbl_Produto.Text = ""
                            rs.Close()
                            rs = Nothing
                            Exit Sub
                        End If

                        lbl_Produto.Text = .Fields("DS_MATERIAL").Value
                        lbl_Unidade.Text = .Fields("DS_ABREVIATURA").Value ' DESCRICAO DA UNIDADE DO MATERIAL

                        ' Picks the starting price: VL_VENDA_DOIS when Get_Valor_Venda_Carteira(6)
                        ' returns 2, otherwise VL_VENDA.
                        If Get_Valor_Venda_Carteira(6) = 2 Then
                            txt_VlUnitario.Text = .Fields("VL_VENDA_DOIS").Value  ' preco venda do preco DOIS 
                        Else
                            txt_VlUnitario.Text = .Fields("VL_VENDA").Value  ' preco venda 
                        End If

                        ' A barcode or identification entry is replaced by the material code here,
                        ' so every call below receives CD_MATERIAL. X_Unidade_Inteira then decides
                        ' whether Formata_Campos rounds the quantity to whole units.
                        txt_Produto.Text = .Fields("CD_MATERIAL").Value
                        X_Unidade_Inteira = Get_Unidade_Inteira(txt_Produto.Text)

                        ' Each step takes the current unit price text and its result replaces it,
                        ' so order matters. The steps run in this order: branch table, header
                        ' table (only when the pre-sale has a numeric table code), special
                        ' condition, average cost, then promotion. For example, base 10.00 becomes
                        ' 9.50 from a table, but with X_Preco_Venda_Custo_Medio set the average
                        ' cost replaces it, and the promotion then starts from that cost.
                        txt_VlUnitario.Text = Get_Tabela_Preco_Filial(txt_Produto.Text, txt_VlUnitario.Text, lbl_Tabela_Preco.Text, "", frm_Pre_Venda.txt_DtEmissao.Text)

                        Get_Tabela_Preco()

                        If IsNumeric(frm_Pre_Venda.txt_Tabela_Preco.Text) Then '24/01/2018

                            txt_VlUnitario.Text = Get_Tabela_Preco_Cabecalho_Lcto(txt_Produto.Text, txt_VlUnitario.Text, frm_Pre_Venda.txt_Tabela_Preco.Text, frm_Pre_Venda.txt_FrPagto.Text, frm_Pre_Venda.txt_DtEmissao.Text, "", "", "")

                        End If

                        Get_Condicao_Especial(Me.Name, txt_Produto.Text, ed_Fornecedor.Text, frm_Pre_Venda.txt_FrPagto.Text,
                                    txt_NrQuantidade.Text, txt_VlUnitario.Text, txt_PrDesconto.Text, txt_VlDesconto.Text, st_Status)


                        ' Formata_Campos zeroes non-numeric boxes and recomputes ed_VlTotal as
                        ' quantity × price. It runs again after the promotion step so the total
                        ' reflects the final price.
                        Formata_Campos()

                        If X_Preco_Venda_Custo_Medio = True Then txt_VlUnitario.Text = Busca_CustoMedio(txt_Produto.Text, Codigo_Filial)
                        txt_VlUnitario.Text = Get_Produto_Promocao(Me, False, txt_Produto.Text, frm_Pre_Venda.txt_FrPagto.Text, frm_Pre_Venda.txt_DtEmissao.Text, txt_VlUnitario, X_Produto_Promocao, Ds_Mensagem_Promocao, Pr_Maximo_Desconto_Promocao, True, Promocao)

                        ' An empty message clears the error icon once a product has been accepted.
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "")
                        Formata_Campos()
                        Get_Carteira_Autorizada_Material(txt_Produto, frm_Pre_Venda.txt_Carteira.Text)
                        Get_Forma_Pagamento_Autorizada_Material(txt_Produto, frm_Pre_Venda.txt_FrPagto.Text)

                        ' EXIBIÇÃO DE FOTO NO PRODUTO 

                        If Not IsDBNull(.Fields("IM_FOTO").Value) Then
                            ' The stream stays open because Image.FromStream needs it readable for
                            ' as long as the image is used.
                            Dim byData() As Byte = .Fields("IM_FOTO").Value()
                            Dim ms As New MemoryStream(byData)
                            pic_Produto.Image = Image.FromStream(ms)
                        Else
                            pic_Produto.Image = Nothing
                        End If

                    End If
                    ' Reached whether or not a product matched, so the recordset is closed on both
                    ' outcomes of the count check.
                    .Close()
                End With
                rs = Nothing
            Else
                ' After the search, the box is checked again and must now hold a numeric code.
                ' This path skips the database query, so it sets no name, unit, photo or base
                ' price, does not reset the discounts and does not run the client check. The price
                ' chain starts from whatever txt_VlUnitario already holds.
                If txt_Produto.Text <> "" Then
                    frm_Nome = Me.Name
                    Centra_Pesquisa(frm_PesqMateriais, "frm_Materiais")

                    If Not IsNumeric(txt_Produto.Text) Then
                        txt_Produto.Text = ""
                        lbl_Produto.Text = ""
                        pic_Produto.Image = Nothing
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Código do Produto é Obrigatório.")
                        Exit Sub
                    End If

                    If Not Get_Produto_Autorizado(ed_Fornecedor.Text, txt_Produto.Text, txt_Produto, Me) Then Exit Sub
                    X_Unidade_Inteira = Get_Unidade_Inteira(txt_Produto.Text)

                    txt_VlUnitario.Text = Get_Tabela_Preco_Filial(txt_Produto.Text, txt_VlUnitario.Text, lbl_Tabela_Preco.Text, "", frm_Pre_Venda.txt_DtEmissao.Text)

                    Get_Tabela_Preco()

                    If IsNumeric(frm_Pre_Venda.txt_Tabela_Preco.Text) Then '24/01/2018
                        txt_VlUnitario.Text = Get_Tabela_Preco_Cabecalho_Lcto(txt_Produto.Text, txt_VlUnitario.Text, frm_Pre_Venda.txt_Tabela_Preco.Text, frm_Pre_Venda.txt_FrPagto.Text, frm_Pre_Venda.txt_DtEmissao.Text, "", "", "")

                    End If

                    Get_Condicao_Especial(Me.Name, txt_Produto.Text, ed_Fornecedor.Text, frm_Pre_Venda.txt_FrPagto.Text,
                   txt_NrQuantidade.Text, txt_VlUnitario.Text, txt_PrDesconto.Text, txt_VlDesconto.Text, st_Status)

                    Formata_Campos()


                    If X_Preco_Venda_Custo_Medio = True Then txt_VlUnitario.Text = Busca_CustoMedio(txt_Produto.Text, Codigo_Filial)
                    txt_VlUnitario.Text = Get_Produto_Promocao(Me, False, txt_Produto.Text, frm_Pre_Venda.txt_FrPagto.Text, frm_Pre_Venda.txt_DtEmissao.Text, txt_VlUnitario, X_Produto_Promocao, Ds_Mensagem_Promocao, Pr_Maximo_Desconto_Promocao, True, Promocao)

                    Get_Carteira_Autorizada_Material(txt_Produto, frm_Pre_Venda.txt_Carteira.Text)
                    Get_Forma_Pagamento_Autorizada_Material(txt_Produto, frm_Pre_Venda.txt_FrPagto.Text)
                Else
                    lbl_Produto.Text = ""
                    pic_Produto.Image = Nothing
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Código do Produto é Obrigatório.")
                End If
            End If
        Catch ex As Exception
            ' Errors are reported but not cancelled, so focus leaves the box with a partly updated
            ' price.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same price chain as the validation handler after the search form closes, but
    ''' without checking that the box holds a numeric code.
    ''' </summary>
    Private Sub btn_Produto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Produto.Click
        Try
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqMateriais, "frm_Materiais")
            lbl_Tabela_Preco.Text = ""
            Cod_Tabela_Preco_Validar = ""

            If Not Get_Produto_Autorizado(ed_Fornecedor.Text, txt_Produto.Text, txt_Produto, Me) Then Exit Sub
            X_Unidade_Inteira = Get_Unidade_Inteira(txt_Produto.Text)

            txt_VlUnitario.Text = Get_Tabela_Preco_Filial(txt_Produto.Text, txt_VlUnitario.Text, lbl_Tabela_Preco.Text, "", frm_Pre_Venda.txt_DtEmissao.Text)

            Get_Tabela_Preco()

            If IsNumeric(frm_Pre_Venda.txt_Tabela_Preco.Text) Then '24/01/2018
                txt_VlUnitario.Text = Get_Tabela_Preco_Cabecalho_Lcto(txt_Produto.Text, txt_VlUnitario.Text, frm_Pre_Venda.txt_Tabela_Preco.Text, frm_Pre_Venda.txt_FrPagto.Text, frm_Pre_Venda.txt_DtEmissao.Text, "", "", "")

            End If

            If X_Preco_Venda_Custo_Medio = True Then txt_VlUnitario.Text = Busca_CustoMedio(txt_Produto.Text, Codigo_Filial)
            txt_VlUnitario.Text = Get_Produto_Promocao(Me, False, txt_Produto.Text, frm_Pre_Venda.txt_FrPagto.Text, frm_Pre_Venda.txt_DtEmissao.Text, txt_VlUnitario, X_Produto_Promocao, Ds_Mensagem_Promocao, Pr_Maximo_Desconto_Promocao, True, Promocao)

            Get_Carteira_Autorizada_Material(txt_Produto, frm_Pre_Venda.txt_Carteira.Text)
            Get_Forma_Pagamento_Autorizada_Material(txt_Produto, frm_Pre_Venda.txt_FrPagto.Text)

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

#Region "Botoes da Barra"

    ''' <summary>
    ''' Each toolbar button sends the key returned by Busca_Descricao_Tecla, wrapped in braces as
    ''' SendKeys expects for named keys. The form's keyboard handling then does the actual work, so
    ''' buttons and shortcuts share one path.
    ''' </summary>
    Private Sub btn_Novo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Novo.Click
        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub btn_Editar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Editar.Click
        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub btn_Salvar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Salvar.Click
        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub btn_Ajuda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ajuda.Click
        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub btn_Informacao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Informacao.Click
        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

#End Region

    Private Sub txt_VlUnitario_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_VlUnitario.GotFocus
        ComFocus(txt_VlUnitario, "Valor Unitário.", 0)
    End Sub

    ''' <summary>
    ''' Handled blocks the key when no numeric product is set. KeyChar is still rewritten by
    ''' NumerosD, which receives the character code and the active control's current text.
    ''' </summary>
    Private Sub txt_VlUnitario_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlUnitario.KeyPress

        If Not IsNumeric(txt_Produto.Text) Then e.Handled = True

        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))

    End Sub

    ''' <summary>
    ''' The search key opens the price-table search only once a numeric product code is present.
    ''' </summary>
    Private Sub txt_VlUnitario_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_VlUnitario.KeyDown
        Try
            If Not IsNumeric(txt_Produto.Text) Then Exit Sub

            If e.KeyCode = Cd_Campo_Pesq Then btn_TabelaPreco_Click(sender, e)
        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub txt_VlUnitario_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_VlUnitario.LostFocus
        SemFocus(txt_VlUnitario, 1)
    End Sub

    ''' <summary>
    ''' A hand-typed price resets discounts and surcharges because they were derived from the old
    ''' price. The table label is cleared because the price no longer comes from a table.
    ''' Formata_Campos recomputes the line total before Get_Valor_Minimo_Venda runs.
    ''' </summary>
    Private Sub txt_VlUnitario_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_VlUnitario.Validating
        Try

            If txt_VlUnitario.Text = txt_DescCampo Then Exit Sub

            txt_PrDesconto.Text = 0
            txt_VlDesconto.Text = 0
            txt_PrAcrescimo.Text = 0
            txt_VlAcrescimo.Text = 0

            Formata_Campos()
            Get_Valor_Minimo_Venda()
            lbl_Tabela_Preco.Text = ""

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

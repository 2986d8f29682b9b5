' Cancels an edit, cancels an item and saves an item on the pre-sale item screen, writing to
' TBL_PDV_PRE_VENDA_ITENS and the pre-sale header. Cancelar and Excluir branch on whether lbl_ID
' holds a number, which marks an item already stored. Excluir flags the row as cancelled with an
' UPDATE rather than deleting it, then reloads totals. Gravar collects field errors through
' Provider_Erro, opens frm_Autoriza_Credito when a discount or credit limit is exceeded and reads
' the shared X_Autorizou_Credito flag afterwards, checks stock and minimum price, then writes
' through the form-level ADODB recordset TbPre_VendaItens. After writing it reloads the item,
' resets and may recompute the header discount, and calls GravarMD5 on the header and the items.
Imports ADODB
Imports prj_PDV.Procedures
Imports prj_PDV.Funcoes
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Impressao
Imports Mivorio.Data

Partial Public Class frm_Pre_Venda_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Discards unsaved changes on the screen, with two different outcomes depending on whether the
    ''' item is already stored.
    ''' </summary>
    Private Sub Cancelar()
        Try
            'Cancelar
            If IsNumeric(lbl_ID.Text) Then
                ' A stored item is reloaded by its item number, so the values the user edited are
                ' replaced with the ones in the database.
                Codigo_Pesquisado = Me.ed_Item.Text
                Localizar()
            Else
                ' For an item that was never saved, nothing is reloaded; Type_Cast and
                ' Controla_Botoes(1) are run on the form instead.
                Type_Cast(Me)
                Controla_Botoes(1)
            End If
        Catch ex As Exception
            ' Every method in this file reports errors the same way: the message plus the current
            ' method name, passed to Trata_Erros with the form name.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Cancels the current item: a stored item is marked as cancelled, while an unsaved one is only
    ''' dropped after the user confirms.
    ''' </summary>
    Private Sub Excluir()
        Try
            ' Returns at once when the delete button is disabled, so a call from anywhere else
            ' follows the same state as the button.
            If Not btn_Excluir.Enabled Then Exit Sub
            st_Status.Text = "Aguarde... Excluíndo Dados."
            ' DoEvents lets the status text repaint before the confirmation dialog and the
            ' database work.
            Application.DoEvents()
            If IsNumeric(lbl_ID.Text) Then
                ' DefaultButton2 makes No the default, so pressing Enter does not confirm the
                ' cancellation.
                If MsgBox("Confirma Cancelamento do Item : " & Me.lbl_Produto.Text & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
                    Exit Sub
                End If
                Loading_Inicia()
                'Marca Registro como Cancelado
                CnBanco.Execute("UPDATE DBO.TBL_PDV_PRE_VENDA_ITENS SET X_CANCELADO = 1 WHERE (CD_PRE_VENDA = " & CLng(Me.ed_Pedido.Text) & ") AND (CD_ITEM = " & CLng(ed_Item.Text) & ")")
                ' The current line counter is stepped back by one before Atualiza_Item runs,
                ' because the cancelled row is flagged rather than removed.
                Me.Linha_Atual = Me.Linha_Atual - 1
                Atualiza_Item()
            Else
                If MsgBox("Cancelar Cadastro?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If
            ' Both branches end here: the totals are reloaded, Novo(2) is called and focus returns
            ' to the product box when that box is enabled.
            Carrega_Totais_Itens()
            Novo(2)
            If txt_Produto.Enabled Then txt_Produto.Focus()
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the item and saves it, then refreshes the pre-sale. Field checks only mark
    ''' controls through Provider_Erro, and nothing stops until the single Verifica_ErrorProvider
    ''' check further down; dialogs about discount, credit, stock and minimum price can end the
    ''' method earlier.
    ''' </summary>
    Private Sub Gravar(ByVal Comando As Byte)
        Try
            Dim Telasub As String
            Dim Vl_Total_Itens_Pre_Venda As String
            Dim X_Valor_Minimo_Venda As Boolean

            ' The save button's enabled state gates the whole method, the same way btn_Excluir
            ' gates Excluir.
            If Not btn_Salvar.Enabled Then Exit Sub

            '''''''''''''''''''''''PROVIDER ERROR'''''''''''''''''''''''
            SendKeys.Send("{TAB}")

            Formata_Campos()
            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()

            If Not IsNumeric(txt_Produto.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Produto, "Código do Produto é Obrigatório.")
            End If

            ' The comparison converts the text implicitly, so text that is not a number raises an
            ' exception, which the Catch reports through Trata_Erros.
            If Me.txt_VlUnitario.Text <= 0 Then
                Provider_Erro(frm_Principal.ErrorProvider, Me.txt_VlUnitario, "O Valor Unitário deve ser Maior que Zero.")
            End If

            If Me.txt_NrQuantidade.Text <= 0 Then
                Provider_Erro(frm_Principal.ErrorProvider, Me.txt_NrQuantidade, "A Quantidade deve ser Maior que Zero.")
            End If

            If CDbl(Me.txt_VlDesconto.Text) > CDbl(Me.ed_VlTotal.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, Me.txt_VlDesconto, "Valor do Desconto não pode ser Maior que o Valor Total.")
            End If

            ' The check rejects 100 itself as well as anything above it, so 100% cannot be saved.
            If Me.txt_PrDesconto.Text >= 100 Then
                Provider_Erro(frm_Principal.ErrorProvider, Me.txt_PrDesconto, "Percentual de Desconto não pode ser Maior que 100%.")
            End If

            If CDbl(Me.txt_VlAcrescimo.Text) > CDbl(Me.ed_VlTotal.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, Me.txt_VlAcrescimo, "Valor do Acréscimo não pode ser Maior que o Valor Total.")
            End If

            If Me.txt_PrAcrescimo.Text >= 100 Then
                Provider_Erro(frm_Principal.ErrorProvider, Me.txt_PrAcrescimo, "Percentual de Acréscimo não pode ser Maior que 100%.")
            End If

            ' When the emission date on frm_Pre_Venda is not a valid date, this check is skipped;
            ' otherwise Verifica_Dias_Alterar_Dados returning False stops the save with no further
            ' message here.
            If Not IsDate(frm_Pre_Venda.txt_DtEmissao.Text) Then
            ElseIf Not Verifica_Dias_Alterar_Dados(Me, frm_Pre_Venda.txt_DtEmissao.Text) Then
                Exit Sub
            End If

            ' A user limit of zero means no per-user check. Example: with a limit of 5 and a
            ' discount of 8%, the user is asked whether to request authorization.
            If Me.Pr_Maximo_Desconto_Usuario > 0 Then
                If CDbl(Me.txt_PrDesconto.Text) > CDbl(Me.Pr_Maximo_Desconto_Usuario) Then

                    If MsgBox("DESCONTO SUPERIOR AO PERMITIDO PARA O USUÁRIO ATUAL!" & vbNewLine & vbNewLine &
                    "DESEJA AUTORIZAR CRÉDITO/VENDA?",
                    MsgBoxStyle.YesNo + MsgBoxStyle.Question,
                    My.Application.Info.Title) = MsgBoxResult.Yes Then
                        ' The _Desconto_Maximo suffix makes frm_Chamou differ from the plain form
                        ' name set for the payment-method and credit-limit requests below.
                        Telasub = Me.Name & "_Desconto_Maximo"
                        frm_Chamou = Telasub
                        Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

                        ' X_Autorizou_Credito is read right after the authorization form is shown,
                        ' so this depends on that call returning only once the form has closed.
                        If Not X_Autorizou_Credito Then
                            Provider_Erro(frm_Principal.ErrorProvider, Me.txt_PrDesconto, "Percentual de Desconto Superior ao Permitido para o Usuário Atual.")
                        Else
                            ' After authorization, the error on the discount box is set to an
                            ' empty message instead of the error text.
                            Provider_Erro(frm_Principal.ErrorProvider, Me.txt_PrDesconto, "")
                        End If
                    Else
                        Provider_Erro(frm_Principal.ErrorProvider, Me.txt_PrDesconto, "Percentual de Desconto Superior ao Permitido para o Usuário Atual.")
                    End If
                End If
            End If


            Dim Pr_Maximo_Desconto As String
            ' The payment method's maximum discount is looked up only when a numeric payment code
            ' is set; a missing or non-numeric result becomes 0, which turns the check below off.
            If IsNumeric(frm_Pre_Venda.txt_FrPagto.Text) Then
                Pr_Maximo_Desconto = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "",
                      "PR_MAXIMO_DESCONTO",
                      "TBL_FINANCEIRO_FORMAS_PAGAMENTO",
                      "CD_FORMA_PAGAMENTO = " & CLng(frm_Pre_Venda.txt_FrPagto.Text), "", "", False)
            Else
                Pr_Maximo_Desconto = ""
            End If
            If Not IsNumeric(Pr_Maximo_Desconto) Then
                Pr_Maximo_Desconto = 0
            End If

            If Pr_Maximo_Desconto > 0 Then

                ' Example: with a payment limit of 10 and a discount of 12%, the limit is
                ' exceeded. If authorization was already granted by the user-limit step above, no
                ' further prompt appears.
                If CDbl(Me.txt_PrDesconto.Text) > CDbl(Pr_Maximo_Desconto) Then
                    If Not X_Autorizou_Credito Then
                        MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & vbNewLine &
                    "Percentual Máximo de Desconto Configurado: " & Pr_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)

                        frm_Chamou = Me.Name
                        Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                        ' When authorization is refused, both discount fields are zeroed and the
                        ' fields are reformatted before leaving, so the screen no longer shows the
                        ' rejected discount.
                        If Not X_Autorizou_Credito Then
                            Me.txt_PrDesconto.Text = 0
                            Me.txt_VlDesconto.Text = 0
                            Me.txt_PrDesconto.Focus()
                            Formata_Campos()
                            Exit Sub
                        End If
                    End If
                End If

            End If

            ' A visible reason box means a reason must be given; an empty reason is recorded as an
            ' error and stops the save at the error check.
            If Me.txt_Motivo_VlUnitario.Visible Then 'Verifica se deve selecionar os Motivo da Alteração do Valor Unitário do Produto

                If Trim(Me.txt_Motivo_VlUnitario.Text) = "" Then
                    Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Motivo_VlUnitario, "Motivo do Valor Unitário Abaixo do Valor Mínimo é Obrigatório.")
                End If

            End If

            Vl_Total_Itens_Pre_Venda = ""
            frm_Principal.st_Status.Text = "Aguarde... Buscando Totais dos Itens."
            Application.DoEvents()

            ' The amount sent to the credit check is the whole pre-sale with this item at its new
            ' value. Example: other items total 150 and this item 50, so 200 is checked. CD_ID <>
            ' excludes the stored row of an item being edited, so its old total is not counted
            ' twice.
            If Me.dgv_Detalhamento.RowCount > 0 Then
                Vl_Total_Itens_Pre_Venda = Sum_Campo_Tabela("VL_TOTAL",
                                                 "TBL_PDV_PRE_VENDA_ITENS",
                                                 "CD_PRE_VENDA = " & CLng(frm_Pre_Venda.lbl_Cod.Text) & If(IsNumeric(Me.lbl_ID.Text), " AND CD_ID <> " & CLng(Me.lbl_ID.Text), ""))

                If Not IsNumeric(Vl_Total_Itens_Pre_Venda) Then
                    Vl_Total_Itens_Pre_Venda = 0
                End If

                Vl_Total_Itens_Pre_Venda = CDbl(Vl_Total_Itens_Pre_Venda) + CDbl(Me.ed_VlTotal.Text)
            Else
                Vl_Total_Itens_Pre_Venda = Me.ed_VlTotal.Text
            End If

            ' Failing the credit limit ends the save unless the user asks for authorization and it
            ' is granted.
            If Not Verifica_Limite_Credito(True, frm_Pre_Venda.txt_FrPagto.Text, frm_Pre_Venda.txt_Cliente.Text, Vl_Total_Itens_Pre_Venda, "TBL_PDV_PRE_VENDA_ITENS") Then

                If MsgBox("DESEJA AUTORIZAR CRÉDITO/VENDA?",
                        MsgBoxStyle.YesNo + MsgBoxStyle.Question,
                        My.Application.Info.Title) = MsgBoxResult.Yes Then
                    Telasub = Me.Name
                    frm_Chamou = Telasub
                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                    If Not X_Autorizou_Credito Then Exit Sub
                Else
                    Exit Sub
                End If

            End If


            ' Runs just before the single error check, which decides whether the save goes on.
            Verifica_Permite_Item_Duplicado(Me.lbl_ID.Text, Me.txt_Produto, "CD_PRODUTO", Me.dgv_Detalhamento)

            ' This is where the errors marked above take effect: the user is told, focus moves to
            ' the first marked control and nothing is written.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            ' The stock check adds the requested quantity to open quantities in other pre-sales
            ' and compares the sum with NR_ESTOQUE from the first row Get_Estoque_Produto returns;
            ' when no row is returned, the check is skipped.
            If Me.X_Valida_Estoque Then

                Dim Ds_Estoque As New DataSet
                Dim Total_Itens_Grid As String
                Dim Total_Pre_Venda_Estoque As String

                Ds_Estoque = Get_Estoque_Produto(Me.txt_Produto.Text,
                Codigo_Filial, "")

                If Ds_Estoque.Tables.Count > 0 Then
                    If Ds_Estoque.Tables(0).Rows.Count > 0 Then

                        Total_Itens_Grid = Me.txt_NrQuantidade.Text

                        If Me.dgv_Detalhamento.RowCount > 0 Then
                            For i As Integer = 0 To Me.dgv_Detalhamento.RowCount - 1
                                ' Grid quantities for the same product are added only for a new
                                ' item; an edited item counts just its typed quantity.
                                If Not IsNumeric(Me.lbl_ID.Text) AndAlso Me.dgv_Detalhamento.Rows(i).Cells("CD_PRODUTO").Value = Me.txt_Produto.Text Then
                                    Total_Itens_Grid = CDbl(Total_Itens_Grid) + CDbl(Me.dgv_Detalhamento.Rows(i).Cells("NR_QUANTIDADE").Value)
                                End If
                            Next
                        End If

                        frm_Principal.st_Status.Text = "Aguarde... Verificando Estoque Demais Pré-Vendas."
                        Application.DoEvents()

                        'Não usar função "Preenche_Estoque_Venda_Preco_Promocional"
                        Total_Pre_Venda_Estoque = Sum_Campo_Tabela("NR_QUANTIDADE",
                            "SEL_PDV_PRE_VENDA_ITENS",
                            "CD_PRODUTO = " & CLng(txt_Produto.Text) & " AND CD_STATUS = 1 AND CD_PRE_VENDA <> " & CLng(Me.ed_Pedido.Text))

                        ' Example: typed 3, grid 2, other open pre-sales (CD_STATUS = 1) 4 and
                        ' stock 8: 3 + 2 + 4 = 9 is more than 8, so the save is refused.
                        If Not IsNumeric(Total_Pre_Venda_Estoque) Then
                            Total_Pre_Venda_Estoque = "0"
                        End If

                        If CDbl(Total_Itens_Grid) + CDbl(Total_Pre_Venda_Estoque) > CDbl(Ds_Estoque.Tables(0).Rows.Item(0).Item("NR_ESTOQUE").ToString) Then
                            MsgBox("Estoque não Disponível para a Quantidade Solicitada!" & vbNewLine &
                                  "Quantidade Disponível: " & Format(CDbl(Ds_Estoque.Tables(0).Rows.Item(0).Item("NR_ESTOQUE").ToString), "Standard") & vbNewLine &
                                  "Outras Pré-Vendas: " & Format(CDbl(Total_Pre_Venda_Estoque), "Standard") & vbNewLine &
                                  "Quantidade Solicitada: " & Format(CDbl(Total_Itens_Grid), "Standard"), MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Me.txt_NrQuantidade.Focus()
                            Loading_Fim()
                            Exit Sub
                        End If

                    End If
                End If

            End If

            'Caso seja uma promoção ai libera a gravação pois o valor já foi checado novamente
            'Caso não entra na validação abaixo
            If Me.X_Produto_Promocao = False Then
                ' The minimum-price check is skipped for promotions and when the reason box is
                ' visible, because that case is already handled by the required reason.
                If Not Me.txt_Motivo_VlUnitario.Visible Then

                    X_Valor_Minimo_Venda = Get_Valor_Minimo_Venda()

                    If Not X_Valor_Minimo_Venda Then
                        Exit Sub
                    End If
                End If

            End If

            Formata_Campos()
            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            Application.DoEvents()
            Loading_Inicia()

            Dim SQL As String = ""
            With TbPre_VendaItens
                ' A closed recordset, or any new item, gets the query for CD_PRE_VENDA = 0, opened
                ' with a dynamic, pessimistically locked cursor for AddNew. An edit keeps the open
                ' recordset and writes to its current row, so that row must be the item being
                ' edited.
                If .State = 0 Then
                    SQL = "SELECT * FROM DBO.TBL_PDV_PRE_VENDA_ITENS WHERE (CD_PRE_VENDA = 0)"
                    .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                    SQL = String.Empty
                ElseIf Not IsNumeric(Me.lbl_ID.Text) Then
                    .Close()
                    SQL = "SELECT * FROM DBO.TBL_PDV_PRE_VENDA_ITENS WHERE (CD_PRE_VENDA = 0)"
                    .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                    SQL = String.Empty
                End If
                If Not IsNumeric(Me.lbl_ID.Text) Then
                    .AddNew()
                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                    ' New rows get the user who created them and an item number from Busca_MaxItem
                    ' for this pre-sale; edits keep both values.
                    ed_Item.Text = Busca_MaxItem("CD_ITEM", "TBL_PDV_PRE_VENDA_ITENS", "CD_PRE_VENDA = " & CLng(frm_Pre_Venda.lbl_Cod.Text))
                End If

                .Fields("CD_PRE_VENDA").Value = Me.ed_Pedido.Text
                .Fields("CD_ITEM").Value = ed_Item.Text
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Fields("CD_PRODUTO").Value = Me.txt_Produto.Text
                .Fields("NR_QUANTIDADE").Value = CDbl(txt_NrQuantidade.Text)
                .Fields("VL_UNITARIO").Value = CDbl(txt_VlUnitario.Text)
                .Fields("VL_TOTAL").Value = CDbl(ed_VlTotal.Text)
                .Fields("VL_DESCONTO").Value = CDbl(Me.txt_VlDesconto.Text)
                .Fields("PR_DESCONTO").Value = CDbl(Me.txt_PrDesconto.Text)
                .Fields("VL_ACRESCIMO").Value = CDbl(Me.txt_VlAcrescimo.Text)
                .Fields("PR_ACRESCIMO").Value = CDbl(Me.txt_PrAcrescimo.Text)
                ' The optional columns (price table, reason, cascade discount, promotion code and
                ' dates) are written as DBNull when the screen value is blank or not numeric or a
                ' date.
                If IsNumeric(Me.lbl_Tabela_Preco.Text) Then
                    .Fields("CD_TABELA_PRECO").Value = Me.lbl_Tabela_Preco.Text
                Else
                    .Fields("CD_TABELA_PRECO").Value = DBNull.Value
                End If

                If Trim(Me.txt_Motivo_VlUnitario.Text) <> "" Then
                    .Fields("DS_MOTIVO_VL_UNITARIO").Value = Me.txt_Motivo_VlUnitario.Text
                Else
                    .Fields("DS_MOTIVO_VL_UNITARIO").Value = DBNull.Value
                End If

                If Me.X_Produto_Promocao = False Then
                    .Fields("X_PROMOCAO").Value = 0
                Else
                    .Fields("X_PROMOCAO").Value = 1
                End If

                If Trim(Me.lbl_PrDesconto_Cascata.Text) <> "" Then
                    .Fields("DS_DESCONTO_CASCATA").Value = Me.lbl_PrDesconto_Cascata.Text
                Else
                    .Fields("DS_DESCONTO_CASCATA").Value = DBNull.Value
                End If


                ' An empty Promocao is created when none is set, so the property reads below
                ' always have an object to read.
                If Me.Promocao Is Nothing Then
                    Me.Promocao = New Promocao()
                End If

                If IsNumeric(Me.Promocao.CodigoPromocao) Then
                    .Fields("CD_NOME_PROMOCAO").Value = Me.Promocao.CodigoPromocao
                Else
                    .Fields("CD_NOME_PROMOCAO").Value = DBNull.Value
                End If

                If IsDate(Me.Promocao.DataInicio) Then
                    .Fields("DT_INICIO_PROMOCAO").Value = Me.Promocao.DataInicio
                Else
                    .Fields("DT_INICIO_PROMOCAO").Value = DBNull.Value
                End If

                If IsDate(Me.Promocao.DataFim) Then
                    .Fields("DT_FIM_PROMOCAO").Value = Me.Promocao.DataFim
                Else
                    .Fields("DT_FIM_PROMOCAO").Value = DBNull.Value
                End If

                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)

                ' Update writes the new or edited row; if anything fails before or during it, the
                ' Catch cancels the pending edit.
                .Update()
            End With

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            If Not IsNumeric(Me.lbl_ID.Text) Then
                ' The new row's CD_ID is copied into lbl_ID, so later saves of this item take the
                ' edit path; both branches then reload the item by its number.
                Me.lbl_ID.Text = Me.TbPre_VendaItens.Fields("CD_ID").Value
                Codigo_Pesquisado = Me.ed_Item.Text
                Localizar()
            Else
                Codigo_Pesquisado = Me.ed_Item.Text
                Localizar()
            End If

            frm_Principal.st_Status.Text = "Aguarde... Gerando Contabilização do Lançamento."
            Application.DoEvents()


            Carrega_Totais_Itens()

            ' The header discount is set to zero on every item save and recomputed below only when
            ' discount by value applies, so a header discount never outlives a change to the
            ' items.
            CnBanco.Execute("UPDATE DBO.TBL_PDV_PRE_VENDA SET VL_DESCONTO = 0 " & " WHERE CD_PRE_VENDA = " & CLng(Me.ed_Pedido.Text))
            frm_Pre_Venda.txt_VlDesconto.Text = "0,00"

            If Me.X_Usa_Desconto_Valor Then

                Dim Pr_Desconto_Forma_Pagamento As String

                Pr_Desconto_Forma_Pagamento = Get_Desconto_Valor_Forma_Pagamento(Me, frm_Pre_Venda.txt_FrPagto.Text, Me.ed_TotalVl_Produtos.Text)

                Dim Vl_Desconto As String
                Vl_Desconto = "0"

                If Pr_Desconto_Forma_Pagamento > 0 Then
                    ' Example: products total 200 and the payment method gives 5%, so the discount
                    ' is 10. Commas become dots so the number is written with a dot as the decimal
                    ' separator in the SQL.
                    Vl_Desconto = Me.ed_TotalVl_Produtos.Text * (Pr_Desconto_Forma_Pagamento / 100)

                    CnBanco.Execute("UPDATE DBO.TBL_PDV_PRE_VENDA SET VL_DESCONTO = " & Replace(Vl_Desconto, ",", ".") & " WHERE CD_PRE_VENDA = " & CLng(Me.ed_Pedido.Text))
                    frm_Pre_Venda.txt_VlDesconto.Text = Vl_Desconto

                    Carrega_Totais_Itens()

                End If

            End If

            ' GravarMD5 runs on the header and then on the items, after every change above, so it
            ' sees the final discount and rows.
            GravarMD5("CD_PRE_VENDA = " & CLng(ed_Pedido.Text), "TBL_PDV_PRE_VENDA", "")

            GravarMD5("CD_PRE_VENDA = " & CLng(ed_Pedido.Text), "TBL_PDV_PRE_VENDA_ITENS", "")


            ' When X_Novo_Registro_Item is set, the key described by
            ' Busca_Descricao_Tecla(Cd_Novo) is sent, wrapped in the braces SendKeys expects.
            If X_Novo_Registro_Item Then
                SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
            End If

            st_Status.Text = "Pronto."
        Catch ex As Exception
            ' State 1 is an open recordset; an AddNew or edit still pending there is cancelled so
            ' the error does not leave a half-filled row for the next save.
            If TbPre_VendaItens.State = 1 AndAlso TbPre_VendaItens.EditMode <> ADODB.EditModeEnum.adEditNone Then TbPre_VendaItens.CancelUpdate()
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

End Class

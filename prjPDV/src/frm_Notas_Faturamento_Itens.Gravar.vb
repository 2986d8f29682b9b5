' Validates and saves one invoice item entered on this form, then runs the follow-up processing
' for that item and its invoice. A few checks (stock, sale rule, apportionment) stop the save at
' once. Most field checks only mark controls in the ErrorProvider shared through frm_Principal,
' and one later test of that provider decides whether to continue. The row is written through the
' module-level ADO recordset TbNotaFaturamentoItens, with header data read from
' frm_Notas_Faturamento. Taxes, observation rules, grid reload (Localizar), totals, commission and
' MD5 recording then run against the stored launch and item keys.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports ADODB
Imports Pririro.Fiscal
Imports Mivorio.Empresarial.Negocios

Partial Public Class frm_Notas_Faturamento_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns nothing; every stop is an Exit Sub, so success shows only through the status text
    ''' and the reloaded grid.
    ''' </summary>
    Private Sub Gravar(Optional ByVal Comando As Byte = 0)
        Dim Ds_SQL As String

        Try
            ' The disabled Save button is the gate: when it is off, a call here does nothing.
            If Not Me.btn_Salvar.Enabled Then Exit Sub

            ' Queues a TAB keystroke to move focus off the field being edited.
            SendKeys.Send("{TAB}")

            ' The CDbl conversions below throw on text that is not numeric, which would end in the
            ' Catch handler, so fields are formatted first.
            Call Formata_Campos()

            If IsNumeric(Me.txt_CME.Text) And IsNumeric(Me.txt_Produto.Text) Then
                ' Checks stock for the branch on the invoice header (ed_Filial), quantity, lot and
                ' warehouse; on failure the item observation is cleared and the save stops with no
                ' further message here.
                If Not Funcoes.Verifica_Estoque_Material(CLng(Me.txt_CME.Text), CLng(Me.txt_Produto.Text), CLng(frm_Notas_Faturamento.ed_Filial.Text), Me.txt_NrQuantidade.Text, Me.txt_Lote.Text, Me.txt_Almoxarifado.Text, True) Then
                    Me.txt_OBS.Text = ""
                    Exit Sub
                End If
            End If

            If IsNumeric(Me.txt_CME.Text) And IsNumeric(Me.txt_Produto.Text) Then
                ' The sale rule for the product and nature pair can veto the save outright, before
                ' any field errors are gathered.
                If Not Verifica_Regra_Venda(CInt(Me.txt_Produto.Text), CInt(Me.txt_CME.Text)) Then
                    Exit Sub
                End If
            End If

            ' A False result from Zerar_Valores_Rateio(True) stops the save before validation
            ' starts.
            If Not Zerar_Valores_Rateio(True) Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()

            ' From here to the ErrorProvider test, checks only flag controls and do not exit, so
            ' every invalid field is marked in one pass.
            If Not IsNumeric(Me.txt_Produto.Text) Then
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Produto, "Código do Produto é Obrigatório.")
            End If
            If Not IsNumeric(Me.txt_CME.Text) Then
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_CME, "Código da Natureza é Obrigatório.")
            End If
            If Not IsNumeric(Me.txt_Vendedor.Text) Then
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Vendedor, "Código do Vendedor é Obrigatório.")
            End If
            If CDbl(Me.txt_NrQuantidade.Text) <= 0 Then
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_NrQuantidade, "A Quantidade deve ser Maior que Zero.")
            End If
            If CDbl(Me.txt_VlUnitario.Text) <= 0 Then
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_VlUnitario, "O Valor Unitário deve ser Maior que Zero.")
            End If

            ' Example: total 100.00 with discount 120.00 flags the discount field; a discount
            ' equal to the total passes.
            If CDbl(Me.txt_VlDesconto.Text) > CDbl(Me.ed_VlTotal.Text) Then
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_VlDesconto, "Valor do Desconto não pode ser Maior que o Valor Total.")
            End If

            If CDbl(Me.txt_PrDesconto.Text) > 100 Then
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_PrDesconto, "Percentual de Desconto não pode ser Maior que 100%.")
            End If

            ' The allowed-days check runs only when the header emission date parses, and it can
            ' stop the save directly.
            If IsDate(frm_Notas_Faturamento.txt_DtEmissao.Text) Then
                If Not Verifica_Dias_Alterar_Dados(Me, frm_Notas_Faturamento.txt_DtEmissao.Text) Then Exit Sub
            End If

            ' Expiry is checked only for an enabled, non-empty lot field; a non-numeric lot is
            ' flagged separately below.
            If Me.txt_Lote.Enabled And Not Me.txt_Lote.Text = "" Then
                If Verifica_Lote_Vencido(txt_Lote.Text) Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Lote, "Lote Informado Está Vencido.")
                End If
            End If

            Call Validar_Desconto_Maximo_Saidas_Usuario()

            ' With a numeric currency on the header, the unit price in that currency must be
            ' positive.
            If IsNumeric(frm_Notas_Faturamento.txt_Moeda.Text) Then
                If CDbl(Me.txt_VlUnitario_Moeda.Text) <= 0 Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_VlUnitario_Moeda, "O Valor Unitário Moeda deve ser Maior que Zero.")
                End If
            Else
                ' Without a numeric header currency, the currency field is given an empty message
                ' instead of being checked.
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_VlUnitario_Moeda, "")
            End If
            If Me.txt_Lote.Enabled Then
                If Not IsNumeric(Me.txt_Lote.Text) Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Lote, "Código do Lote é Obrigatório.")
                End If
            End If
            If Me.txt_Almoxarifado.Enabled Then
                If Not IsNumeric(Me.txt_Almoxarifado.Text) Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Almoxarifado, "Código do Almoxarifado é Obrigatório.")
                End If
            End If
            ' The reason field is required only while it is visible.
            If Me.txt_Motivo_VlUnitario.Visible Then
                If Trim(Me.txt_Motivo_VlUnitario.Text) = "" Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Motivo_VlUnitario, "Motivo do Valor Unitário Abaixo do Valor Mínimo é Obrigatório.")
                End If
            End If
            If Me.txt_Entidade_Venda_Ordem.Enabled Then
                If Not IsNumeric(Me.txt_Entidade_Venda_Ordem.Text) Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Entidade_Venda_Ordem, "Código da Entidade para Venda Ordem é Obrigatório.")
                End If
            End If


            ' Applies to existing items only (numeric lbl_ID); this is a warning and does not
            ' block the save.
            If IsNumeric(Me.lbl_ID.Text) Then
                If Busca_Count("TBL_NOTAS_FATURAMENTO_ITENS_NUMEROS_SERIE", "CD_LANCAMENTO = " & Me.ed_Lancamento.Text & " AND CD_ITEM_NF = " & Me.ed_Item.Text) <> 0 Then
                    Call MsgBox("Existem Números de Série Informados para o Produto Atual!" & vbCrLf & "Se Houve Alteração nas Quantidades, verifique o Detalhamento de Números de Séries.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If
            End If

            ' The result of the duplicate-item check is not tested here.
            Call Verifica_Permite_Item_Duplicado(Me.lbl_ID.Text, Me.txt_Produto, "CD_MATERIAL", Me.dgv_Detalhamento)

            ' When a description label is blank, the Validating handlers are called directly so
            ' their lookups run and can flag errors before the single test below. One
            ' CancelEventArgs is shared by both calls.
            Dim E As New CancelEventArgs
            If Trim(Me.lbl_Produto.Text) = "" Then
                Call txt_Produto_Validating(Me, E)
            End If
            If Trim(Me.lbl_CME.Text) = "" Then
                Call txt_CME_Validating(Me, E)
            End If

            ' Single decision point for all flagged fields: show one message, focus the first
            ' error and stop.
            If Funcoes.Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                Call MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                Call Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            ' A True result from the technical-sheet routine ends the save here.
            If Gerar_Produtos_Ficha_Tecnica_Faturar() Then : Exit Sub : End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando se Produto é Controlado."
            Application.DoEvents()
            ' For a material whose X_CONTROLADO value tests true, the customer's monthly sale
            ' limit is checked against the quantity and emission date.
            If Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "X_CONTROLADO", "TBL_MATERIAIS",
                                  "CD_MATERIAL = " & txt_Produto.Text, "", "", False) Then
                If Not Funcoes.Limite_Venda_Mes(frm_Notas_Faturamento.txt_Cliente.Text, txt_Produto.Text, txt_NrQuantidade.Text, frm_Notas_Faturamento.txt_DtEmissao.Text, 1) Then Exit Sub
            End If


            ' New items only: all items of one launch must share a single venda-ordem entity.
            ' Example: an existing item holds entity 15 and this item has 20, so the save stops
            ' with a message. Matching 15 passes.
            If Not IsNumeric(Me.lbl_ID.Text) Then
                If Me.txt_Entidade_Venda_Ordem.Enabled Then
                    If Busca_Count("TBL_NOTAS_FATURAMENTO_ITENS", "CD_ENTIDADE_VENDA_ORDEM > 0 AND CD_LANCAMENTO = " & Me.ed_Lancamento.Text) > 0 Then
                        If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "CD_ENTIDADE_VENDA_ORDEM",
                                              "TBL_NOTAS_FATURAMENTO_ITENS", "CD_LANCAMENTO = " & Me.ed_Lancamento.Text & " AND CD_ENTIDADE_VENDA_ORDEM IS NOT NULL", "", "", False) <> Me.txt_Entidade_Venda_Ordem.Text Then
                            Call MsgBox("Já Existe Outra Entidade Informada para Gerar Venda Ordem!" & vbCrLf &
                                        "Não é Possível Gerar Entidades Diferentes para Venda Ordem.",
                                        MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Exit Sub
                        End If
                    End If
                End If
            End If

            ' The minimum-price check is skipped for promotion items, and also when a
            ' below-minimum reason is already visible, since that reason is then mandatory
            ' instead.
            If Not X_Produto_Promocao Then
                If Not Me.txt_Motivo_VlUnitario.Visible Then
                    If Not Get_Valor_Minimo_Venda(True) Then
                        Exit Sub
                    End If
                End If
            End If

            ' Goal-based commission is applied only when enabled in Variaveis, using the current
            ' commission and discount text.
            If Variaveis.X_Usa_Comissao_Meta Then
                Call Get_Comissao_Metas(Me, CInt(Me.txt_Produto.Text), Me.txt_PrComissao.Text, Me.txt_PrDesconto.Text)
            End If

            ' Fields are formatted again right before they are written, after all the lookups
            ' above.
            Call Formata_Campos()

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            Application.DoEvents()

            Loading_Inicia()

            Ds_SQL = ""
            ' Reuses the shared recordset. When it is closed, or the item is new, it is opened
            ' with CD_LANCAMENTO = 0 to get an editable set for AddNew. For an existing item the
            ' recordset is left as it is and its current record is edited in place.
            With TbNotaFaturamentoItens
                If .State = 0 Then
                    Ds_SQL = "SELECT * FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE (CD_LANCAMENTO = 0)"
                    .Open(Ds_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                    Ds_SQL = String.Empty

                ElseIf Not IsNumeric(Me.lbl_ID.Text) Then
                    .Close()
                    Ds_SQL = "SELECT * FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE (CD_LANCAMENTO = 0)"
                    .Open(Ds_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                    Ds_SQL = String.Empty

                End If

                ' New rows get the creating user and the next item number, computed from the
                ' launch code on the header form (lbl_Cod).
                If Not IsNumeric(Me.lbl_ID.Text) Then
                    .AddNew()

                    .Fields("CD_USUARIO").Value = Codigo_Usuario

                    Me.ed_Item.Text = Busca_MaxItem("CD_ITEM", "TBL_NOTAS_FATURAMENTO_ITENS", "CD_LANCAMENTO = " & frm_Notas_Faturamento.lbl_Cod.Text)
                End If

                ' The assignments from here on apply to both insert and update; numeric columns
                ' receive CDbl values from the formatted text.
                .Fields("CD_LANCAMENTO").Value = Me.ed_Lancamento.Text
                .Fields("CD_ITEM").Value = Me.ed_Item.Text
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Fields("CD_MATERIAL").Value = Me.txt_Produto.Text
                .Fields("DS_MATERIAL").Value = Me.lbl_Produto.Text
                .Fields("DS_UNIDADE").Value = Me.lbl_Unidade.Text
                .Fields("CD_CME").Value = Me.txt_CME.Text
                .Fields("DS_CME").Value = Me.lbl_CME.Text
                .Fields("CD_VENDEDOR").Value = Me.txt_Vendedor.Text
                .Fields("NR_QUANTIDADE").Value = CDbl(Me.txt_NrQuantidade.Text)
                .Fields("NR_QUANTIDADE_ENTREGUE").Value = CDbl(Me.txt_NrQuantidade_Entregue.Text)
                .Fields("VL_UNITARIO").Value = CDbl(Me.txt_VlUnitario.Text)
                .Fields("NR_QUANTIDADE_CONVERTIDA").Value = CDbl(Me.lbl_NrQuantidade_Convertida.Text)
                .Fields("VL_UNITARIO_CONVERTIDO").Value = CDbl(Me.lbl_VlUnitario_Convertido.Text)
                .Fields("VL_TOTAL").Value = CDbl(Me.ed_VlTotal.Text)
                .Fields("AL_IPI").Value = CDbl(Me.txt_AliquotaIPI.Text)
                .Fields("PR_REDUCAO").Value = CDbl(Me.txt_PrReducao.Text)
                .Fields("PR_REDUCAO_ST").Value = CDbl(Me.txt_PrReducaoST.Text)
                .Fields("PR_COMISSAO").Value = CDbl(Me.txt_PrComissao.Text)
                .Fields("AL_ICMS").Value = CDbl(Me.txt_Aliquota_ICMS.Text)
                .Fields("AL_ICMS_SUBST").Value = CDbl(Me.txt_AliquotaICMS_ST.Text)
                .Fields("AL_MARGEM_SUBST").Value = CDbl(Me.txt_PrMargem_ST.Text)
                .Fields("VL_DESCONTO_ITEM").Value = CDbl(Me.txt_VlDesconto.Text)
                .Fields("PR_DESCONTO").Value = CDbl(Me.txt_PrDesconto.Text)
                .Fields("VL_UNITARIO_MOEDA").Value = CDbl(Me.txt_VlUnitario_Moeda.Text)
                .Fields("VL_TOTAL_MOEDA").Value = CDbl(Me.ed_VlTotal_Moeda.Text)
                .Fields("AL_PIS").Value = CDbl(Al_PIS)
                .Fields("AL_COFINS").Value = CDbl(Al_COFINS)

                ' There is no Else branch, so on an update without a numeric authorizer the column
                ' keeps its stored value.
                If IsNumeric(Cod_Usuario_Autorizou_Desconto) Then
                    .Fields("CD_USUARIO_AUTORIZOU_DESCONTO").Value = Cod_Usuario_Autorizou_Desconto
                End If

                ' Optional codes follow one pattern: stored when numeric, otherwise written as
                ' DBNull so a cleared field also clears the column.
                If IsNumeric(Me.txt_Entidade_Venda_Ordem.Text) Then
                    .Fields("CD_ENTIDADE_VENDA_ORDEM").Value = Me.txt_Entidade_Venda_Ordem.Text
                Else
                    .Fields("CD_ENTIDADE_VENDA_ORDEM").Value = DBNull.Value
                End If

                If IsNumeric(Me.txt_Lote.Text) Then
                    .Fields("CD_LOTE").Value = Me.txt_Lote.Text
                Else
                    .Fields("CD_LOTE").Value = DBNull.Value
                End If

                If IsNumeric(Me.txt_Almoxarifado.Text) Then
                    .Fields("CD_ALMOXARIFADO").Value = Me.txt_Almoxarifado.Text
                Else
                    .Fields("CD_ALMOXARIFADO").Value = DBNull.Value
                End If

                If IsNumeric(Me.lbl_Tabela_Preco.Text) Then
                    .Fields("CD_TABELA_PRECO").Value = Me.lbl_Tabela_Preco.Text
                Else
                    .Fields("CD_TABELA_PRECO").Value = DBNull.Value
                End If

                If IsNumeric(Cod_Vendedor_Indicador) Then
                    .Fields("CD_VENDEDOR_INDICADOR").Value = Cod_Vendedor_Indicador
                Else
                    .Fields("CD_VENDEDOR_INDICADOR").Value = DBNull.Value
                End If

                If IsNumeric(Me.txt_Obra.Text) Then
                    .Fields("CD_OBRA").Value = Me.txt_Obra.Text
                Else
                    .Fields("CD_OBRA").Value = DBNull.Value
                End If

                If Trim(Me.txt_NrFCI.Text) <> "" Then
                    ' The FCI number is cut to its first 50 characters before storing.
                    .Fields("NR_FICHA_IMPORTACAO").Value = Mid(Me.txt_NrFCI.Text, 1, 50)
                Else
                    .Fields("NR_FICHA_IMPORTACAO").Value = DBNull.Value
                End If

                If Trim(Me.txt_OBS.Text) <> "" Then
                    .Fields("DS_INFO_ADICIONAL_NFE").Value = Me.txt_OBS.Text
                Else
                    .Fields("DS_INFO_ADICIONAL_NFE").Value = DBNull.Value
                End If

                If Trim(Me.txt_Motivo_VlUnitario.Text) <> "" Then
                    .Fields("DS_MOTIVO_VL_UNITARIO").Value = Me.txt_Motivo_VlUnitario.Text
                Else
                    .Fields("DS_MOTIVO_VL_UNITARIO").Value = DBNull.Value
                End If

                ' The promotion flag is stored as 0 or 1.
                If Not X_Produto_Promocao Then
                    .Fields("X_PROMOCAO").Value = 0
                Else
                    .Fields("X_PROMOCAO").Value = 1
                End If

                If Trim(lbl_PrDesconto_Cascata.Text) <> "" Then
                    .Fields("DS_DESCONTO_CASCATA").Value = Me.lbl_PrDesconto_Cascata.Text
                Else
                    .Fields("DS_DESCONTO_CASCATA").Value = DBNull.Value
                End If

                ' An empty Promocao is created when none is set, so the property reads below never
                ' hit Nothing.
                If Me.Promocao Is Nothing Then Me.Promocao = New Promocao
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

                ' The update timestamp comes from the server's clock rather than the
                ' workstation's.
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)
                ' Commits the insert or update; for new rows, CD_ID is read later from this same
                ' recordset.
                .Update()
            End With

            ' Taxes are calculated after the row exists, because the calculation is keyed by
            ' launch and item.
            Call Regra_Calculo_Impostos(Me, Me.ed_Lancamento.Text, Me.ed_Item.Text, 1)

            ' The rule text is applied only when it is non-empty and not already contained in the
            ' item observation. It is applied either automatically or after a Yes answer, with No
            ' as the default button.
            Dim XObs_Item As String = Funcoes.Get_Regra_OBS_NF_Item(Me.ed_Lancamento.Text, Me.ed_Item.Text, Me.txt_OBS.Text, 1)
            If Trim(XObs_Item) <> "" Then
                If Me.txt_OBS.Text.IndexOf(XObs_Item) < 0 Then
                    If Not X_Gerar_Observacao_Regra_Automatico Then
                        If MsgBox("Atualizar Observações de Acordo com a Regra?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações."
                            Application.DoEvents()

                            ' Single quotes are doubled so the text stays inside the SQL literal.
                            CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_ITENS SET DS_INFO_ADICIONAL_NFE = '" & Replace(XObs_Item, "'", "''") & "' WHERE CD_LANCAMENTO = " & Me.ed_Lancamento.Text & " AND CD_ITEM = " & Me.ed_Item.Text)
                        End If
                    Else
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações."
                        Application.DoEvents()

                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_ITENS SET DS_INFO_ADICIONAL_NFE = '" & Replace(XObs_Item, "'", "''") & "' WHERE CD_LANCAMENTO = " & Me.ed_Lancamento.Text & " AND CD_ITEM = " & Me.ed_Item.Text)

                    End If
                    ' The item MD5 is recorded whenever the rule text was new, including when the
                    ' user declined the update.
                    Call Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0} AND CD_ITEM = {1}", Me.ed_Lancamento.Text,
                                                            Me.ed_Item.Text), "TBL_NOTAS_FATURAMENTO_ITENS", "")
                End If
            End If

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."
            ' For a new item, lbl_ID takes the CD_ID the recordset holds after Update, which turns
            ' later saves into updates. Both branches then reload the grid positioned on this
            ' item.
            If Not IsNumeric(Me.lbl_ID.Text) Then
                Me.lbl_ID.Text = TbNotaFaturamentoItens.Fields("CD_ID").Value
                Codigo_Pesquisado = Me.ed_Item.Text
                Call Localizar()
            Else
                Codigo_Pesquisado = Me.ed_Item.Text
                Call Localizar()
            End If

            ' Totals and transparency information are refreshed after the item is stored, so they
            ' include it.
            Call Carrega_Totais_Itens()
            Call Lei_Transparencia_Itens(Me, Me.txt_OBS.Text, Me.ed_Lancamento.Text, Me.ed_Item.Text)

            ' A False result from the margin check exits here with the item already saved.
            ' Commission, the header observation and the final MD5 below are then skipped.
            If Not X_Produto_Promocao Then
                If Not Get_Margem_Minima() Then Exit Sub
            End If
            If IsNumeric(Me.txt_Vendedor.Text) Then
                Call Comissao_Vendedor_Agrupado()
            End If
            ' The tax-grid observation is written to the invoice header. If the header is empty it
            ' is set; otherwise it is appended after a space. Example: "A" plus "B" gives "A B".
            If Trim(Ds_OBS_Grade_Tributaria) <> "" Then
                If Trim(frm_Notas_Faturamento.txt_OBS.Text) = "" Then
                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações."
                    Application.DoEvents()

                    CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET DS_OBS = '" & Replace(Trim(Ds_OBS_Grade_Tributaria), "'", "''") & "' WHERE CD_LANCAMENTO = " & Me.ed_Lancamento.Text)
                Else
                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações."
                    Application.DoEvents()

                    CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET DS_OBS = DS_OBS + ' " & Replace(Trim(Ds_OBS_Grade_Tributaria), "'", "''") & "' WHERE CD_LANCAMENTO = " & Me.ed_Lancamento.Text)
                End If
                ' The header MD5 is recorded after its observation changes.
                Call Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", Me.ed_Lancamento.Text),
                                          "TBL_NOTAS_FATURAMENTO", "")
            End If

            ' Final MD5 for the item row, after the tax and observation updates above. CD_ITEM is
            ' taken from the recordset.
            Call Procedures.GravarMD5(String.Format("CD_ITEM = {0} AND CD_LANCAMENTO = {1} ",
                                                    TbNotaFaturamentoItens.Fields("CD_ITEM").Value,
                                                    Me.ed_Lancamento.Text),
                                      "TBL_NOTAS_FATURAMENTO_ITENS", "")

            ' The grid is reloaded again because rows changed after the first reload.
            Codigo_Pesquisado = Me.ed_Item.Text
            Call Localizar()

            ' When the setting is on, the key mapped to Cd_Novo is sent to start a new item.
            If Variaveis.X_Novo_Registro_Item Then
                SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
            End If

            Me.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' ADO State is a bit mask, so the open bit is tested before cancelling the pending
            ' edit. Work already committed by Update or Execute stays in the database.
            If (TbNotaFaturamentoItens.State And ObjectStateEnum.adStateOpen) <> 0 Then
                Call TbNotaFaturamentoItens.CancelUpdate()
            End If
            ' The error text includes this method's name.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
            Exit Sub
        End Try
    End Sub

End Class

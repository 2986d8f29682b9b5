' Saves one budget line item from the item form into TBL_ORCAMENTOS_ITENS, then brings the budget
' header, totals, taxes and audit records in line with it. Gravar first checks whether the budget
' may still change, then marks invalid fields on frm_Principal.ErrorProvider and only decides
' after all checks whether anything gets written. A non-numeric lbl_ID means a new item: AddNew on
' the form-level TbOrcamentoItens recordset, a new item number from Busca_MaxItem, and the
' identity read back afterwards. A numeric lbl_ID edits the recordset's current row. After Update,
' the item is re-located, the payment-method discount is reapplied to the header, and the totals,
' tax rules, D4 mirror and MD5 hashes of both tables are refreshed in that order.
Imports ADODB
Imports nMivorio.Configuracoes
Imports nMivorio.Tools
Imports Mivorio.Repositorio
Imports Mivorio.Repositorio.InHands
Imports Mivorio.Repositorio.RepositorioUsuarios
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Repositorio.Impostos
Imports Mivorio.Empresarial.Repositorio.RepositorioPRECO
Imports Mivorio.Fatura
Imports Mivorio.Repositorio.Mivorio_Client
Imports Microsoft.VisualBasic.Devices
Imports Ninject
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Empresarial.Repositorio.CacheWindsor

Partial Public Class frm_Orcamentos_Itens
    Inherits System.Windows.Forms.Form

#Region "Rotina de Gravação"


    ''' <summary>
    ''' Invalid fields do not stop the routine at once: each check only marks its field, and the
    ''' single Verifica_ErrorProvider test further down decides whether anything is written.
    ''' </summary>
    Private Sub Gravar(ByVal Comando As Byte) 'Rotina de gravação

        'Verifica se o DAV já foi impresso por ECF
        'Se já foi impresso por ECF o DAV não poderá mais ser alterado
        Try
            ' Reads the X_IMPRIMIU_DAV flag of the current budget; CLng on a non-numeric budget
            ' code throws, and the Catch below reports it.
            If CBool(Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & CLng(Me.ed_Orcamento.Text), "", "", False)) Then

                MsgBox("DAV Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub

            End If

            ' With the save button disabled nothing happens, so callers can invoke Gravar without
            ' checking the form's state first.
            If Not btn_Salvar.Enabled Then
                Exit Sub
            End If

            ' Sends a TAB keystroke so focus leaves the field being edited, giving any handler
            ' tied to leaving that field a chance to update its value before the values are read.
            SendKeys.Send("{TAB}")

            'Formatação dos Campos
            Formata_Campos()

            If IsNumeric(ed_Orcamento.Text) Then

                ' When Verifica_Frete is true, the header-level discount is dropped before the
                ' item is saved; answering No cancels the whole save, not just the reset.
                If Verifica_Frete() Then

                    If MsgBox("O Valor de Desconto Principal do Orçamento será Apagado devido a Atualização de Valores?" & vbCr &
                           "Confirma Operação?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) =
                        MsgBoxResult.No Then
                        Exit Sub
                    End If

                    Dim CmdZeraDesconto As New ADODB.Command
                    CmdZeraDesconto.ActiveConnection = CnBanco
                    ' Clears both the amount and the percentage of the header discount, keeping
                    ' the two consistent; the budget code is passed as a bigint parameter.
                    CmdZeraDesconto.CommandText = "UPDATE DBO.TBL_ORCAMENTOS SET VL_DESCONTO = 0, PR_DESCONTO = 0 WHERE CD_ORCAMENTO = ?"
                    CmdZeraDesconto.Parameters.Append(CmdZeraDesconto.CreateParameter("CD_ORCAMENTO", DataTypeEnum.adBigInt, ParameterDirectionEnum.adParamInput, , ed_Orcamento.Text))
                    CmdZeraDesconto.Execute()

                    ' The header row has just changed, so its stored hash is recomputed at once
                    ' rather than only at the end of the routine.
                    Procedures.GravarMD5($"CD_ORCAMENTO = {CLng(ed_Orcamento.Text)}", "TBL_ORCAMENTOS", "")

                    ' Keeps the open budget window in step with the zeroed database value, using
                    ' the comma decimal format that the other fields use.
                    frm_Orcamentos.txt_VlDesconto.Text = "0,00"

                End If

            End If

            'Verificar fatura a gerar com lançamento vencido
            If Funcoes.Get_Lancamento_Vencido(frm_Orcamentos.txt_DtVencimento.Text, Me, True, False) Then
                ' An overdue due date on the budget stops the save before any field is validated.
                Exit Sub
            End If

            'Verificação de Campos Obrigatórios

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            ' Lets the status bar repaint before the validations, which may take a while.
            Application.DoEvents()

            If Not IsNumeric(txt_Produto.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Código do Produto é Obrigatório.")
            End If

            ' CDbl on a blank or non-numeric text throws rather than returning zero, so such input
            ' ends in the Catch instead of the error provider.
            If CDbl(txt_VlUnitario.Text) <= 0 Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "O Valor Unitário deve ser Maior que Zero.")
            End If

            If CDbl(txt_NrQuantidade.Text) <= 0 Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_NrQuantidade, "A Quantidade deve ser Maior que Zero.")
            End If

            ' Compares the item discount with the item total, e.g. a discount of 150 on a total of
            ' 120 is flagged, while a discount of 120 passes.
            If CDbl(txt_VlDesconto.Text) > CDbl(ed_VlTotal.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_VlDesconto, "Valor do Desconto não pode ser Maior que o Valor Total.")
            End If

            If CDbl(txt_PrDesconto.Text) > 100 Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "Percentual de Desconto não pode ser Maior que 100%.")
            End If

            ' The limit on how long after emission the data may still change is checked only when
            ' the emission date parses; a false result cancels the save.
            If IsDate(ed_DtEmissao.Text) Then
                If Not Verifica_Dias_Alterar_Dados(Me, ed_DtEmissao.Text) Then
                    Exit Sub
                End If
            End If

            ' Lot expiry is checked only when the lot field is active and filled; an empty lot is
            ' caught later by the required-lot check.
            If txt_Lote.Enabled And txt_Lote.Text <> "" Then
                If Verifica_Lote_Vencido(txt_Lote.Text) Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Lote, "Lote Informado Está Vencido.")
                End If
            End If

            ' Resets this field's error with an empty message first, because the check below marks
            ' it only under a condition and a mark left from an earlier attempt would otherwise
            ' block the save.
            Provider_Erro(frm_Principal.ErrorProvider, Me.txt_VlUnitario_Moeda, "")

            ' The price in foreign currency is required only when the budget has a numeric
            ' currency code.
            If IsNumeric(frm_Orcamentos.txt_Moeda.Text) Then
                If CDbl(Me.txt_VlUnitario_Moeda.Text) <= 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, Me.txt_VlUnitario_Moeda, "O Valor Unitário Moeda deve ser Maior que Zero.")
                End If
            End If

            'Validações Final do Campo Desconto
            If Not X_Bloquear_Janela_Orcamento Then
                ' Checks the user's maximum discount only when the budget window is not locked.
                Validar_Desconto_Maximo_Saidas_Usuario()
            End If

            'Valida Motivo Produto com Valor Abaixo do Permitido
            If txt_Motivo_VlUnitario.Visible Then
                ' The motive box is shown only for prices under the allowed minimum; once visible
                ' it must hold more than blanks.
                If Trim(txt_Motivo_VlUnitario.Text) = "" Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "Motivo do Valor Unitário Abaixo do Valor Mínimo é Obrigatório.")
                End If
            End If

            If txt_Lote.Enabled Then
                If Not IsNumeric(txt_Lote.Text) Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Lote, "Código do Lote é Obrigatório.")
                End If
            End If

            If txt_Almoxarifado.Enabled Then
                If Not IsNumeric(txt_Almoxarifado.Text) Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Almoxarifado, "Código do Almoxarifado é Obrigatório.")
                End If
            End If

            '04/03/2018
            'Verifica se o Produto Duplicado está Autorizado
            Verifica_Permite_Item_Duplicado(Me.lbl_ID.Text, txt_Produto, "CD_MATERIAL", dgv_Detalhamento)

            ' The stock check compares the requested quantity with NR_ESTOQUE for this product,
            ' branch and warehouse, using the first returned row.
            If X_Valida_Estoque Then
                Dim DtEstoque As New System.Data.DataSet, NrQuantidadeTxt As String, J As Integer

                DtEstoque = Get_Estoque_Produto(txt_Produto.Text, Codigo_Filial, txt_Almoxarifado.Text)

                If DtEstoque.Tables.Count > 0 Then
                    If DtEstoque.Tables(0).Rows.Count > 0 Then

                        NrQuantidadeTxt = txt_NrQuantidade.Text

                        If Me.dgv_Detalhamento.RowCount > 0 Then

                            ' For a new item, quantities of the same product already in the grid
                            ' are added in, e.g. requesting 3 with grid rows of 2 and 4 gives 9
                            ' against the stock; an edited item is compared on its own quantity
                            ' only.
                            For J = 0 To Me.dgv_Detalhamento.RowCount - 1
                                If Not IsNumeric(Me.lbl_ID.Text) Then
                                    If Me.dgv_Detalhamento.Rows(J).Cells("CD_MATERIAL").Value = txt_Produto.Text Then
                                        NrQuantidadeTxt = CDbl(NrQuantidadeTxt) + CDbl(Me.dgv_Detalhamento.Rows(J).Cells("NR_QUANTIDADE").Value)
                                    End If
                                End If
                            Next

                        End If

                        If CDbl(NrQuantidadeTxt) > CDbl(DtEstoque.Tables(0).Rows(0).Item("NR_ESTOQUE").ToString) Then

                            MsgBox("Estoque não Disponível para a Quantidade Solicitada!" & vbCrLf &
                            "Quantidade Disponível: " & Format(CDbl(DtEstoque.Tables(0).Rows(0).Item("NR_ESTOQUE").ToString), "Standard") & vbCrLf &
                            "Quantidade Solicitada: " & Format(CDbl(NrQuantidadeTxt), "Standard"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                            ' After the warning, a numeric budget status lets its X_ALERTA_ESTOQUE
                            ' flag decide: true continues the save despite the shortage, false
                            ' stops it; with no status the save always stops.
                            If IsNumeric(frm_Orcamentos.txt_Status_Situacao.Text) Then
                                frm_Principal.st_Status.Text = "Aguarde... Validação Alerta Estoque Situação."
                                Application.DoEvents()
                                If Not CBool(Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_ALERTA_ESTOQUE", "TBL_STATUS_ORDEM_SERVICO", "CD_STATUS = " & CLng(frm_Orcamentos.txt_Status_Situacao.Text), "", "", False)) Then
                                    txt_NrQuantidade.Focus()
                                    Loading_Fim()
                                    Exit Sub
                                End If
                            Else
                                txt_NrQuantidade.Focus()
                                Loading_Fim()
                                Exit Sub
                            End If

                        End If

                    End If
                End If

            End If

            'Verifica se o Desconto Informado é Maior que o Desconto Parametrizado
            If Not Verifica_Desconto_Vendedor(frm_Orcamentos.txt_FrPagto.Text, frm_Orcamentos.txt_Vendedor.Text, txt_PrDesconto, 0) Then
                txt_PrDesconto.Text = 0
                txt_VlDesconto.Text = 0
                Formata_Campos()
                Loading_Fim()
                Exit Sub
            End If

            ' Any field still marked by the error provider stops the save and moves focus to a
            ' marked field.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!",
                       MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            Else

                'Retira a formatação para não dar erro

                Formata_Campos()

                If Variaveis.X_Permitir_Venda_Abaixo_Minimo_Condicoes_Especiais Then
                    ' Special selling conditions are looked up only when selling under the minimum
                    ' under such conditions is allowed.
                    Get_Condicao_Especial(True)
                End If

                ' The minimum-price check is skipped for promotional items and when a
                ' below-minimum motive is already required; a false result cancels the save.
                If Not X_Produto_Promocao Then
                    If Not txt_Motivo_VlUnitario.Visible Then
                        If Not Get_Valor_Minimo_Venda(True) Then
                            Exit Sub
                        End If
                    End If
                End If

                ' Checks the brand discount for the payment method; on refusal the discount field
                ' gets focus when it can take it.
                If Not Get_Desconto_Marca(Me, txt_PrDesconto.Text, frm_Orcamentos.txt_FrPagto.Text, txt_Produto.Text) Then
                    If txt_PrDesconto.Enabled Then
                        txt_PrDesconto.Focus()
                    End If
                    Exit Sub
                End If

                ' For an existing item whose stock nature code is not loaded yet, the taxes are
                ' fetched, which may fill Cod_CME before the check below.
                If IsNumeric(Me.lbl_ID.Text) Then
                    If Not IsNumeric(Cod_CME) Then

                        Call Get_Impostos()

                    End If
                End If

                frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
                Application.DoEvents()

                Loading_Inicia()

                Dim Sql As String = ""

                ' Without a numeric stock nature code the row cannot be written, so the save stops
                ' here and the loading indicator is closed.
                If Not IsNumeric(Cod_CME) Then
                    MsgBox("A Natureza de Estoque do Produto não está Configurada!" & vbCrLf &
                    "Verifique o Cadastro de Produtos [Natureza Dentro UF].", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    Loading_Fim()
                    Exit Sub
                End If

                'Prepara o Objeto de Comunicação com o Banco de Dados
                With TbOrcamentoItens

                    ' State 0 is a closed recordset. Opening it with CD_ORCAMENTO = 0 gives an
                    ' updatable, pessimistically locked recordset that is used for AddNew rather
                    ' than for reading rows.
                    If .State = 0 Then
                        Sql = "SELECT * FROM DBO.TBL_ORCAMENTOS_ITENS WHERE (CD_ORCAMENTO = 0)"
                        .Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                        Sql = String.Empty
                    Else
                        ' For a new item an open recordset is reopened the same way; for an edit
                        ' it is reused as it stands, so its current row must be the item being
                        ' edited.
                        If Not IsNumeric(Me.lbl_ID.Text) Then
                            .Close()
                            Sql = "SELECT * FROM DBO.TBL_ORCAMENTOS_ITENS WHERE (CD_ORCAMENTO = 0)"
                            .Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                            Sql = String.Empty
                        End If
                    End If

                    If Not IsNumeric(Me.lbl_ID.Text) Then

                        ' Only a new row gets the creating user and a new item number; an edit
                        ' keeps both.
                        .AddNew()

                        .Fields("CD_USUARIO").Value = Codigo_Usuario

                        ' The next item number is worked out within the budget whose code is shown
                        ' on frm_Orcamentos.
                        ed_Item.Text = Busca_MaxItem("CD_ITEM", "TBL_ORCAMENTOS_ITENS", "CD_ORCAMENTO = " & CLng(frm_Orcamentos.lbl_Cod.Text))

                        ' An insert is recorded as such for the D4 mirror call below.
                        X_Tipo_Alteracao = False

                    End If

                    ' The fields from here on are written on both insert and edit, taken from the
                    ' form and from the form-level tax and commission values.
                    .Fields("CD_ORCAMENTO").Value = ed_Orcamento.Text
                    .Fields("CD_ITEM").Value = ed_Item.Text
                    .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                    .Fields("CD_MATERIAL").Value = txt_Produto.Text
                    .Fields("DS_MATERIAL").Value = lbl_Produto.Text
                    .Fields("DS_UNIDADE").Value = lbl_Unidade.Text
                    .Fields("NR_QUANTIDADE").Value = CDbl(txt_NrQuantidade.Text)
                    .Fields("VL_UNITARIO").Value = CDbl(txt_VlUnitario.Text)
                    .Fields("VL_TOTAL").Value = CDbl(ed_VlTotal.Text)
                    .Fields("VL_DESCONTO").Value = CDbl(txt_VlDesconto.Text)
                    .Fields("PR_DESCONTO").Value = CDbl(txt_PrDesconto.Text)
                    ' Commission, stock nature and tax rates come from form-level values filled
                    ' when the product and taxes were loaded, not from text boxes.
                    .Fields("PR_COMISSAO").Value = CDbl(Pr_Comissao_Item)

                    .Fields("CD_CME").Value = Cod_CME
                    .Fields("DS_CME").Value = Ds_CME

                    .Fields("AL_ICMS").Value = CDbl(txt_AliquotaICMS.Text)
                    .Fields("AL_ICMS_SUBST").Value = CDbl(Aliquota_ICMS_ST)
                    .Fields("AL_MARGEM_SUBST").Value = CDbl(Aliquota_Margem_ST)
                    .Fields("PR_REDUCAO").Value = CDbl(Pr_Reducao_ICMS)
                    .Fields("AL_IPI").Value = CDbl(txt_AliquotaIPI.Text)

                    .Fields("NR_ALTURA_ITEM").Value = CDbl(lbl_NrAltura.Text)
                    .Fields("NR_LARGURA_ITEM").Value = CDbl(lbl_NrLargura.Text)
                    .Fields("VL_M2").Value = CDbl(lbl_NrMetro_Quadrado.Text)

                    'TESTE PARA O CAMPO M² CALCULADO
                    .Fields("VL_M2_CALCULADO").Value = CDbl(lbl_NrMetro_Quadrado_Calculado.Text)

                    '20/06/2018
                    'Campo de Auditoria de Dados M² Calculado
                    .Fields("DT_ATUALIZACAO").Value = Funcoes.Busca_DataHora_Servidor(4)

                    .Fields("VL_CUSTO_DIGITADO").Value = CDbl(txt_VlCusto.Text)
                    .Fields("VL_UNITARIO_MOEDA").Value = CDbl(Me.txt_VlUnitario_Moeda.Text)
                    .Fields("VL_TOTAL_MOEDA").Value = CDbl(Me.ed_VlTotal_Moeda.Text)
                    .Fields("AL_PIS").Value = CDbl(Al_PIS)
                    .Fields("AL_COFINS").Value = CDbl(Al_COFINS)

                    ' Optional codes are stored only when numeric; any other text, including
                    ' blank, becomes NULL.
                    If IsNumeric(txt_Lote.Text) Then
                        .Fields("CD_LOTE").Value = txt_Lote.Text
                    Else
                        .Fields("CD_LOTE").Value = DBNull.Value
                    End If

                    If IsNumeric(txt_Almoxarifado.Text) Then
                        .Fields("CD_ALMOXARIFADO").Value = txt_Almoxarifado.Text
                    Else
                        .Fields("CD_ALMOXARIFADO").Value = DBNull.Value
                    End If

                    If IsNumeric(Me.lbl_Tabela_Preco.Text) Then
                        .Fields("CD_TABELA_PRECO").Value = Me.lbl_Tabela_Preco.Text
                    Else
                        .Fields("CD_TABELA_PRECO").Value = DBNull.Value
                    End If


                    If IsNumeric(txt_Departamento.Text) Then
                        .Fields("CD_DEPARTAMENTO").Value = txt_Departamento.Text
                    Else
                        .Fields("CD_DEPARTAMENTO").Value = DBNull.Value
                    End If

                    If IsNumeric(txt_SubDepartamento.Text) Then
                        .Fields("CD_SUBDEPARTAMENTO").Value = txt_SubDepartamento.Text
                    Else
                        .Fields("CD_SUBDEPARTAMENTO").Value = DBNull.Value
                    End If

                    ' The authorizing user is written only when numeric; otherwise an edited row
                    ' keeps whatever value it had.
                    If IsNumeric(Cod_Usuario_Autorizou_Desconto) Then
                        .Fields("CD_USUARIO_AUTORIZOU_DESCONTO").Value = Cod_Usuario_Autorizou_Desconto
                    End If

                    If Promocao Is Nothing Then
                        .Fields("CD_NOME_PROMOCAO").Value = DBNull.Value
                    Else
                        If IsNumeric(Promocao.CodigoPromocao) Then
                            .Fields("CD_NOME_PROMOCAO").Value = Promocao.CodigoPromocao
                        Else
                            .Fields("CD_NOME_PROMOCAO").Value = DBNull.Value
                        End If
                    End If

                    If IsNumeric(Cod_Vendedor_Indicador) Then
                        .Fields("CD_VENDEDOR_INDICADOR").Value = Cod_Vendedor_Indicador
                    Else
                        .Fields("CD_VENDEDOR_INDICADOR").Value = DBNull.Value
                    End If

                    ' The promotion flag is stored as 0 or 1.
                    If Not X_Produto_Promocao Then
                        .Fields("X_PROMOCAO").Value = 0
                    Else
                        .Fields("X_PROMOCAO").Value = 1
                    End If

                    ' A missing promotion is replaced by an empty instance so the date reads below
                    ' do not hit Nothing; the new instance stays in the field afterwards.
                    If Promocao Is Nothing Then
                        Promocao = New Promocao
                    End If

                    ' Dates are written only when they parse; otherwise NULL.
                    If IsDate(txt_DtEntrega.Text) Then
                        .Fields("DT_ENTREGA").Value = txt_DtEntrega.Text
                    Else
                        .Fields("DT_ENTREGA").Value = DBNull.Value
                    End If

                    '14/03/2018
                    If IsDate(Promocao.DataInicio) Then
                        .Fields("DT_INICIO_PROMOCAO").Value = Promocao.DataInicio
                    Else
                        .Fields("DT_INICIO_PROMOCAO").Value = DBNull.Value
                    End If

                    If IsDate(Promocao.DataFim) Then
                        .Fields("DT_FIM_PROMOCAO").Value = Promocao.DataFim
                    Else
                        .Fields("DT_FIM_PROMOCAO").Value = DBNull.Value
                    End If

                    If Trim(txt_OBS.Text) <> "" Then
                        .Fields("DS_OBS").Value = txt_OBS.Text
                    Else
                        .Fields("DS_OBS").Value = DBNull.Value
                    End If

                    If Trim(txt_Motivo_VlUnitario.Text) <> "" Then
                        .Fields("DS_MOTIVO_VL_UNITARIO").Value = txt_Motivo_VlUnitario.Text
                    Else
                        .Fields("DS_MOTIVO_VL_UNITARIO").Value = DBNull.Value
                    End If

                    '08/01/2018
                    If Trim(lbl_PrDesconto_Cascata.Text) <> "" Then
                        .Fields("DS_DESCONTO_CASCATA").Value = lbl_PrDesconto_Cascata.Text
                    Else
                        .Fields("DS_DESCONTO_CASCATA").Value = DBNull.Value
                    End If

                    ' Commits the insert or edit; if it fails, the Catch cancels the pending
                    ' change.
                    .Update()

                End With

                frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

                ' After an insert, lbl_ID gets the new identity, so the next save of this form
                ' takes the edit path; both paths re-locate the item by its item number.
                If Not IsNumeric(Me.lbl_ID.Text) Then
                    Me.lbl_ID.Text = Busca_Identity("TBL_ORCAMENTOS_ITENS")
                    Codigo_Pesquisado = CLng(Me.ed_Item.Text)
                    Localizar()
                Else
                    Codigo_Pesquisado = CLng(Me.ed_Item.Text)
                    Localizar()
                End If

                ' Reapplies the payment-method discount to the whole budget, e.g. 1000 in products
                ' at 5% gives a header discount of 50; a percentage of 0 leaves the header as it
                ' is.
                If X_Usa_Desconto_Valor Then
                    Dim PrDesconto As String = Get_Desconto_Valor_Forma_Pagamento(Me, frm_Orcamentos.txt_FrPagto.Text, Me.ed_TotalVl_Produtos.Text)
                    Dim VlDesconto As String = "0"

                    If CDbl(PrDesconto) > 0 Then
                        VlDesconto = CDbl(Me.ed_TotalVl_Produtos.Text) * (CDbl(PrDesconto) / 100)

                        Dim CmdDesconto As New ADODB.Command
                        CmdDesconto.ActiveConnection = CnBanco
                        CmdDesconto.CommandText = "UPDATE DBO.TBL_ORCAMENTOS SET VL_DESCONTO = ?,  PR_DESCONTO = ?  WHERE CD_ORCAMENTO = ?"
                        CmdDesconto.Parameters.Append(CmdDesconto.CreateParameter("VL_DESCONTO", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, , CDbl(VlDesconto)))
                        CmdDesconto.Parameters.Append(CmdDesconto.CreateParameter("PR_DESCONTO", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, , CDbl(PrDesconto)))
                        CmdDesconto.Parameters.Append(CmdDesconto.CreateParameter("CD_ORCAMENTO", DataTypeEnum.adBigInt, ParameterDirectionEnum.adParamInput, , Me.ed_Orcamento.Text))
                        CmdDesconto.Execute()

                        frm_Orcamentos.txt_VlDesconto.Text = VlDesconto
                        frm_Orcamentos.txt_PrDesconto.Text = PrDesconto

                        ' Requeries the totals recordset so it reflects the header discount just
                        ' written.
                        TbOrcamento_Total.Requery()
                    End If

                End If

                ' Recalculates the taxes for this item once the row and the header discount are
                ' stored.
                Call Regra_Calculo_Impostos(Me, Me.ed_Orcamento.Text, Me.ed_Item.Text, 5)

                'Atualiza Valores dos Totais dos itens
                Carrega_Totais_Itens()

                'Grava Tabela Espelho D4 Tipo Inclusao/Alteração Registro Item
                'A Correta é de Tipo Alteração [Incluir um Campo para o Tipo] dessa forma permite mais de uma alteração no Item
                Atualiza_Registro_D4(Me.ed_Orcamento.Text, Me.ed_Item.Text, "ORCAMENTO_ITEM", X_Tipo_Alteracao, If(X_Tipo_Alteracao, 1, 0))

                ' Resets the flag so the next save starts as an insert unless something sets it
                ' again.
                X_Tipo_Alteracao = False

                ' Hashes are recomputed last, after every write to the header and items, so they
                ' match the final stored rows.
                Procedures.GravarMD5($"CD_ORCAMENTO = {CLng(ed_Orcamento.Text)}", "TBL_ORCAMENTOS", "")

                Procedures.GravarMD5($"CD_ORCAMENTO = {CLng(ed_Orcamento.Text)}", "TBL_ORCAMENTOS_ITENS", "")

                If Variaveis.X_Novo_Registro_Item Then
                    ' When set, sends the new-record key to start the next item straight away.
                    SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
                End If

                st_Status.Text = "Pronto."

            End If

        Catch ex As Exception
            ' State 1 is an open recordset; a pending AddNew or edit is cancelled so the next save
            ' does not find the recordset mid-edit.
            If TbOrcamentoItens.State = 1 AndAlso TbOrcamentoItens.EditMode <> EditModeEnum.adEditNone Then
                TbOrcamentoItens.CancelUpdate()
            End If
            ' Reports the error together with the name of the routine where it happened.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region


End Class

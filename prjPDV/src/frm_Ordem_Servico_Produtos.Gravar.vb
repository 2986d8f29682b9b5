' Saves one product line of a service order from this form into TBL_ORDEM_SERVICO_ITENS through
' the shared ADODB recordset TbOrdem_ServicoItens. Gravar first refuses orders whose DAV was
' already printed, zeroes any header discount, flags field errors on the main form's
' ErrorProvider, and then checks minimum price and stock. After that it fills and updates the
' recordset, adding a row when lbl_ID is not numeric and otherwise editing the row already loaded.
' Once saved, it logs the change for D4, reloads the item with Localizar, may rewrite the
' observation by rule, refreshes MD5 hashes and totals, and prepares the next entry.
Imports ADODB
Imports System.Data
Imports System.Data.SqlClient
Imports System.ComponentModel.DataAnnotations
Imports System.Linq
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Entities

Partial Public Class frm_Ordem_Servico_Produtos
    Inherits System.Windows.Forms.Form


    '>------0--------0--------------0

    Private Sub Gravar(ByVal Comando As Byte)

        ' CLng(ed_Ordem.Text) is used throughout, so an empty or non-numeric order number throws
        ' here and ends up in the Catch block.
        Try
            'Verifica se o DAV-OS já foi impresso:
            If Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & CLng(ed_Ordem.Text), "", "", False) Then
                ' Busca_Campo_Tabela reads X_IMPRIMIU_DAV for this order, and a true result blocks
                ' any change to its items.
                MsgBox("DAV-OS Já Impresso Anteriormente Por ECF! Impossível Alterar.", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' This check runs after the printed-DAV check, so a printed order shows its warning
            ' even when saving is disabled.
            If btn_Salvar.Enabled = False Then Exit Sub

            '                           'Evento do Botao para validar a Tela de Acordo com as Informações dos Campos.
            SendKeys.Send("{TAB}")
            '                           'By Design, the Click event occurs before the Leave event and the Validating event of the control with focus, when the validated button is clicked.

            '                           'Formata os Campos. 
            Formata_Campos()

            'Verifica se Existe Algum Desconto:
            If Verifica_Desconto() Then
                frm_Principal.st_Status.Text = "Aguarde... Zerando Descontos."
                Application.DoEvents()

                ' Header discounts are cleared straight in the database before the item is
                ' validated, so they stay zeroed even if a later check aborts the save.
                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET VL_DESCONTO = 0, PR_DESCONTO = 0 WHERE CD_ORDEM = " & CLng(ed_Ordem.Text))
                ' Each direct SQL change to the order tables is followed by GravarMD5 with the
                ' same CD_ORDEM filter.
                GravarMD5(String.Format("CD_ORDEM = {0}", CLng(ed_Ordem.Text)), "TBL_ORDEM_SERVICO", "")

                ' The header form's discount boxes are cleared only when that form opened this
                ' one, so the screen shows the same zeros as the database.
                If frm_Chamou_Item = "frm_Ordem_Servico" Then
                    frm_Ordem_Servico.txt_VlDesconto.Text = "0,00"
                    frm_Ordem_Servico.txt_PrDesconto.Text = "0,00"
                End If

            End If


            ' The checks below only mark controls on the ErrorProvider and do not stop the save on
            ' their own. The single check before the minimum-price validation decides whether to
            ' abort.
            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()

            'Valida os Campos Obrigatórios:
            If Not IsNumeric(txt_Produto.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Código do Produto é Obrigatório.")
            End If
            If Not IsNumeric(txt_Tecnico.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Tecnico, "Código do Técnico é Obrigatório.")
            End If
            ' The box text is converted to a number for the comparison, so both zero and negative
            ' values get flagged.
            If txt_VlUnitario.Text <= 0 Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "O Valor Unitário deve ser Maior que Zero.")
            End If
            If txt_NrQuantidade.Text <= 0 Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_NrQuantidade, "A Quantidade deve ser Maior que Zero.")
            End If

            'Verifica Se Pode Continuar a Operacao:
            If IsDate(frm_Ordem_Servico.txt_DtEmissao.Text) Then
                ' This check runs only when the header has a valid emission date. A False result
                ' leaves without any message from this method.
                If Not Procedures.Verifica_Dias_Alterar_Dados(Me, frm_Ordem_Servico.txt_DtEmissao.Text) Then
                    Exit Sub
                End If
            End If

            ' Clearing the error on the currency unit-price box keeps an old error from blocking
            ' the save at the ErrorProvider check below.
            Provider_Erro(frm_Principal.ErrorProvider, txt_Vl_Unitario_Moeda, "")

            'Valida os desconto de acordo com o Usuario.
            Validar_Desconto_Maximo_Saidas_Usuario()

            ' The reason box is only visible when a reason is required, and then it must not be
            ' blank.
            If txt_Motivo_VlUnitario.Visible Then
                If Trim(txt_Motivo_VlUnitario.Text) = "" Then
                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "Motivo do Valor Unitário Abaixo do Valor Mínimo é Obrigatório.")
                End If
            End If

            'Verifica se Permite Item DUplicado:
            Funcoes.Verifica_Permite_Item_Duplicado(lbl_ID.Text, txt_Produto, "CD_MATERIAL", dgv_Detalhamento)

            ' Agenda notes need a delivery date, so the date becomes mandatory only while this
            ' option is on.
            If X_Gerar_Anotacao_Agenda_Compromisso_Individual_Produto_Data_Entrega = True Then
                If Not IsDate(txt_DtEntrega.Text) Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_DtEntrega, "A Data de Entrega é Obrigatório.")
                End If
            End If

            ' Any control still flagged stops the save, and focus moves to a flagged control.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", vbExclamation + vbOKOnly, My.Application.Info.Title)
                Procedures.Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            'Validação do Cliente:
            If X_Produto_Promocao = False Then
                ' The minimum-price check is skipped for promotional items and when the reason box
                ' is visible, since the typed reason stands in for it. A False result from
                ' Get_Valor_Minimo_Venda(True) aborts.
                If txt_Motivo_VlUnitario.Visible = False Then
                    If Get_Valor_Minimo_Venda(True) = False Then
                        Exit Sub
                    End If
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            Application.DoEvents()

            'Inicia Rotina de Gravação:
            Loading_Inicia()

            'Verifica a Tecla de Validação do Estoque:
            If X_Valida_Estoque = True Then
                ' The quantity is held as text and summed through CDbl, because the grid cells and
                ' the textbox both hold loosely typed values.
                Dim Quantidade_Solicitada As String

                Dim qr_Estoque_Produto As New DataSet

                qr_Estoque_Produto = Get_Estoque_Produto(txt_Produto.Text, CStr(Codigo_Filial), "")

                ' When no stock row comes back, no stock check is made and the save goes ahead.
                If qr_Estoque_Produto.Tables.Count > 0 Then
                    If qr_Estoque_Produto.Tables(0).Rows.Count > 0 Then

                        Quantidade_Solicitada = txt_NrQuantidade.Text

                        'Soma as Quantidades Existentes do DataGrid:
                        If dgv_Detalhamento.RowCount > 0 Then
                            ' Only a new item, where lbl_ID is not numeric, adds the grid
                            ' quantities of the same product. For example, typing 3 while the grid
                            ' holds 2 of that product, with NR_ESTOQUE at 4, gives 5 > 4, so the
                            ' save is refused. An edit compares only the typed quantity.
                            For i_Aux As Integer = 0 To dgv_Detalhamento.RowCount - 1
                                If IsNumeric(lbl_ID.Text) = False Then
                                    If dgv_Detalhamento.Rows(i_Aux).Cells("CD_MATERIAL").Value = txt_Produto.Text Then

                                        Quantidade_Solicitada = CStr(CDbl(Quantidade_Solicitada) + CDbl(dgv_Detalhamento.Rows(i_Aux).Cells("NR_QUANTIDADE").Value))

                                    End If
                                End If
                            Next
                        End If

                        ' Only the first stock row's NR_ESTOQUE is compared.
                        If CDbl(Quantidade_Solicitada) > CDbl(qr_Estoque_Produto.Tables(0).Rows(0)("NR_ESTOQUE").ToString) Then
                            MsgBox("Estoque não Disponível para a Quantidade Solicitada!" & vbNewLine &
                                   "Quantidade Disponível: " & Format(CDbl(qr_Estoque_Produto.Tables(0).Rows(0)("NR_ESTOQUE").ToString), "Standard") & vbNewLine &
                                   "Quantidade Solicitada: " & Format(CDbl(Quantidade_Solicitada), "Standard"),
                                   vbExclamation + vbOKOnly, My.Application.Info.Title)
                            txt_NrQuantidade.Focus()
                            ' The loading indicator started by Loading_Inicia is closed before
                            ' leaving on a stock failure.
                            Loading_Fim()
                            Exit Sub
                        End If

                    End If
                End If

            End If

            Dim Sql As String = ""

            With TbOrdem_ServicoItens

                ' Filtering on CD_ORDEM = 0 opens an empty, editable recordset that still carries
                ' the table's columns for AddNew. The cursor is dynamic and uses pessimistic
                ' locking.
                If .State = ADODB.ObjectStateEnum.adStateClosed Then
                    Sql = "SELECT * FROM DBO.TBL_ORDEM_SERVICO_ITENS WHERE (CD_ORDEM = 0)"
                    .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                    Sql = String.Empty
                Else
                    ' On an edit the open recordset is left positioned on the row loaded earlier,
                    ' so the assignments below overwrite that row. A new item reopens the
                    ' recordset empty.
                    If IsNumeric(lbl_ID.Text) = False Then
                        .Close()
                        Sql = "SELECT * FROM DBO.TBL_ORDEM_SERVICO_ITENS WHERE (CD_ORDEM = 0)"
                        .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                        Sql = String.Empty
                    End If
                End If

                ' This flag is reset on every save and set only after AddNew. It decides at the
                ' end whether to start a new item or reload the current one.
                X_Novo_Registro_Item = False

                If IsNumeric(lbl_ID.Text) = False Then
                    .AddNew()
                    ' CD_USUARIO is written only when the row is created, while CD_USUARIOAT below
                    ' is written on every save.
                    .Fields("CD_USUARIO").Value = Codigo_Usuario

                    'Calcula o Numero do Item:
                    ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "TBL_ORDEM_SERVICO_ITENS", "CD_ORDEM = " & CLng(ed_Ordem.Text))

                    X_Novo_Registro_Item = True

                End If

                .Fields("CD_ORDEM").Value = ed_Ordem.Text
                .Fields("CD_ITEM").Value = ed_Item.Text

                .Fields("CD_USUARIOAT").Value = Codigo_Usuario

                .Fields("CD_MATERIAL").Value = txt_Produto.Text
                .Fields("CD_TECNICO").Value = txt_Tecnico.Text

                .Fields("DS_MATERIAL").Value = lbl_Produto.Text
                .Fields("DS_UNIDADE").Value = lbl_Unidade.Text

                ' CDbl throws on non-numeric text. The Catch block then cancels the pending AddNew
                ' or edit.
                .Fields("NR_QUANTIDADE").Value = CDbl(txt_NrQuantidade.Text)
                .Fields("VL_UNITARIO").Value = CDbl(txt_VlUnitario.Text)
                .Fields("VL_TOTAL").Value = CDbl(ed_VlTotal.Text)


                .Fields("VL_DESCONTO").Value = CDbl(txt_VlDesconto.Text)
                .Fields("PR_DESCONTO").Value = CDbl(txt_PrDesconto.Text)


                'Comissões:
                .Fields("PR_COMISSAO").Value = CDbl(txt_PrComissao.Text)

                'Data de Entrega:
                If IsDate(txt_DtEntrega.Text) Then
                    .Fields("DT_ENTREGA").Value = txt_DtEntrega.Text
                Else
                    ' Empty optional fields are written as DBNull, so an edit clears any value
                    ' stored earlier. The same pattern applies to every optional column below.
                    .Fields("DT_ENTREGA").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_Marca.Text) Then
                    .Fields("CD_MARCA").Value = txt_Marca.Text
                Else
                    .Fields("CD_MARCA").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_Modelo.Text) Then
                    .Fields("CD_MODELO").Value = txt_Modelo.Text
                Else
                    .Fields("CD_MODELO").Value = System.DBNull.Value
                End If

                If IsNumeric(lbl_Tabela_Preco.Text) Then
                    .Fields("CD_TABELA_PRECO").Value = lbl_Tabela_Preco.Text
                Else
                    .Fields("CD_TABELA_PRECO").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_Departamento.Text) Then
                    .Fields("CD_DEPARTAMENTO").Value = txt_Departamento.Text
                Else
                    .Fields("CD_DEPARTAMENTO").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_SubDepartamento.Text) Then
                    .Fields("CD_SUBDEPARTAMENTO").Value = txt_SubDepartamento.Text
                Else
                    .Fields("CD_SUBDEPARTAMENTO").Value = System.DBNull.Value
                End If

                If Trim(txt_OBS.Text) <> "" Then
                    .Fields("DS_OBS").Value = txt_OBS.Text
                Else
                    .Fields("DS_OBS").Value = System.DBNull.Value
                End If

                If Trim(txt_Motivo_VlUnitario.Text) <> "" Then
                    .Fields("DS_MOTIVO_VL_UNITARIO").Value = txt_Motivo_VlUnitario.Text
                Else
                    .Fields("DS_MOTIVO_VL_UNITARIO").Value = System.DBNull.Value
                End If

                If X_Produto_Promocao = False Then
                    .Fields("X_PROMOCAO").Value = 0
                Else
                    .Fields("X_PROMOCAO").Value = 1
                End If

                ' The currency value columns are assigned only when the text is numeric. Otherwise
                ' an edited row keeps whatever value it already holds.
                If IsNumeric(txt_Vl_Unitario_Moeda.Text) Then
                    .Fields("VL_UNITARIO_MOEDA").Value = CDbl(txt_Vl_Unitario_Moeda.Text)
                End If

                If IsNumeric(ed_Vl_Total_Item_Moeda.Text) Then
                    .Fields("VL_TOTAL_MOEDA").Value = CDbl(ed_Vl_Total_Item_Moeda.Text)
                End If

                'Promoções:
                If Promocao Is Nothing Then Promocao = New Promocao

                If IsNumeric(Promocao.CodigoPromocao) Then
                    ' The Promocao object is created empty when missing, so these reads never hit
                    ' Nothing, and an empty promotion leaves the three promotion columns DBNull.
                    .Fields("CD_NOME_PROMOCAO").Value = Promocao.CodigoPromocao
                Else
                    .Fields("CD_NOME_PROMOCAO").Value = System.DBNull.Value
                End If

                If IsDate(Promocao.DataInicio) Then
                    .Fields("DT_INICIO_PROMOCAO").Value = Promocao.DataInicio
                Else
                    .Fields("DT_INICIO_PROMOCAO").Value = System.DBNull.Value
                End If

                If IsDate(Promocao.DataFim) Then
                    .Fields("DT_FIM_PROMOCAO").Value = Promocao.DataFim
                Else
                    .Fields("DT_FIM_PROMOCAO").Value = System.DBNull.Value
                End If

                .Fields("VL_CUSTO_MEDIO").Value = Busca_Valor_Custo_Medio()

                'Valores da Moeda:
                If IsNumeric(txt_Vl_Unitario_Moeda.Text) Then .Fields("VL_UNITARIO_MOEDA").Value = CDbl(txt_Vl_Unitario_Moeda.Text)
                If IsNumeric(ed_Vl_Total_Item_Moeda.Text) Then .Fields("VL_TOTAL_MOEDA").Value = CDbl(ed_Vl_Total_Item_Moeda.Text)

                'De-Para da D4:
                .Fields("DT_ATUALIZACAO").Value = Funcoes.Busca_DataHora_Servidor(4)

                ' Update writes the new or edited row. A failure is caught, and the pending change
                ' is cancelled.
                .Update()

                'Atualiza Registro D4:
                If IsNumeric(lbl_ID.Text) = False Then
                    ' False marks an insert and True an edit. The flag is passed to
                    ' Atualiza_Registro_D4 together with the matching 0 or 1.
                    X_Tipo_Alteracao = False
                Else
                    X_Tipo_Alteracao = True
                End If

                Funcoes.Atualiza_Registro_D4(ed_Ordem.Text, ed_Item.Text, "ORDEM_SERVICO_ITEM", X_Tipo_Alteracao, If(X_Tipo_Alteracao, 1, 0))

            End With


            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            If X_Gerar_Anotacao_Agenda_Compromisso_Individual_Produto_Data_Entrega = True Then
                ' If the agenda note fails, the method returns before the reload, the MD5 refresh,
                ' the totals and the new-entry setup.
                If Gravar_Anotacao_Agenda_Produto_Individual(txt_Produto.Text) = False Then
                    Exit Sub
                End If
            End If

            'Recarrega o Registro Gravado:
            If IsNumeric(lbl_ID.Text) = False Then
                ' After Update the recordset exposes the new row's CD_ID. Storing it in lbl_ID
                ' makes the rest of this save treat the item as existing.
                lbl_ID.Text = TbOrdem_ServicoItens.Fields("CD_ID").Value
                Codigo_Pesquisado = ed_Item.Text

                Localizar()

            Else
                Codigo_Pesquisado = ed_Item.Text

                Localizar()
            End If

            'Valida a Regra OS dos Itens:
            If Trim(Ds_Regra_OS) <> "" Then

                Dim Ds_OBS As String
                ' Get_Regra_OBS_Ordem_Itens builds the observation text from the rule in
                ' Ds_Regra_OS for this order and item.
                Ds_OBS = Funcoes.Get_Regra_OBS_Ordem_Itens(ed_Ordem.Text, ed_Item.Text, txt_OBS.Text, Ds_Regra_OS)

                If Trim(Ds_OBS) <> "" Then
                    'Para Caso Usuario Digite "Endereço do Cliente" E Já Tenha Regra Ira Adicionar no Campo N Sei Quantas Vezes.
                    If txt_OBS.Text.IndexOf(Ds_OBS) < 0 Then
                        ' The question is asked only when the rule text is not already contained
                        ' in the observation, so repeated saves do not append it again.
                        If MsgBox("Atualizar Observações de Acordo com a Regra?", CType(vbYesNo + vbQuestion + vbDefaultButton2, MsgBoxStyle), My.Application.Info.Title) = MsgBoxResult.Yes Then

                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações."
                            Application.DoEvents()

                            ' Single quotes are doubled because the text is concatenated into the
                            ' SQL literal.
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO_ITENS SET DS_OBS = '" & Replace(Ds_OBS, "'", "''") & "' WHERE CD_ORDEM = " & CLng(ed_Ordem.Text) & " AND CD_ITEM = " & CLng(ed_Item.Text))
                            ' The rewritten observation is logged to D4 as an alteration (True,
                            ' 1), just like an edit.
                            Funcoes.Atualiza_Registro_D4(ed_Ordem.Text, ed_Item.Text, "ORDEM_SERVICO_ITEM", True, 1)

                            Codigo_Pesquisado = ed_Item.Text

                            Localizar()

                        End If
                    End If
                End If
            End If

            ' Both hashes are rewritten after every change to the header and its items, including
            ' the optional observation update.
            GravarMD5(String.Format("CD_ORDEM = {0}", CLng(ed_Ordem.Text)), "TBL_ORDEM_SERVICO", "")
            GravarMD5(String.Format("CD_ORDEM = {0}", CLng(ed_Ordem.Text)), "TBL_ORDEM_SERVICO_ITENS", "")

            st_Status.Text = "Aguarde... Gerando Contabilização do Lançamento."
            Application.DoEvents()

            'Carrega os Totais do Pedido:
            Carrega_Totais_Itens()

            'Gera Novo Registro:
            If X_Novo_Registro_Item = True Then
                ' A newly added item clears the form for the next entry, while an edit reloads the
                ' same item through Codigo_Pesquisado and Localizar.
                Novo(1)
            Else
                Codigo_Pesquisado = ed_Item.Text
                Localizar()
            End If

            ' When Pr_Comissao_Vendedor compares greater than "0,00", it is copied back into the
            ' commission box for the next entry.
            If Pr_Comissao_Vendedor > "0,00" Then
                txt_PrComissao.Text = Pr_Comissao_Vendedor
            End If

            st_Status.Text = "Pronto."

            Exit Sub

        Catch Ex As Exception
            ' State 1 is an open recordset. Any pending AddNew or edit is cancelled here so the
            ' shared recordset is not left mid-edit for the next save.
            If TbOrdem_ServicoItens.State = 1 AndAlso TbOrdem_ServicoItens.EditMode <> ADODB.EditModeEnum.adEditNone Then TbOrdem_ServicoItens.CancelUpdate()
            ' The message carries the method name so the error source shows up in Trata_Erros.
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

End Class

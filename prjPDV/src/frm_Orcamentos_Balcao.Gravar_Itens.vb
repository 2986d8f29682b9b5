' Saves one line of a counter quote from the form's item fields, as a material row in
' TBL_ORCAMENTOS_ITENS or as a service row in TBL_ORCAMENTOS_SERVICOS, depending on the product's
' X_SERVICO flag. Gravar_Itens first makes sure a quote header exists and zeroes the header
' discount. It then validates the item through the shared ErrorProvider, checks stock, minimum
' price and brand discount, and opens the form-level ADODB recordset TbItens on the matching
' table. A non-numeric lbl_ID means a new row is added with AddNew; a numeric one means the row
' for lbl_Cod and ed_Item is reopened and edited. After Update it refreshes totals, reapplies the
' header discount, recalculates taxes, reloads the grid and clears the item discount fields, so
' lbl_Cod, lbl_ID, ed_Item, TbItens and TbCabecalho are state it shares with the rest of the form.
Imports Pririro
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Design
Imports Mivorio.Orcamento
Imports Mivorio.SuporteOnline
Imports Mivorio.EnviaEmail

Imports System.Reflection
Imports System.Net.Mail
Imports Mivorio.Empresarial.Design.ViewModels.Admin
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Mivorio.SATCFe

Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Comando only matters near the end: with the default 0 the method calls Novo_Itens(0) and
    ''' clears Variaveis.txt_DescCampo after saving, and any other value skips that step.
    ''' </summary>
    Private Sub Gravar_Itens(Optional ByVal Comando As Byte = 0)

        ' Every failure, including CDbl on text that is not a number, lands in the Catch below and
        ' is not rethrown, so callers never see an exception from this method.
        Try
            ''# se não existir orçamento comanda a gravação do cabeçalho
            If IsNumeric(Me.lbl_Cod.Text) = False Then
                ' Items need a quote code to point to, so the header is saved first; if Gravar(0)
                ' does not leave a number in lbl_Cod the item is not saved.
                Call Gravar(0)
                If Not IsNumeric(Me.lbl_Cod.Text) Then Exit Sub
            End If

            ' A disabled save button ends the method silently, even when the header was just
            ' created by the call above.
            If Not Me.btn_Salvar.Enabled Then Exit Sub


            Dim SQL As String

            If IsNumeric(lbl_Cod.Text) Then

                ' The header discount is reset on every item save because it depends on the
                ' product total that this save changes; it is rebuilt further down from the
                ' payment form or from txt_PrDesconto.
                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET VL_DESCONTO = 0, PR_DESCONTO = 0 WHERE CD_ORCAMENTO = " & Me.lbl_Cod.Text)
                ' After each direct write to a quote table, GravarMD5 is called with a where
                ' clause that covers exactly the rows just changed, and the same pattern repeats
                ' below.
                Call Procedures.GravarMD5(String.Format("CD_ORCAMENTO = {0}", Me.lbl_Cod.Text), "TBL_ORCAMENTOS", "")
                ' The form works with comma decimals, so the screen fields are set to "0,00" to
                ' match the database and keep later CDbl reads consistent.
                txt_VlDesconto.Text = "0,00" : txt_PrDesconto.Text = "0,00"

                ' Requery reloads the header recordset so it reflects the discount that was just
                ' zeroed.
                Me.TbCabecalho.Requery()

            End If

            ''#valida dos campos obrigatórios
            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            ' DoEvents lets the status bar repaint before the lookups that follow block the UI
            ' thread.
            System.Windows.Forms.Application.DoEvents()

            ' These checks only flag fields on the shared ErrorProvider and do not stop; all flags
            ' are gathered and judged together by Verifica_ErrorProvider further down.
            If Not IsNumeric(Me.txt_Produto.Text) Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Produto, "Código do Produto é Obrigatório.")
            End If

            ' CDbl reads the text in the current culture, so "12,50" becomes 12.5, and text that
            ' is not a number throws into the Catch.
            If CDbl(Me.txt_VlUnitario.Text) <= 0 Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_VlUnitario, "O Valor Unitário deve ser Maior que Zero.")
            End If

            If CDbl(Me.txt_NrQuantidade.Text) <= 0 Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_NrQuantidade, "A Quantidade deve ser Maior que Zero.")
            End If

            If Not IsNumeric(Me.txt_Vendedor.Text) Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Vendedor, "Código do Vendedor é Obrigatório.")
            End If

            ' A discount equal to the total passes; only a larger one is flagged, so with a total
            ' of 100 a discount of 120 is rejected.
            If CDbl(Me.txt_VlDesconto_Item.Text) > CDbl(Me.ed_VlTotal.Text) Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_VlDesconto_Item, "Valor do Desconto não pode ser Maior que o Valor Total.")
            End If

            ' Exactly 100 percent is allowed; only values above it are flagged.
            If CDbl(Me.txt_PrDesconto_Item.Text) > 100 Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_PrDesconto_Item, "Percentual de Desconto não pode ser Maior que 100%.")
            End If

            ''# Faz validação de desconto máximo e tipo de pagamento.
            Call Me.Validar_Desconto_Maximo_Saidas_Usuario()

            ''#valida a necessidade do motivo quando o produto for vendido abaixo do valor de custo
            If Me.txt_Motivo_VlUnitario.Visible Then
                ' The reason is required only while its text box is visible; an all-blank entry
                ' counts as empty because of Trim.
                If Trim(Me.txt_Motivo_VlUnitario.Text) = "" Then
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Motivo_VlUnitario, "Motivo do Valor Unitário Abaixo do Valor Mínimo é Obrigatório.")
                End If
            End If

            ''#Verifica se já existe este item cadastrado
            Call Funcoes.Verifica_Permite_Item_Duplicado(Me.lbl_ID.Text, Me.txt_Produto, "CD_MATERIAL", Me.dgv_Detalhamento)


            ' When the seller's discount check fails, the item discount is set back to zero and
            ' reformatted and the item is not saved, so the user must save again without that
            ' discount.
            If Not Funcoes.Verifica_Desconto_Vendedor(Me.txt_FrPagto.Text, Me.txt_Vendedor.Text, Me.txt_PrDesconto_Item, 0) Then
                Me.txt_PrDesconto_Item.Text = 0
                Me.txt_VlDesconto_Item.Text = 0
                Call Formata_Campos()

                Exit Sub
            End If

            ' The packing type is only required while its field is enabled.
            If Me.txt_Tipo_Embalagem.Enabled Then
                If Not IsNumeric(Me.txt_Tipo_Embalagem.Text) Then
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Tipo_Embalagem, "Código do Tipo de Embalagem é Obrigatório.")
                End If
            End If

            ''#Verifica se existe campos para organização
            If Funcoes.Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                ' Any field still flagged on the ErrorProvider blocks the save: the user is
                ' warned, focus moves to a flagged field and nothing is written.
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Procedures.Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            ' Formatting runs before the checks below, so they see the normalized text; unlike the
            ' earlier checks, these return at once.
            Call Formata_Campos()

            ''#verifica a quantidade no item não pode ser 0 [zero]
            If CDbl(Me.txt_NrQuantidade.Text) <= 0 Then
                ' Quantity is checked again after formatting, and a value of zero or less stops
                ' the save immediately.
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_NrQuantidade, "A Quantidade deve ser Maior que Zero.")
                Exit Sub
            End If

            ''#Valida Valore Unitário não pode ser ZERO
            If CDbl(Me.txt_VlUnitario.Text) <= 0 Then
                ' Unit price is checked again the same way, stopping at zero or less.
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_VlUnitario, "O Valor Unitário deve ser Maior que Zero.")
                Exit Sub
            End If


            ''#Valida Valor Total não pode ser ZERO
            If CDbl(Me.ed_VlTotal.Text) <= 0 Then
                ' The line total must also be positive after formatting, or the item is not saved.
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.ed_VlTotal, "O Valor Total deve ser Maior que Zero.")
                Exit Sub
            End If

            ' Busca_Natureza gives the default stock nature code; for materials a tax grid row
            ' found later can replace it, while for services it is final.
            Dim Cod_Natureza_Saida_CME As String = Busca_Natureza()
            Dim Nome_Natureza_Saida As String = ""
            ' The tax rates are kept as strings that default to "0", so a material with no tax
            ' grid row is saved with zero reduction, margin and ICMS ST.
            Dim razaoReducao As String = "0"
            Dim razaoMargemLucro As String = "0"
            Dim razaoAliquotaIcms As String = "0"
            Dim razaoAliquotaIcmsSub As String = "0"

            Dim X_SERVICO As Boolean

            frm_Principal.st_Status.Text = "Aguarde... Verificando Tipo de Produto."
            System.Windows.Forms.Application.DoEvents()
            ' The lookup result is converted implicitly to Boolean; it selects the branch, the
            ' target table and the table name given to GravarMD5 after both branches.
            X_SERVICO = Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, "", "X_SERVICO", "TBL_MATERIAIS", "CD_MATERIAL = " & Me.txt_Produto.Text, "", "", False)
            ' The client label is expected to end with the two-letter state, as in "CLIENTE X -
            ' SP" giving "SP"; this value feeds the tax grid lookup.
            Dim Estado_Cliente As String = Strings.Right(lbl_Cliente.Text, 2)

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            System.Windows.Forms.Application.DoEvents()

            If Not X_SERVICO Then 'Materiais

                ' Stock is only checked when X_Valida_Estoque is on, and only for materials.
                If Me.X_Valida_Estoque Then
                    ''#Verifica se tem estoque disponível
                    Dim Ds_Estoque As New DataSet
                    Ds_Estoque = Funcoes.Get_Estoque_Produto(Me.txt_Produto.Text, Variaveis.Codigo_Filial, "")

                    If Ds_Estoque.Tables.Count > 0 Then
                        If Ds_Estoque.Tables(0).Rows.Count > 0 Then
                            ' For a new item, the requested quantity is added to what the grid
                            ' already holds for the same product; when editing, lbl_ID is numeric,
                            ' so nothing is added and only the edited quantity is compared.
                            Dim NrQtd_Total As String = Me.txt_NrQuantidade.Text
                            Dim i As Integer

                            ''#se for uma inclusâo de item ou alteraão verifica a quantidade total para o produto selecionado
                            If Me.dgv_Detalhamento.RowCount > 0 Then
                                For i = 0 To Me.dgv_Detalhamento.RowCount - 1
                                    'Inclusão
                                    If Not IsNumeric(Me.lbl_ID.Text) Then
                                        If Me.dgv_Detalhamento.Rows(i).Cells("CD_MATERIAL").Value = Me.txt_Produto.Text Then
                                            ' Example: the grid already has 4 units of the product
                                            ' and 7 more are requested, so NrQtd_Total becomes 11
                                            ' and is compared with the stock figure.
                                            NrQtd_Total = CDbl(NrQtd_Total) + CDbl(Me.dgv_Detalhamento.Rows(i).Cells("NR_QUANTIDADE").Value)
                                        End If
                                    End If
                                Next
                            End If


                            ''#se não tiver quantidade disponível e não for estoque negativo.
                            If CDbl(NrQtd_Total) > CDbl(Ds_Estoque.Tables(0).Rows(0).Item("NR_ESTOQUE").ToString) Then
                                ' Only the first row's NR_ESTOQUE is used; with 10 in stock, the
                                ' 11 from the example above triggers this warning.
                                MsgBox("Estoque não Disponível para a Quantidade Solicitada!" & vbCrLf & _
                                       "Quantidade Disponível: " & Format(CDbl(Ds_Estoque.Tables(0).Rows(0).Item("NR_ESTOQUE").ToString), "Standard") & vbCrLf & _
                                       "Quantidade Solicitada: " & Format(CDbl(NrQtd_Total), "Standard"), MsgBoxStyle.Exclamation, My.Application.Info.Title)

                                ''#Trecho criado para manter o foco no campo.
                                If IsNumeric(txt_Status_Situacao.Text) Then
                                    ' With a status code on the quote whose X_ALERTA_ESTOQUE is
                                    ' true, the warning is only informative and the save goes on;
                                    ' otherwise focus returns to the quantity and the save stops.
                                    frm_Principal.st_Status.Text = "Aguarde... Validação Alerta Estoque Situação."
                                    System.Windows.Forms.Application.DoEvents()
                                    If Not Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, "", "X_ALERTA_ESTOQUE", "TBL_STATUS_ORDEM_SERVICO", "CD_STATUS = " & Me.txt_Status_Situacao.Text, "", "", False) Then
                                        txt_NrQuantidade.Focus()
                                        Exit Sub
                                    End If
                                Else
                                    ' Without a numeric status code, a stock shortage always stops
                                    ' the save.
                                    txt_NrQuantidade.Focus()
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                End If

                ' The check uses the code from Busca_Natureza and runs before the tax grid can
                ' supply a different one, so a material with no valid default nature is refused
                ' here.
                If Not IsNumeric(Cod_Natureza_Saida_CME) OrElse CDbl(Cod_Natureza_Saida_CME) <= 0 Then
                    MsgBox("A Natureza de Estoque do Produto não está Configurada!" & vbCrLf & _
                           "Verifique o Cadastro de Produtos [Natureza Dentro UF].", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                ''#Função Criada para Validar se é um Produto de Ecommerce e Qual Será a Condição Especial
                If Variaveis.X_Permitir_Venda_Abaixo_Minimo_Condicoes_Especiais Then
                    ' Get_Condicao_Especial(True) runs only when the global setting allows sales
                    ' below the minimum under special conditions, and always before the
                    ' minimum-price check.
                    Call Get_Condicao_Especial(True)
                End If

                ''#Validação da Tabela de Preço Mínimo
                If Not X_Produto_Promocao AndAlso Not txt_Motivo_VlUnitario.Visible AndAlso Not Get_Valor_Minimo_Venda() Then Exit Sub

                ''#Validação de Desconto por Marca
                If Not Procedures.Get_Desconto_Marca(Me, Me.txt_PrDesconto_Item.Text, Me.txt_FrPagto.Text, Me.txt_Produto.Text) Then
                    ' When the brand discount is refused, focus goes to the item discount only if
                    ' that field can take it, and the item is not saved.
                    If Me.txt_PrDesconto_Item.Enabled Then
                        Me.txt_PrDesconto_Item.Focus()
                    End If
                    Exit Sub
                End If


                ''#verifica se o recordset está vazio ou se o SQL não pertence a tabela de itens
                If Me.TbItens.Source.ToString.IndexOf("TBL_ORCAMENTOS_SERVICOS") >= 0 AndAlso Me.TbItens.State = 1 Then Me.TbItens.Close()

                ' Before this branch, TbItens is closed if it was left open on the services table,
                ' since the same recordset serves both tables.
                frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
                System.Windows.Forms.Application.DoEvents()

                With TbItens
                    ' There are three cases: closed with a new item, open with a new item, or an
                    ' edit; the first two open the table filtered on CD_ORCAMENTO = 0 only to give
                    ' AddNew the column set.
                    If .State = 0 AndAlso Not IsNumeric(lbl_ID.Text) Then
                        SQL = "SELECT CD_ID, CD_ORCAMENTO, DS_DESCONTO_CASCATA, CD_TIPO_EMBALAGEM, CD_USUARIO, CD_USUARIOAT, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, CD_TABELA_PRECO, CD_ITEM, " & _
                              "CD_CME, DS_CME, VL_CUSTO_DIGITADO, AL_ICMS, AL_PIS, AL_COFINS, AL_ICMS_SUBST, AL_MARGEM_SUBST, PR_REDUCAO, PR_COMISSAO, AL_IPI, DS_OBS, CD_MATERIAL, NR_QUANTIDADE, " & _
                              "VL_UNITARIO, VL_TOTAL, VL_DESCONTO, PR_DESCONTO, DT_CADASTRO, DT_ATUALIZACAO, DS_MOTIVO_VL_UNITARIO, DS_UNIDADE, DS_MATERIAL, X_PROMOCAO, CD_ALMOXARIFADO, NR_INDICADOR_DESCONTO, " & _
                              "CD_USUARIO_AUTORIZOU_DESCONTO, NR_ALTURA_ITEM, NR_LARGURA_ITEM, VL_M2, VL_M2_CALCULADO,PR_ACRESCIMO,VL_ACRESCIMO " & _
                              "FROM DBO.TBL_ORCAMENTOS_ITENS WHERE (CD_ORCAMENTO = 0)"
                        ' A dynamic cursor with pessimistic locking is used so that Update writes
                        ' straight through this recordset.
                        .Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                        SQL = String.Empty
                    Else
                        ' An open recordset is closed and reopened so its source matches the case
                        ' below, whatever it held before.
                        If .State = 1 Then .Close()
                        If Not IsNumeric(lbl_ID.Text) Then
                            SQL = "SELECT CD_ID, CD_ORCAMENTO, DS_DESCONTO_CASCATA, CD_TIPO_EMBALAGEM, CD_USUARIO, CD_USUARIOAT, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, CD_TABELA_PRECO, CD_ITEM, " & _
                                  "CD_CME, DS_CME, VL_CUSTO_DIGITADO, AL_ICMS, AL_PIS, AL_COFINS, AL_ICMS_SUBST, AL_MARGEM_SUBST, PR_REDUCAO, PR_COMISSAO, AL_IPI, DS_OBS, CD_MATERIAL, NR_QUANTIDADE, " & _
                                  "VL_UNITARIO, VL_TOTAL, VL_DESCONTO, PR_DESCONTO, DT_CADASTRO, DT_ATUALIZACAO, DS_MOTIVO_VL_UNITARIO, DS_UNIDADE, DS_MATERIAL, X_PROMOCAO, CD_ALMOXARIFADO, NR_INDICADOR_DESCONTO, " & _
                                  "CD_USUARIO_AUTORIZOU_DESCONTO, NR_ALTURA_ITEM, NR_LARGURA_ITEM, VL_M2, VL_M2_CALCULADO,PR_ACRESCIMO,VL_ACRESCIMO  " & _
                                  "FROM DBO.TBL_ORCAMENTOS_ITENS WHERE (CD_ORCAMENTO = 0)"
                            .Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                            SQL = String.Empty
                        Else
                            ' An edit finds the row by quote code and the line number in ed_Item,
                            ' not by the CD_ID held in lbl_ID, so ed_Item must match the row being
                            ' edited.
                            SQL = "SELECT CD_ID, CD_ORCAMENTO, DS_DESCONTO_CASCATA, CD_TIPO_EMBALAGEM, CD_USUARIO, CD_USUARIOAT, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, CD_TABELA_PRECO, CD_ITEM, " & _
                                  "CD_CME, DS_CME, VL_CUSTO_DIGITADO, AL_ICMS, AL_PIS, AL_COFINS, AL_ICMS_SUBST, AL_MARGEM_SUBST, PR_REDUCAO, PR_COMISSAO, AL_IPI, DS_OBS, CD_MATERIAL, NR_QUANTIDADE, " & _
                                  "VL_UNITARIO, VL_TOTAL, VL_DESCONTO, PR_DESCONTO, DT_CADASTRO, DT_ATUALIZACAO, DS_MOTIVO_VL_UNITARIO, DS_UNIDADE, DS_MATERIAL, X_PROMOCAO, CD_ALMOXARIFADO, NR_INDICADOR_DESCONTO, " & _
                                  "CD_USUARIO_AUTORIZOU_DESCONTO, NR_ALTURA_ITEM, NR_LARGURA_ITEM, VL_M2, VL_M2_CALCULADO,PR_ACRESCIMO,VL_ACRESCIMO  " & _
                                  "FROM DBO.TBL_ORCAMENTOS_ITENS WHERE (CD_ORCAMENTO = " & Me.lbl_Cod.Text & ") AND (CD_ITEM = " & Me.ed_Item.Text & ")"
                            .Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                            SQL = String.Empty
                        End If
                    End If
                    'Cria novo registro
                    If Not IsNumeric(lbl_ID.Text) Then
                        ' CD_USUARIO is written only when the row is created, while CD_USUARIOAT
                        ' below is written on every save.
                        .AddNew()
                        .Fields("CD_USUARIO").Value = Variaveis.Codigo_Usuario
                        ' The new line number comes from Busca_MaxItem over this quote's material
                        ' rows and is put in ed_Item, which later feeds CD_ITEM and the where
                        ' clauses of the MD5 and log updates.
                        ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "TBL_ORCAMENTOS_ITENS", "CD_ORCAMENTO = " & Me.lbl_Cod.Text)
                    End If

                    ' The product label may carry a second price after a two-space separator;
                    ' Split keeps the text before it, so "PARAFUSO X  Vl. Venda Dois: 1,20" gives
                    ' "PARAFUSO X", and a label without the separator is kept whole.
                    Dim Descricao_Promocao As String() = Split(lbl_Produto.Text, "  Vl. Venda Dois: ")

                    .Fields("CD_ORCAMENTO").Value = Me.lbl_Cod.Text
                    .Fields("CD_ITEM").Value = ed_Item.Text
                    .Fields("CD_USUARIOAT").Value = Variaveis.Codigo_Usuario
                    .Fields("CD_MATERIAL").Value = Me.txt_Produto.Text
                    .Fields("DS_MATERIAL").Value = Descricao_Promocao(0)
                    .Fields("DS_UNIDADE").Value = Me.lbl_Unidade.Text

                    ' Monetary and quantity fields are parsed from comma-decimal text with CDbl
                    ' before they are stored.
                    .Fields("NR_QUANTIDADE").Value = CDbl(Me.txt_NrQuantidade.Text)
                    .Fields("VL_UNITARIO").Value = CDbl(Me.txt_VlUnitario.Text)
                    .Fields("VL_DESCONTO").Value = CDbl(Me.txt_VlDesconto_Item.Text)
                    .Fields("PR_DESCONTO").Value = CDbl(Me.txt_PrDesconto_Item.Text)
                    .Fields("PR_ACRESCIMO").Value = CDbl(txtPercentualAcrescimo.Text)
                    .Fields("VL_ACRESCIMO").Value = CDbl(txtValorAcrescimo.Text)
                    .Fields("VL_TOTAL").Value = CDbl(ed_VlTotal.Text)
                    .Fields("VL_CUSTO_DIGITADO").Value = CDbl(txt_VlCusto.Text)
                    .Fields("PR_COMISSAO").Value = CDbl(Me.txt_PrComissao.Text)

                    If Trim(Me.txt_Motivo_VlUnitario.Text) <> "" Then
                        ' Optional texts that are empty or blank are stored as NULL rather than as
                        ' an empty string.
                        .Fields("DS_MOTIVO_VL_UNITARIO").Value = Me.txt_Motivo_VlUnitario.Text
                    Else
                        .Fields("DS_MOTIVO_VL_UNITARIO").Value = DBNull.Value
                    End If

                    If Trim(Me.txt_OBS_Item.Text) <> "" Then
                        .Fields("DS_OBS").Value = Me.txt_OBS_Item.Text
                    Else
                        .Fields("DS_OBS").Value = DBNull.Value
                    End If

                    ''#Verifica se tem tábela preço selecionada para fazer gravação, atende as duas pricipais tabelas de preço
                    If IsNumeric(Me.lbl_Tabela_Preco.Text) Then
                        ' A price table code is stored only when the label holds a number;
                        ' otherwise the column is set to NULL.
                        .Fields("CD_TABELA_PRECO").Value = Me.lbl_Tabela_Preco.Text
                    Else
                        .Fields("CD_TABELA_PRECO").Value = DBNull.Value
                    End If

                    If IsNumeric(Me.txt_Tipo_Embalagem.Text) Then
                        .Fields("CD_TIPO_EMBALAGEM").Value = Me.txt_Tipo_Embalagem.Text
                    Else
                        .Fields("CD_TIPO_EMBALAGEM").Value = DBNull.Value
                    End If

                    ''#Verifica se é um produto de promoção será Gravado valor 0 ou 1
                    If Not X_Produto_Promocao Then
                        ' The promotion flag is stored as 0 or 1 from X_Produto_Promocao.
                        .Fields("X_PROMOCAO").Value = 0
                    Else
                        .Fields("X_PROMOCAO").Value = 1
                    End If

                    'Validação - Dados sobre a Promoção
                    If Me.Promocao Is Nothing Then
                        ' An empty Promocao is created when none is set, so the reads below cannot
                        ' fail; a code that is not a number and dates that are not dates become
                        ' NULL.
                        Me.Promocao = New Promocao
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

                    If Me.Usa_Controle_por_Almoxarifado = 1 Then
                        ' The warehouse is written only when Usa_Controle_por_Almoxarifado is 1;
                        ' otherwise CD_ALMOXARIFADO is left as it was, which for a new row is the
                        ' database default.
                        If IsNumeric(Me.Cod_Almoxarifado_Padrao) Then
                            .Fields("CD_ALMOXARIFADO").Value = Me.Cod_Almoxarifado_Padrao
                        Else
                            .Fields("CD_ALMOXARIFADO").Value = DBNull.Value
                        End If
                    End If

                    ''#Foi implantado a casa decimal para o desconto de percentual 
                    If Trim(Me.lbl_PrDesconto_Cascata_Item.Text) <> "" Then
                        ' The cascading discount text is stored exactly as the label shows it, or
                        ' as NULL when blank.
                        .Fields("DS_DESCONTO_CASCATA").Value = Me.lbl_PrDesconto_Cascata_Item.Text
                    Else
                        .Fields("DS_DESCONTO_CASCATA").Value = DBNull.Value
                    End If


                    If IsNumeric(Variaveis.Cod_Usuario_Autorizou_Desconto) Then
                        ' When no numeric authorizer is set, the column keeps its earlier value
                        ' instead of being cleared.
                        .Fields("CD_USUARIO_AUTORIZOU_DESCONTO").Value = Variaveis.Cod_Usuario_Autorizou_Desconto
                    End If

                    ' Al_PIS and Al_COFINS are form-level fields reset on each save, so a rate
                    ' from an earlier item cannot carry over.
                    Al_PIS = "0"
                    Al_COFINS = "0"

                    Dim Grade_Tributaria As Boolean = False
                    Dim DsGrade_Tributaria As DataSet
                    ' The tax grid is looked up by client, product and the client state taken
                    ' earlier; only the first row returned is used.
                    DsGrade_Tributaria = Funcoes.Get_Grade_Tributaria(Me, "", Me.txt_Cliente.Text, Me.txt_Produto.Text, Estado_Cliente, False, 0, 0)

                    If DsGrade_Tributaria.Tables.Count > 0 AndAlso _
                       DsGrade_Tributaria.Tables(0).Rows.Count > 0 Then

                        Grade_Tributaria = True

                        ' The grid replaces the stock nature code and name only when its
                        ' CD_CME_SAIDA is numeric.
                        If IsNumeric(DsGrade_Tributaria.Tables(0).Rows(0).Item("CD_CME_SAIDA").ToString) Then
                            Cod_Natureza_Saida_CME = DsGrade_Tributaria.Tables(0).Rows(0).Item("CD_CME_SAIDA").ToString
                            Nome_Natureza_Saida = DsGrade_Tributaria.Tables(0).Rows(0).Item("DS_CME_SAIDA").ToString
                        End If

                        razaoReducao = DsGrade_Tributaria.Tables(0).Rows(0).Item("NR_PERCENTUAL_RED_ICMS").ToString
                        razaoMargemLucro = DsGrade_Tributaria.Tables(0).Rows(0).Item("NR_MARGEM_SITUACAO_TRIBUTARIA").ToString
                        razaoAliquotaIcms = DsGrade_Tributaria.Tables(0).Rows(0).Item("AL_ICMS").ToString
                        razaoAliquotaIcmsSub = DsGrade_Tributaria.Tables(0).Rows(0).Item("AL_ICMS_SUBST").ToString

                        ''#Deve ter alíquota
                        If CDbl(DsGrade_Tributaria.Tables(0).Rows(0).Item("AL_PIS").ToString) > 0 Then
                            ' PIS is copied only when the grid rate is above zero; otherwise it
                            ' stays "0".
                            Al_PIS = DsGrade_Tributaria.Tables(0).Rows(0).Item("AL_PIS").ToString
                        End If

                        ''#Deve ter alíquota
                        If CDbl(DsGrade_Tributaria.Tables(0).Rows(0).Item("AL_COFINS").ToString) > 0 Then
                            ' COFINS follows the same rule as PIS.
                            Al_COFINS = DsGrade_Tributaria.Tables(0).Rows(0).Item("AL_COFINS").ToString
                        End If
                    End If

                    ' CD_CME is written whichever source supplied the code, the grid or
                    ' Busca_Natureza.
                    .Fields("CD_CME").Value = Cod_Natureza_Saida_CME

                    If Not Grade_Tributaria Then

                        ' Without a grid row, only the ICMS rate is taken from the nature code,
                        ' and a result that is not a number falls back to "0".
                        Call Get_Aliquota_ICMS(Cod_Natureza_Saida_CME, razaoAliquotaIcms)

                        If Not IsNumeric(razaoAliquotaIcms) Then razaoAliquotaIcms = "0"


                    End If

                    ' The nature name is read from TBL_CME only when the grid did not supply one.
                    If Trim(Nome_Natureza_Saida) = "" Then
                        frm_Principal.st_Status.Text = "Aguarde... Buscando Natureza Estoque."
                        System.Windows.Forms.Application.DoEvents()
                        Nome_Natureza_Saida = Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, "", "DS_CME", "TBL_CME", "CD_CME = " & Cod_Natureza_Saida_CME, "", "", False)
                    End If

                    .Fields("AL_PIS").Value = CDbl(Al_PIS)
                    .Fields("AL_COFINS").Value = CDbl(Al_COFINS)
                    .Fields("DS_CME").Value = Nome_Natureza_Saida

                    .Fields("AL_ICMS").Value = CDbl(razaoAliquotaIcms)
                    .Fields("AL_ICMS_SUBST").Value = CDbl(razaoAliquotaIcmsSub)
                    .Fields("AL_MARGEM_SUBST").Value = CDbl(razaoMargemLucro)
                    .Fields("PR_REDUCAO").Value = CDbl(razaoReducao)

                    ' NR_INDICADOR_DESCONTO takes the form-level Nr_Indicador_Desconto as it
                    ' stands at save time.
                    .Fields("NR_INDICADOR_DESCONTO").Value = Nr_Indicador_Desconto

                    frm_Principal.st_Status.Text = "Aguarde... Buscando Alíquota IPI."
                    System.Windows.Forms.Application.DoEvents()
                    ' The IPI rate is read from the product record on every save, so a change to
                    ' the product shows up the next time the item is saved.
                    .Fields("AL_IPI").Value = CDbl(Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, "", "AL_IPI", "TBL_MATERIAIS", "CD_MATERIAL = " & Me.txt_Produto.Text, "", "", False))

                    ' The height, width and square-metre values are parsed from the labels, so
                    ' each label must hold a number, zero included.
                    .Fields("NR_ALTURA_ITEM").Value = CDbl(Me.lbl_NrAltura.Text)
                    .Fields("NR_LARGURA_ITEM").Value = CDbl(Me.lbl_NrLargura.Text)
                    .Fields("VL_M2").Value = CDbl(Me.lbl_NrMetro_Quadrado.Text)
                    .Fields("VL_M2_CALCULADO").Value = CDbl(Me.lbl_NrMetro_Quadrado_Calculado.Text)

                    .Fields("DT_ATUALIZACAO").Value = Funcoes.Busca_DataHora_Servidor(4)

                    ' Update writes the row through TbItens; for a new row, CD_ID is read back
                    ' from this recordset after the branch.
                    .Update()

                    Call Procedures.GravarMD5(String.Format("CD_ORCAMENTO = {0}  AND CD_ITEM = {1}", Me.lbl_Cod.Text, Me.ed_Item.Text), "TBL_ORCAMENTOS_ITENS", "")


                    ' The item's log row gets its posting date from the same server time source
                    ' used for DT_ATUALIZACAO.
                    ConexaoBd.CnBanco.Execute(String.Format("UPDATE TBL_ORCAMENTOS_ITENS_LOG SET DT_LANCAMENTO = {0} WHERE CD_ORCAMENTO = {1} AND CD_ITEM = {2}",
                                                         Funcoes.FormatStandardDateTime(Funcoes.Busca_DataHora_Servidor(4)),
                                                         Me.lbl_Cod.Text, Me.ed_Item.Text))

                    ''#Criado a Gravação para Atualizar o Campo de Data e Hora atraves do Proc, não pode ficar comentado.
                    Call Funcoes.Atualiza_Registro_D4(Me.lbl_Cod.Text, Me.ed_Item.Text, "ORCAMENTO_ITEM", IsNumeric(Me.lbl_ID.Text), If(IsNumeric(Me.lbl_ID.Text), 1, 0))

                End With
            Else

                ' Services also need a positive nature code; no tax grid applies to them, so this
                ' code is the one stored.
                If Not IsNumeric(Cod_Natureza_Saida_CME) OrElse CDbl(Cod_Natureza_Saida_CME) <= 0 Then
                    MsgBox("A Natureza de Estoque do Serviço não está Configurada!" & vbCrLf & _
                           "Verifique o Cadastro de Serviços [Natureza Dentro UF].", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                ''#verifica se o recordset está vazio ou se o SQL não pertence a tabela de itens
                If Me.TbItens.Source.ToString.IndexOf("TBL_ORCAMENTOS_ITENS") >= 0 AndAlso Me.TbItens.State = 1 Then Me.TbItens.Close()

                ' Here the same three-way opening logic is applied to the services table, whose
                ' columns differ: CD_SERVICO and AL_ISS, and no ICMS, PIS or COFINS fields.
                With TbItens
                    If .State = 0 AndAlso Not IsNumeric(lbl_ID.Text) Then
                        SQL = "SELECT CD_ORCAMENTO, CD_ID, CD_USUARIO, CD_USUARIOAT, CD_TABELA_PRECO, CD_CME, DS_CME, CD_ITEM, CD_SERVICO, DS_SERVICO, DS_UNIDADE, NR_QUANTIDADE, " & _
                              "VL_UNITARIO, VL_TOTAL, VL_CUSTO_DIGITADO, AL_ISS, PR_COMISSAO, DS_OBS, DT_ATUALIZACAO, NR_ALTURA_ITEM, NR_LARGURA_ITEM, VL_M2, VL_M2_CALCULADO, " & _
                              "VL_DESCONTO, PR_DESCONTO FROM DBO.TBL_ORCAMENTOS_SERVICOS WHERE (CD_ORCAMENTO = 0)"
                        .Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                        SQL = String.Empty
                    Else
                        If .State = 1 Then .Close()
                        If Not IsNumeric(lbl_ID.Text) Then
                            SQL = "SELECT CD_ORCAMENTO, CD_ID, CD_USUARIO, CD_USUARIOAT, CD_TABELA_PRECO, CD_CME, DS_CME, CD_ITEM, CD_SERVICO, DS_SERVICO, DS_UNIDADE, NR_QUANTIDADE, " & _
                                  "VL_UNITARIO, VL_TOTAL, VL_CUSTO_DIGITADO, AL_ISS, PR_COMISSAO, DS_OBS, DT_ATUALIZACAO, NR_ALTURA_ITEM, NR_LARGURA_ITEM, VL_M2, VL_M2_CALCULADO, " & _
                                  "VL_DESCONTO, PR_DESCONTO FROM DBO.TBL_ORCAMENTOS_SERVICOS WHERE (CD_ORCAMENTO = 0)"
                            .Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                            SQL = String.Empty
                        Else
                            SQL = "SELECT CD_ORCAMENTO, CD_ID, CD_USUARIO, CD_USUARIOAT, CD_TABELA_PRECO, CD_CME, DS_CME, CD_ITEM, CD_SERVICO, DS_SERVICO, DS_UNIDADE, NR_QUANTIDADE, " & _
                                  "VL_UNITARIO, VL_TOTAL, VL_CUSTO_DIGITADO, AL_ISS, PR_COMISSAO, DS_OBS, DT_ATUALIZACAO, NR_ALTURA_ITEM, NR_LARGURA_ITEM, VL_M2, VL_M2_CALCULADO, " & _
                                  "VL_DESCONTO, PR_DESCONTO FROM DBO.TBL_ORCAMENTOS_SERVICOS WHERE (CD_ORCAMENTO = " & Me.lbl_Cod.Text & ") AND (CD_ITEM = " & Me.ed_Item.Text & ")"
                            .Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                            SQL = String.Empty
                        End If
                    End If
                    'Cria novo registro
                    If Not IsNumeric(lbl_ID.Text) Then
                        .AddNew()
                        .Fields("CD_USUARIO").Value = Variaveis.Codigo_Usuario
                        ' Service line numbers come from the services table only, numbered
                        ' separately from the material items of the same quote.
                        ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "TBL_ORCAMENTOS_SERVICOS", "CD_ORCAMENTO = " & Me.lbl_Cod.Text)
                    End If

                    ' This split uses a single-space separator and trims the result, unlike the
                    ' material branch.
                    Dim Descricao_Promocao() As String = Split(lbl_Produto.Text, " Vl. Venda Dois: ")

                    .Fields("CD_ORCAMENTO").Value = Me.lbl_Cod.Text
                    .Fields("CD_ITEM").Value = Me.ed_Item.Text
                    .Fields("CD_USUARIOAT").Value = Variaveis.Codigo_Usuario
                    .Fields("CD_SERVICO").Value = Me.txt_Produto.Text
                    .Fields("DS_SERVICO").Value = Trim(Descricao_Promocao(0))
                    .Fields("DS_UNIDADE").Value = Me.lbl_Unidade.Text
                    .Fields("NR_QUANTIDADE").Value = CDbl(Me.txt_NrQuantidade.Text)
                    .Fields("VL_UNITARIO").Value = CDbl(Me.txt_VlUnitario.Text)
                    .Fields("VL_TOTAL").Value = CDbl(Me.ed_VlTotal.Text)
                    .Fields("VL_CUSTO_DIGITADO").Value = CDbl(Me.txt_VlCusto.Text)
                    .Fields("PR_COMISSAO").Value = CDbl(txt_PrComissao.Text)

                    .Fields("VL_DESCONTO").Value = CDbl(txt_VlDesconto_Item.Text)
                    .Fields("PR_DESCONTO").Value = CDbl(txt_PrDesconto_Item.Text)

                    ''#Verifica se tem tábela preço selecionada para fazer gravação, atende as duas pricipais tabelas de preço
                    If IsNumeric(Me.lbl_Tabela_Preco.Text) Then
                        .Fields("CD_TABELA_PRECO").Value = Me.lbl_Tabela_Preco.Text
                    Else
                        .Fields("CD_TABELA_PRECO").Value = DBNull.Value
                    End If

                    If Trim(Me.txt_OBS_Item.Text) <> "" Then
                        .Fields("DS_OBS").Value = Me.txt_OBS_Item.Text
                    Else
                        .Fields("DS_OBS").Value = DBNull.Value
                    End If
                    .Fields("NR_ALTURA_ITEM").Value = CDbl(Me.lbl_NrAltura.Text)
                    .Fields("NR_LARGURA_ITEM").Value = CDbl(Me.lbl_NrLargura.Text)
                    .Fields("VL_M2").Value = CDbl(Me.lbl_NrMetro_Quadrado.Text)
                    .Fields("VL_M2_CALCULADO").Value = CDbl(Me.lbl_NrMetro_Quadrado_Calculado.Text)

                    ' Get_Aliquota_ISS writes the ISS rate into the Text of this throwaway
                    ' TextBox, which is then parsed into AL_ISS.
                    Dim Cnpj_Cpf_Clifor As New TextBox
                    Call Procedures.Get_Aliquota_ISS(Cnpj_Cpf_Clifor, Me.txt_Produto.Text, Me.txt_Cliente.Text)

                    .Fields("AL_ISS").Value = CDbl(Cnpj_Cpf_Clifor.Text)

                    If IsNumeric(Cod_Natureza_Saida_CME) Then
                        ' The nature code is already known to be numeric here, so both CD_CME and
                        ' its name from TBL_CME are always written.
                        .Fields("CD_CME").Value = Cod_Natureza_Saida_CME
                        frm_Principal.st_Status.Text = "Aguarde... Buscando Natureza Estoque."
                        System.Windows.Forms.Application.DoEvents()
                        Nome_Natureza_Saida = Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, "", "DS_CME", "TBL_CME", "CD_CME = " & Cod_Natureza_Saida_CME, "", "", False)
                        .Fields("DS_CME").Value = Nome_Natureza_Saida
                    End If

                    .Fields("DT_ATUALIZACAO").Value = Funcoes.Busca_DataHora_Servidor(4)

                    .Update()

                    ' Unlike materials, no per-item MD5 or log date update is done here; the
                    ' shared MD5 call after the branch covers this row by CD_ID.
                    Call Funcoes.Atualiza_Registro_D4(Me.lbl_Cod.Text, Me.ed_Item.Text, "ORCAMENTO_SERVICO", IsNumeric(Me.lbl_ID.Text), If(IsNumeric(Me.lbl_ID.Text), 1, 0))
                End With
            End If

            ' TbItens is still positioned on the row just saved, so its CD_ID identifies the row
            ' in whichever table X_SERVICO selected.
            Call Procedures.GravarMD5(String.Format("CD_ID = {0}", Me.TbItens.Fields("CD_ID").Value), If(X_SERVICO, "TBL_ORCAMENTOS_SERVICOS", "TBL_ORCAMENTOS_ITENS"), "")

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."


            ' After a new row, its generated CD_ID goes into lbl_ID (both branches do the same);
            ' after an edit, the screen snapshot is compared with the one taken earlier to record
            ' changes.
            If Not IsNumeric(Me.lbl_ID.Text) Then
                If Not X_SERVICO Then
                    Me.lbl_ID.Text = Me.TbItens.Fields("CD_ID").Value
                Else
                    Me.lbl_ID.Text = Me.TbItens.Fields("CD_ID").Value
                End If
            Else
                Me.Vetor_Dados_Atual_Itens = Procedures.Carrega_Vetor_Dados_Tela(Me)

                ' Vetor_Dados_Anterior_Itens must already be loaded for an edit; a snapshot of one
                ' element or fewer means no change history is written.
                If Me.Vetor_Dados_Anterior_Itens.Length > 1 Then
                    Call Procedures.Grava_Vetor_Dados_Tela(Me, "TBL_ORCAMENTOS_ITENS", Me.lbl_ID.Text, Me.Vetor_Dados_Atual_Itens, Me.Vetor_Dados_Anterior_Itens)
                End If
            End If

            ' Totals are reloaded so ed_VlProdutos includes this item before any header discount
            ' is worked out from it.
            Call Carrega_Totais_NF()

            If Me.X_Usa_Desconto_Valor Then
                ' The payment-form discount is a percentage of the product total; for example, 4
                ' on 250,00 gives a discount value of 10.
                Dim Pr_Desconto_Forma_Pagamento As String = Funcoes.Get_Desconto_Valor_Forma_Pagamento(Me, Me.txt_FrPagto.Text, Me.ed_VlProdutos.Text)

                If CDbl(Pr_Desconto_Forma_Pagamento) > 0 Then
                    Me.txt_VlDesconto.Text = CDbl(Me.ed_VlProdutos.Text) * (CDbl(Pr_Desconto_Forma_Pagamento) / 100)  'Calculo feito desta forma para evitar arredodamentos
                    Me.txt_PrDesconto.Text = CDbl(Pr_Desconto_Forma_Pagamento)

                    ' Commas are replaced with dots to build SQL numbers, so "10,5" is sent as
                    ' 10.5.
                    ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET VL_DESCONTO = " & Replace(Me.txt_VlDesconto.Text, ",", ".") _
                                            & ",PR_DESCONTO = " & Replace(Me.txt_PrDesconto.Text, ",", ".") & " " _
                                            & " WHERE CD_ORCAMENTO = " & Me.lbl_Cod.Text)
                    Call Procedures.GravarMD5(String.Format("CD_ORCAMENTO = {0}", Me.lbl_Cod.Text), "TBL_ORCAMENTOS", "")


                    ' Totals and the header recordset are refreshed again so they show the
                    ' discount just stored.
                    Call Carrega_Totais_NF()
                    Me.TbCabecalho.Requery()
                End If
            End If

            ' Taxes are recalculated for this item right after it is stored, using the same quote
            ' code and line number.
            Call Funcoes.Regra_Calculo_Impostos(Me, Me.lbl_Cod.Text, Me.ed_Item.Text, 5)

            If Comando = 0 Then
                ' This runs before the header percentage step below, which depends only on
                ' txt_PrDesconto and ed_VlProdutos.
                Call Novo_Itens(0)
                Variaveis.txt_DescCampo = ""
            End If

            ' A header percentage above zero, such as the one set above, is turned back into a
            ' value from the current product total; for example, 2 percent of 500 gives 10.
            If CDbl(Me.txt_PrDesconto.Text) > 0 Then
                Me.txt_VlDesconto.Text = CDbl(Me.ed_VlProdutos.Text) * (CDbl(Me.txt_PrDesconto.Text) / 100)  'Calculo feito desta forma para evitar arredodamentos

                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET VL_DESCONTO = " & Replace(Me.txt_VlDesconto.Text, ",", ".") _
                                        & ",PR_DESCONTO = " & Replace(Me.txt_PrDesconto.Text, ",", ".") & " " _
                                        & " WHERE CD_ORCAMENTO = " & Me.lbl_Cod.Text)
                Call Procedures.GravarMD5(String.Format("CD_ORCAMENTO = {0}", Me.lbl_Cod.Text), "TBL_ORCAMENTOS", "")


                Call Carrega_Totais_NF()
                Me.TbCabecalho.Requery()
                ' The button state is changed only when a header discount was applied.
                Call Controla_Botoes(3)
            End If

            ' The final refresh order is surcharge totals, item grid, the tax rule check for the
            ' whole quote, totals and then the header recordset.
            Call AtualizarTotalAcrescimoItensOrcamento()
            Call Carrega_Grid_Itens()
            Call Funcoes.Verifica_Regra_Impostos(Me, Me.lbl_Cod.Text, 5)

            Call Carrega_Totais_NF()
            Me.TbCabecalho.Requery()
            ' The price table label and item discounts are cleared so the next item starts without
            ' them.
            Me.lbl_Tabela_Preco.Text = ""
            Me.txt_PrDesconto_Item.Text = 0
            Me.txt_VlDesconto_Item.Text = 0
            Call Formata_Campos()

            ' The header and all of the quote's item rows get their MD5 recorded again after the
            ' refreshes and tax rules above.
            Call Procedures.GravarMD5(String.Format("CD_ORCAMENTO = {0}", Me.lbl_Cod.Text), "TBL_ORCAMENTOS", "")
            Call Procedures.GravarMD5(String.Format("CD_ORCAMENTO = {0}", Me.lbl_Cod.Text), "TBL_ORCAMENTOS_ITENS", "")


            ' Focus returns to the product code, when it is enabled, for the next entry.
            If Me.txt_Produto.Enabled Then Me.txt_Produto.Focus()
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            ' CancelUpdate drops any pending AddNew or edit on TbItens; writes finished before the
            ' exception, such as the zeroed header discount or an item already updated, stay in
            ' the database.
            Me.TbItens.CancelUpdate()
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub


End Class

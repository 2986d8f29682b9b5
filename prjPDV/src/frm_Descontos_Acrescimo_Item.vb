' Applies a discount, or in surcharge mode an addition, to one item of the open sale. The amount
' is either a money value or a percentage, chosen by X_DescPercentual. Load fixes the mode from
' the caller's form name and builds the fiscal printer object. The confirm handler reads the item
' from TBL_PDV_ITENS and runs the minimum-price, promotion, one-adjustment-per-item and
' payment-form limit checks. It then dispatches on Variaveis.Codigo_Modelo_Impressora, applies the
' adjustment on the device where the model has a call, writes the item row and refreshes the main
' form's subtotal. Approvals go through frm_Autoriza_Credito, with Variaveis.frm_Chamou carrying
' the request and X_Autorizou_Credito the answer.
Imports Pririro.Fiscal.ECF
Imports ADODB
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Repositorio.PromocoesRepositorio
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Negocios.PromocoesNegocios

Public Class frm_Descontos_Acrescimo_Item
    ''' <summary>
    ''' Mode flag: True means the form applies a discount, False a surcharge. It starts True, and
    ''' only Load sets it False, when the caller left Variaveis.frm_Nome as
    ''' "frm_Principal_Acrescimo_Item". It decides which adjustment column the existing-adjustment
    ''' check reads first. It also decides whether the minimum-price and promotion-limit checks run,
    ''' and whether a branch writes PR_DESCONTO and VL_DESCONTO_ITEM or VL_ACRESCIMO_ITEM.
    ''' </summary>
    Private X_Desconto As Boolean = True
    ''' <summary>
    ''' Fiscal printer object created in Load through ImpressoraFiscal.Construir. In this form only
    ''' the first printer Case of the confirm handler uses it, calling Cupom.DescontarItem or
    ''' Cupom.AcrescerItem on it.
    ''' </summary>
    Private ImpressoraECF As ImpressoraFiscal

    ''' <summary>
    ''' Normalizes the amount box so the many CDbl and CDec conversions of txt_Desconto.Text
    ''' elsewhere get numeric text. Load, the box's Validating event and the first step of the
    ''' confirm handler all call it, so the text is checked again right before it is used. While it
    ''' runs, it writes progress text to the main form's status bar and sets it back to "pronto."
    ''' when done.
    ''' </summary>
    Private Sub Formata_Campos()
        Try
            prj_PDV.frm_Principal.st_Status.Text = "Aguarde... Formatando Campos."
            ' Anything IsNumeric rejects, including an empty box or pasted letters, becomes 0
            ' before ValidarCampoNumericoFlutuante runs. With 0, the confirm handler's
            ' amount-greater-than-zero test fails, and the form closes without touching the sale.
            If Not IsNumeric(txt_Desconto.Text) Then txt_Desconto.Text = 0
            Call Funcoes.ValidarCampoNumericoFlutuante(txt_Desconto)
            prj_PDV.frm_Principal.st_Status.Text = "pronto."
        Catch ex As Exception
            ' Errors are not rethrown. The message and the current method's name, taken by
            ' reflection, go to Trata_Erros together with the form name; the other handlers in
            ' this form report the same way.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Confirm handler. It validates the request, asks for approval where a limit is crossed,
    ''' applies the adjustment for the configured printer model and stores it on the item row. The
    ''' validation steps run before the device call and the UPDATE comes after it, so a request
    ''' refused by validation changes neither the printer nor TBL_PDV_ITENS. After a completed
    ''' request, a zero amount or a model with no Case, it clears Variaveis.frm_Chamou and disposes
    ''' the form.
    ''' </summary>
    Private Sub btn_Confirmar_Click(sender As System.Object, e As System.EventArgs) Handles Cmd_Confirmar.Click
        Try
            ' Runs first so that txt_Desconto holds numeric text before any conversion below; a
            ' non-numeric box becomes 0 here.
            Call Formata_Campos()
            ' The payment combo text is split on " - ", and element 0 is used later as
            ' CD_FORMA_PAGAMENTO in the discount-limit lookups. For "3 - X" that element is "3".
            ' Text without the separator gives a single element holding the whole text.
            Dim Arr_Dados_Pagamento() As String = Split(frm_Principal.cmb_FormaPagamento.Text, " - ")
            ' Amounts and percentages are kept as strings and converted with CDbl or CDec at each
            ' use, so they follow the current culture's decimal separator. The UPDATE statements
            ' later swap a comma for a dot to build the SQL literals.
            Dim Percentual_Maximo_Desconto As String = ""
            Dim Valor_Desconto As String = ""
            Dim Percentual_Desconto As String = ""
            Dim Valor_Acrescimo As String = ""
            Dim Percentual_Acrescimo As String = ""
            Dim Valor_Item As String = ""
            Dim Valor_Unit As String = ""

            ' Number of the item the printer rules refer to. For most models it is simply the
            ' typed item number. For the model tested just below, it is the last item of the sale,
            ' which later checks compare with the typed number.
            Dim NrLastItem As String = String.Empty

            ' For this model, NrLastItem is one less than what Busca_MaxItem returns for CD_ITEM
            ' of the current PDV: a return of 5 gives "4", since the String variable takes the
            ' number's text.
            If Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.Epson Then
                NrLastItem = Busca_MaxItem("CD_ITEM", "TBL_PDV_ITENS", "(CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text & ")") - 1
            Else
                ' Every other model copies the typed number. The product code and the minimum
                ' price read below therefore refer to the typed item, while for the model above
                ' they refer to the last item.
                NrLastItem = txt_NrItem.Text
            End If

            ' The item number must be numeric before any query concatenates it. The KeyPress
            ' filter admits digits only, so in practice this catches an empty box. NrLastItem was
            ' already assigned above, but nothing reads it before this exit.
            If Not IsNumeric(txt_NrItem.Text) Then
                MsgBox("Informe o Código do Item.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                Exit Sub
            End If

            ' For this model, an item whose X_SERVICO field is true cannot be adjusted; the
            ' message is shown and the form is disposed rather than left open. The row looked up
            ' is NrLastItem, which for this model equals the typed number.
            If Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.ElginX5 AndAlso Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "X_SERVICO", "TBL_PDV_ITENS", "CD_ITEM = " & NrLastItem & " AND (CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text & ")", "", "", False) Then
                MsgBox("A T E N Ç Ã O ! ! !" & vbNewLine & "Em Impressoras Elgin X5, OPERAÇÃO DE ACRÉSCIMO/DESCONTO no item só pode ser efetuado sobre PRODUTOS com ICMS.", MsgBoxStyle.Information, My.Application.Info.Title)
                Me.Dispose()
                Exit Sub
            End If

            ' Reads the item total (VL_TOTAL) and unit price (VL_UNITARIO) of the typed item as
            ' Decimal and keeps them in the string variables. Valor_Item is the base of every
            ' percentage-to-amount conversion and the ceiling every adjustment must stay below. An
            ' item with no positive total is rejected only later, by the Valor_Item <= 0 test.
            Valor_Item = retornarValorConsulta(Of Decimal)("Select VL_TOTAL from TBL_PDV_ITENS where (CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & txt_NrItem.Text & ")", Nothing, False)
            Valor_Unit = retornarValorConsulta(Of Decimal)("Select VL_UNITARIO from TBL_PDV_ITENS where (CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & txt_NrItem.Text & ")", Nothing, False)

            ' Product code of the item at NrLastItem. It feeds the promotion lookup, the subgroup
            ' query and the promotion-limit message.
            Dim codigoProduto = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_MATERIAL", "TBL_PDV_ITENS", "CD_ITEM = " & NrLastItem & " AND (CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text & ")", "", "", False)

            ' The minimum-price and promotion-limit checks inside this block run only in discount
            ' mode.
            If X_Desconto Then
                ' Minimum sale price of the item's product, read from TBL_MATERIAIS through a
                ' subquery on TBL_PDV_ITENS. A value of 0 or less turns the check off.
                Dim ValorMinimoProduto As Decimal = retornarValorConsulta(Of Decimal)(String.Format("SELECT VL_MINIMO_VENDA FROM TBL_MATERIAIS WHERE CD_MATERIAL = (SELECT CD_MATERIAL FROM TBL_PDV_ITENS WHERE CD_PDV = {0} AND CD_ITEM = {1})", prj_PDV.frm_Principal.st_PDV.Text, NrLastItem), Nothing, False)

                If ValorMinimoProduto > 0 Then
                    Dim valorDesconto As Decimal

                    ' Turns the input into money: a percentage of the item total, or the typed
                    ' amount as it is. For example, 10 with Valor_Item 50 gives 5 in percentage
                    ' mode.
                    If Me.X_DescPercentual.Checked Then
                        valorDesconto = CDbl(txt_Desconto.Text) / 100 * Valor_Item
                    Else
                        valorDesconto = txt_Desconto.Text
                    End If

                    ' Unit price after spreading the discount over the whole item: (total -
                    ' discount) * unit price / total. Example: a total of 50 for 5 units at 10,
                    ' with a discount of 5, gives 45 * 10 / 50 = 9, and 9 is what is compared with
                    ' the minimum.
                    Dim totalItemDesconto = (CDbl(Valor_Item) - valorDesconto) * CDbl(Valor_Unit) / Valor_Item

                    ' Below the minimum, a user without the sale permission must get approval. A
                    ' user with it only sees a notice and processing continues.
                    If totalItemDesconto < ValorMinimoProduto Then
                        If Not buscarPermisssaoVendaUsuario(Variaveis.Codigo_Usuario) Then
                            ' The default button is No, so pressing Enter refuses. No ends the
                            ' handler with nothing applied and the form still open.
                            If MsgBox(String.Format("Valor de venda informado é menor que o valor mínimo: R$ {0} cadastrado para o item {1}. Autorizar?", ValorMinimoProduto.ToString("F"), NrLastItem), MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question, My.Application.Info.Title) = vbNo Then Exit Sub

                            ' frm_Chamou tells frm_Autoriza_Credito why it was opened (the form
                            ' name with "valorMinimo" appended). X_Autorizou_Credito is read right
                            ' after the call returns. This overwrites the value Load stored in
                            ' frm_Chamou, but the mode was already captured in X_Desconto.
                            Variaveis.frm_Chamou = Me.Name & "valorMinimo"
                            Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

                            If Not Variaveis.X_Autorizou_Credito Then Exit Sub
                        Else
                            ' With the permission, the message is informational only and the
                            ' request goes on to the promotion checks.
                            MsgBox(String.Format("Valor de venda informado é menor que o valor mínimo: R$ {0} cadastrado para o item {1}.", ValorMinimoProduto.ToString("F"), NrLastItem), MsgBoxStyle.Information, "Atenção")
                        End If
                    End If
                End If

                ' The promotion limit defaults to 0, which skips the percentage check when no
                ' promotion is found for the product.
                Dim PercentualMaximoDescontoPromocao As Decimal = 0
                Dim produtoEmPromocao As Promocao = Nothing
                Dim enderecoImagem As New Control
                Dim Mensagem As Boolean
                Dim sabor As String = ""
                Dim aroma As String = ""

                ' Looks up the current promotion of codigoProduto for today's date, formatted
                ' dd/MM/yyyy. Afterwards only produtoEmPromocao is read; the other locals passed
                ' in are not used again in this handler.
                Call Get_Produto_Promocao(Me, True, codigoProduto, 0, Now.Date.ToString("dd/MM/yyyy"), enderecoImagem, Mensagem, sabor, aroma, False, produtoEmPromocao)

                ' With no promotion object, PercentualMaximoDescontoPromocao stays 0 and the block
                ' below is skipped.
                If produtoEmPromocao IsNot Nothing Then
                    PercentualMaximoDescontoPromocao = produtoEmPromocao.PercentualMaximo
                End If

                'Verifica Produto em Promoção Percentual Máximo de Desconto
                If PercentualMaximoDescontoPromocao > 0 Then
                    ' Expresses the discount as a percentage of the item total in both input
                    ' modes: the typed percentage as it is, or amount / total * 100. For example,
                    ' an amount of 5 on a total of 50 gives 10.
                    Dim percentualDesconto As Decimal = 0

                    If Me.X_DescPercentual.Checked Then
                        percentualDesconto = CDec(Me.txt_Desconto.Text)
                    End If

                    If Not Me.X_DescPercentual.Checked Then
                        percentualDesconto = (CDbl(txt_Desconto.Text) / CDbl(Valor_Item)) * 100
                    End If

                    ' Only a percentage strictly above the promotion maximum is refused, for
                    ' example 10 against a maximum of 8; 8 against 8 passes. There is no approval
                    ' path here, so the handler just ends.
                    If PercentualMaximoDescontoPromocao < percentualDesconto Then
                        MsgBox(String.Format("O percentual de desconto informado é maior que o máximo permitido durante a promoção do produto {0}", codigoProduto), MsgBoxStyle.Information, "Atenção")
                        Exit Sub
                    End If
                End If
            End If

            ' When this configuration flag is on, the check runs in both modes. It warns that the
            ' item is in a promotion and requires approval before the item can be adjusted.
            If Variaveis.X_Avisar_Produto_Em_Promocao_Desconto_Item Then
                Dim R_Promocao As New ADODB.Recordset
                Dim T_Sql As String = ""
                ' The date from Busca_DataHora_Servidor is used for both bounds of the promotion
                ' window in the query below.
                Dim dtHr As Date = Funcoes.Busca_DataHora_Servidor(1)
                prj_PDV.frm_Principal.st_Status.Text = "Aguarde... Pesquisando SubGrupo do Produto."
                Application.DoEvents()
                ' The product's subgroup from TBL_MATERIAIS, concatenated into the query as a bare
                ' number.
                Dim cSubGrupo As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_SUBGRUPO", "TBL_MATERIAIS", "CD_MATERIAL = " & codigoProduto, "", "", False)
                ' Read-only dynamic recordset on the shared ConexaoBd.CnBanco connection.
                With R_Promocao
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = 3
                    ' Matches promotions active today: DT_INICIO <= today <= DT_FIM, both bounds
                    ' inclusive, with today written as a yyMMdd string. In each matching row, the
                    ' subgroup, material, company and branch either equal this sale's values or
                    ' are NULL, and NULL acts as "any".
                    T_Sql = "SELECT VL_PROMOCIONAL " &
                        "FROM DBO.SEL_MATERIAIS_PROMOCAO_PESQUISA " &
                        "WHERE (CD_SUBGRUPO IS NULL OR CD_SUBGRUPO = " & cSubGrupo & ") AND (DT_INICIO <= '" & Format(dtHr, "yyMMdd") & "' AND DT_FIM >= '" & Format(dtHr, "yyMMdd") & "') AND " &
                            "(CD_MATERIAL IS NULL OR CD_MATERIAL = " & codigoProduto & ") AND " &
                            "(CD_EMPRESA IS NULL OR CD_EMPRESA = " & Variaveis.Codigo_Empresa & ") AND " &
                            "(CD_FILIAL IS NULL OR CD_FILIAL = " & Variaveis.Codigo_Filial & ")"
                    ' Retries Open until it succeeds. On an error, Get_DeadLock decides whether to
                    ' try again; when it returns False, the handler ends without adjusting the
                    ' item.
                    Do
                        Try
                            .Open(T_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                            Exit Do
                        Catch ex As Exception
                            If Not Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", ex.Message) Then Exit Sub
                        End Try
                    Loop
                    T_Sql = String.Empty
                    ' Only the first returned row is inspected. A positive VL_PROMOCIONAL there
                    ' triggers the warning; zero, or no rows at all, let the request through
                    ' unchanged.
                    If .RecordCount > 0 Then
                        If CDbl(.Fields("VL_PROMOCIONAL").Value) > 0 Then
                            MsgBox("O Item informado está em Promoção.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                            ' The default button is No. Yes opens frm_Autoriza_Credito and stops
                            ' only if approval is refused; No closes the recordset and the form
                            ' itself.
                            If MsgBox("Autoriza o Desconto no Item em Promoção?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbYes Then
                                ' Reason suffix for frm_Autoriza_Credito. It differs from the
                                ' minimum-price request ("valorMinimo") and from the payment-limit
                                ' requests, which use the bare form name.
                                Variaveis.frm_Chamou = Me.Name & "_Descontos_Item_Promoção"
                                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                If Not Variaveis.X_Autorizou_Credito Then
                                    .Close()
                                    Exit Sub
                                End If
                            Else
                                .Close()
                                ' Unlike the other refusals, declining here closes the form, which
                                ' also raises the FormClosed handler at the end of this class.
                                Me.Close()
                                Exit Sub
                            End If
                        End If
                    End If
                    ' The recordset is closed once the promotion answer is known, before the
                    ' adjustment steps begin.
                    .Close()
                End With
                R_Promocao = Nothing
            End If

            ' Nothing is checked or written for a zero amount. Control falls through to the end of
            ' the handler, which disposes the form.
            If CDbl(txt_Desconto.Text) > 0 Then
                Dim tmp_Valor_Item As String = 0
                Dim tmp_Acrescimo As String = 0
                Dim tmp_Desconto As String = 0

                ' Reads the opposite kind of adjustment: discount mode fetches the item's
                ' VL_ACRESCIMO_ITEM, and surcharge mode its VL_DESCONTO_ITEM. A positive value
                ' therefore means the item already carries the other kind.
                If X_Desconto Then
                    prj_PDV.frm_Principal.st_Status.Text = "Aguarde... Verificando Desconto Item."
                    Application.DoEvents()
                    tmp_Valor_Item = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "VL_ACRESCIMO_ITEM", "TBL_PDV_ITENS", "CD_ITEM = " & txt_NrItem.Text & " AND CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text, "", "", True)
                Else
                    prj_PDV.frm_Principal.st_Status.Text = "Aguarde... Verificando Acréscimo Item."
                    Application.DoEvents()
                    tmp_Valor_Item = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "VL_DESCONTO_ITEM", "TBL_PDV_ITENS", "CD_ITEM = " & txt_NrItem.Text & " AND CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text, "", "", True)
                End If

                ' For this model the printer adjusts only the last item, so the typed number must
                ' match NrLastItem. The rule runs here, before the existing-adjustment checks, and
                ' again inside the model's own Case.
                Select Case Variaveis.Codigo_Modelo_Impressora
                    Case Is = ModeloImpressora.Epson
                        ' Numeric comparison. With NrLastItem 4, a typed 6 is reported as missing
                        ' from the receipt; a typed 3 passes here and then fails the last-item
                        ' test below.
                        If CDbl(txt_NrItem.Text) > CDbl(NrLastItem) Then
                            MsgBox("Desconto/Acréscimo não aplicado!" & vbNewLine & "O Item Informado não existe no Cupom Fiscal.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Exit Sub
                        End If
                        ' This test compares the two texts, so the typed number must read exactly
                        ' like NrLastItem.
                        If txt_NrItem.Text <> NrLastItem Then
                            MsgBox("Desconto/Acréscimo não aplicado!" & vbNewLine & "A Impressora Fiscal permite Desconto/Acréscimo apenas no último item do Cupom Fiscal.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Exit Sub
                        End If
                End Select

                ' When no opposite adjustment was found, both columns are read again so that an
                ' adjustment of the same kind is also detected. The net rule is one adjustment per
                ' item. Example in discount mode, with VL_DESCONTO_ITEM 2 and no surcharge:
                ' tmp_Valor_Item 0, tmp_Acrescimo 0, tmp_Desconto 2, and the request is refused
                ' below.
                If tmp_Valor_Item = "" OrElse tmp_Valor_Item = 0 Then
                    prj_PDV.frm_Principal.st_Status.Text = "Aguarde... Verificando Acréscimo no Item."
                    Application.DoEvents()
                    tmp_Acrescimo = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "VL_ACRESCIMO_ITEM", "TBL_PDV_ITENS", "CD_ITEM = " & txt_NrItem.Text & " AND CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text, "", "", True)
                    ' The own-kind discount column is read only when no surcharge was found;
                    ' otherwise tmp_Desconto keeps its initial "0".
                    If tmp_Acrescimo = "" OrElse tmp_Acrescimo = 0 Then
                        prj_PDV.frm_Principal.st_Status.Text = "Aguarde... Verificando Desconto Item."
                        Application.DoEvents()
                        tmp_Desconto = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "VL_DESCONTO_ITEM", "TBL_PDV_ITENS", "CD_ITEM = " & txt_NrItem.Text & " AND CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text, "", "", True)
                    End If
                End If

                ' Non-numeric values such as an empty field count as 0, so the CDbl conversions
                ' below work on them.
                If Not IsNumeric(tmp_Valor_Item) Then tmp_Valor_Item = 0
                If Not IsNumeric(Valor_Item) Then Valor_Item = 0

                ' Valor_Item must be positive; an item without a positive total is reported as not
                ' found. The minimum-price and promotion steps above already used this value.
                If Valor_Item <= 0 Then
                    MsgBox("Nenhum Item Foi Encontrado Com o Código Informado!", vbExclamation + vbOKOnly, My.Application.Info.Title)
                    Exit Sub
                Else
                    ' The item already carries the opposite kind of adjustment. The message names
                    ' the existing kind, and the handler ends.
                    If CDbl(tmp_Valor_Item) > 0 Then
                        If X_Desconto Then
                            MsgBox("O Item Informado Já Possui Acréscimo!" & vbNewLine & "Não é Possível Efetuar o Desconto Para Este Item.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                        Else
                            MsgBox("O Item Informado Já Possui Desconto!" & vbNewLine & "Não é Possível Efetuar o Acréscimo Para Este Item.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                        End If
                        Exit Sub
                    Else
                        ' This point is reached only when no opposite adjustment exists, so a
                        ' positive value here is an adjustment of the same kind, and the request
                        ' is refused.
                        If CDbl(tmp_Desconto) > 0 Or CDbl(tmp_Acrescimo) > 0 Then
                            If CDbl(tmp_Desconto) > 0 Then
                                MsgBox("O Item Informado Já Possui Desconto!" & vbNewLine & "Não é Possí" & Chr(173) & "vel Efetuar o Desconto Para Este Item.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                            Else
                                If CDbl(tmp_Acrescimo) > 0 Then
                                    MsgBox("O Item Informado Já Possui Acréscimo!" & vbNewLine & "Não é Possí" & Chr(173) & "vel Efetuar o Acréscimo Para Este Item.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                End If
                            End If
                            Exit Sub
                        Else
                            ' Dispatch on the configured printer model. Each branch follows the
                            ' same skeleton: convert the input to an amount, refuse any amount not
                            ' below the item total, check the payment-form limit (discounts only),
                            ' call the device where the model has a call, then UPDATE
                            ' TBL_PDV_ITENS and refresh the subtotal. A model with no Case here
                            ' gets no adjustment, and the form is still disposed.
                            Select Case Variaveis.Codigo_Modelo_Impressora
                                Case Is = ModeloImpressora.Pririro ' Impressoras PRIRIRO automação
                                    If X_Desconto Then
                                        If X_DescPercentual.Checked Then
                                            ' Percentage mode truncates the product before
                                            ' dividing by 100, so cents are cut rather than
                                            ' rounded. For 7,5% of 33,33: Truncate(249,975) / 100
                                            ' = 2,49, where the rounding formula of the later
                                            ' models gives 2,50.
                                            Valor_Desconto = Math.Truncate(CDec(txt_Desconto.Text) * CDec(Valor_Item)) / 100
                                            Percentual_Desconto = txt_Desconto.Text

                                            ' An amount equal to or above the item total is
                                            ' refused, for example 100% of any total; only
                                            ' strictly smaller discounts pass.
                                            If CDbl(Valor_Desconto) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Desconto não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            ' Percentage limit of the sale's payment form,
                                            ' PR_MAXIMO_DESCONTO for the code taken from the
                                            ' combo. A non-numeric value or 0 means no limit.
                                            ' Above the limit, the user is told and
                                            ' frm_Autoriza_Credito must approve, with frm_Chamou
                                            ' set to the bare form name.
                                            Percentual_Maximo_Desconto = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "PR_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Arr_Dados_Pagamento(0), "", "", True)
                                            If Not IsNumeric(Percentual_Maximo_Desconto) Then Percentual_Maximo_Desconto = 0
                                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                                ' Compared with the typed text, which in this path
                                                ' is the percentage itself. For example, 15 against
                                                ' a limit of 10 requires approval.
                                                If CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                                    MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." &
                                                           "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                    Variaveis.frm_Chamou = Me.Name
                                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                                    If Not Variaveis.X_Autorizou_Credito Then
                                                        Exit Sub
                                                    End If
                                                End If
                                            End If

                                            ' Sends the typed percentage as text, with the item
                                            ' number, to the printer object built in Load. The
                                            ' amount computed above serves only the checks and the
                                            ' UPDATE.
                                            Call ImpressoraECF.Cupom.DescontarItem(txt_NrItem.Text, Pririro.Fiscal.ECF.TipoAcrescimoDesconto.Percentual, txt_Desconto.Text)
                                        Else
                                            ' Amount mode: the typed value is the money amount.
                                            Valor_Desconto = txt_Desconto.Text
                                            ' Percentage stored in PR_DESCONTO: amount / total *
                                            ' 100. For example, 5 on 40 gives 12,5.
                                            Percentual_Desconto = (CDbl(txt_Desconto.Text) / CDbl(Valor_Item)) * 100

                                            If CDbl(Valor_Desconto) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Desconto não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            ' In amount mode the limit is VL_MAXIMO_DESCONTO, a
                                            ' money value, even though it is kept in
                                            ' Percentual_Maximo_Desconto. It is compared with the
                                            ' typed amount in the same way.
                                            Percentual_Maximo_Desconto = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "VL_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Arr_Dados_Pagamento(0), "", "", False)
                                            If Not IsNumeric(Percentual_Maximo_Desconto) Then Percentual_Maximo_Desconto = 0
                                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                                If CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                                    MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." &
                                                           "Valor Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                    Variaveis.frm_Chamou = Me.Name
                                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                                    If Not Variaveis.X_Autorizou_Credito Then
                                                        Exit Sub
                                                    End If
                                                End If
                                            End If

                                            ' The amount discount goes to the printer as the typed
                                            ' text, with the Valor type instead of Percentual.
                                            Call ImpressoraECF.Cupom.DescontarItem(txt_NrItem.Text, Pririro.Fiscal.ECF.TipoAcrescimoDesconto.Valor, txt_Desconto.Text)
                                        End If
                                        ' Written only after the printer call. CDbl turns the
                                        ' string into a number whose text uses the culture's
                                        ' decimal comma, and Replace turns that comma into the dot
                                        ' SQL expects: 12,5 becomes 12.5. The amount passes
                                        ' through CalcularValorComPrecisao first.
                                        Call CnBanco.Execute("UPDATE DBO.TBL_PDV_ITENS SET " &
                                                             "PR_DESCONTO = " & Replace(CDbl(Percentual_Desconto), ",", ".") & ", " &
                                                             "VL_DESCONTO_ITEM = " & Replace(CalcularValorComPrecisao(CDbl(Valor_Desconto)), ",", ".") & " " &
                                                             "WHERE (CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & txt_NrItem.Text & ")")

                                        ' The main form's subtotal is refreshed after the item row
                                        ' changes.
                                        Call prj_PDV.frm_Principal.Atualiza_SubTotal()
                                    Else
                                        If X_DescPercentual.Checked Then
                                            ' A percentage surcharge uses the same truncation as
                                            ' the percentage discount above, and it too must stay
                                            ' strictly below the item total.
                                            Valor_Acrescimo = Math.Truncate(CDec(txt_Desconto.Text) * CDec(Valor_Item)) / 100

                                            If CDbl(Valor_Acrescimo) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Acréscimo não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If
                                            ' AcrescerItem mirrors DescontarItem and receives the
                                            ' typed percentage as text.
                                            Call ImpressoraECF.Cupom.AcrescerItem(txt_NrItem.Text, Pririro.Fiscal.ECF.TipoAcrescimoDesconto.Percentual, txt_Desconto.Text)
                                        Else
                                            ' Amount surcharge: the typed value is the money
                                            ' amount, and it is sent to AcrescerItem below as
                                            ' text.
                                            Valor_Acrescimo = txt_Desconto.Text

                                            If CDbl(Valor_Acrescimo) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Acréscimo não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If
                                            Call ImpressoraECF.Cupom.AcrescerItem(txt_NrItem.Text, Pririro.Fiscal.ECF.TipoAcrescimoDesconto.Valor, txt_Desconto.Text)
                                        End If
                                        ' A surcharge is stored only in VL_ACRESCIMO_ITEM; no
                                        ' percentage column is written for surcharges in any
                                        ' branch.
                                        Call CnBanco.Execute("UPDATE DBO.TBL_PDV_ITENS SET " &
                                                             "VL_ACRESCIMO_ITEM = " & Replace(CalcularValorComPrecisao(CDbl(Valor_Acrescimo)), ",", ".") & " " &
                                                             "WHERE (CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & txt_NrItem.Text & ")")

                                        Valor_Acrescimo = CalcularValorComPrecisao(CDbl(Valor_Acrescimo))

                                        Call prj_PDV.frm_Principal.Atualiza_SubTotal()
                                    End If

                                Case Is = ModeloImpressora.Daruma ' Impressoras Daruma
                                    If X_Desconto Then
                                        If X_DescPercentual.Checked Then
                                            ' Percentage discount rounded to two places with
                                            ' MidpointRounding.AwayFromZero: 7,5% of 33,33 =
                                            ' 2,49975 becomes 2,50. The later models use the same
                                            ' formula for discounts.
                                            Valor_Desconto = Math.Round(CDec(txt_Desconto.Text) * CDec(Valor_Item) / 100, 2, MidpointRounding.AwayFromZero)
                                            Percentual_Desconto = txt_Desconto.Text

                                            If CDbl(Valor_Desconto) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Desconto não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            Percentual_Maximo_Desconto = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "PR_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Arr_Dados_Pagamento(0), "", "", True)
                                            If Not IsNumeric(Percentual_Maximo_Desconto) Then Percentual_Maximo_Desconto = 0
                                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                                If CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                                    MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." &
                                                           "Percenutal Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                    Variaveis.frm_Chamou = Me.Name
                                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                                    If Not Variaveis.X_Autorizou_Credito Then
                                                        Exit Sub
                                                    End If
                                                End If
                                            End If

                                            ' Driver call with code "D%" and the trimmed
                                            ' percentage text; a return of 1 means success. Any
                                            ' other value goes to the return helper below, and the
                                            ' UPDATE runs only if that helper returns True.
                                            Variaveis.iRetorno = iCFLancarDescontoItem_ECF_Daruma(txt_NrItem.Text.Trim, "D%", txt_Desconto.Text.Trim)
                                            If Variaveis.iRetorno <> 1 Then
                                                If Not DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno) Then
                                                    Exit Sub
                                                End If
                                            End If
                                            Percentual_Desconto = txt_Desconto.Text
                                        Else
                                            ' Amount mode: the typed value is both the amount
                                            ' checked against the total and the value stored in
                                            ' VL_DESCONTO_ITEM.
                                            Valor_Desconto = txt_Desconto.Text
                                            Percentual_Desconto = (CDbl(txt_Desconto.Text) / CDbl(Valor_Item)) * 100

                                            If CDbl(Valor_Desconto) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Desconto não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            Percentual_Maximo_Desconto = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "VL_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Arr_Dados_Pagamento(0), "", "", False)
                                            If Not IsNumeric(Percentual_Maximo_Desconto) Then Percentual_Maximo_Desconto = 0
                                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                                If CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                                    MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." &
                                                           "Valor Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                    Variaveis.frm_Chamou = Me.Name
                                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                                    If Not Variaveis.X_Autorizou_Credito Then
                                                        Exit Sub
                                                    End If
                                                End If
                                            End If

                                            ' Amount discount uses code "D$" with the trimmed
                                            ' typed amount; the same return rule applies.
                                            Variaveis.iRetorno = iCFLancarDescontoItem_ECF_Daruma(txt_NrItem.Text.Trim, "D$", txt_Desconto.Text.Trim)
                                            If Variaveis.iRetorno <> 1 Then
                                                If Not DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno) Then
                                                    Exit Sub
                                                End If
                                            End If
                                            Valor_Desconto = txt_Desconto.Text
                                        End If
                                        Call CnBanco.Execute("UPDATE DBO.TBL_PDV_ITENS SET " &
                                                             "PR_DESCONTO = " & Replace(CDbl(Percentual_Desconto), ",", ".") & ", " &
                                                             "VL_DESCONTO_ITEM =" & Replace(CalcularValorComPrecisao(CDbl(Valor_Desconto)), ",", ".") & " " &
                                                             "WHERE (CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & txt_NrItem.Text & ")")

                                        Call prj_PDV.frm_Principal.Atualiza_SubTotal()
                                    Else
                                        If X_DescPercentual.Checked Then
                                            ' The percentage surcharge is not rounded here: 7,5%
                                            ' of 33,33 gives 2,49975, and the stored amount is
                                            ' what CalcularValorComPrecisao makes of it.
                                            Valor_Acrescimo = CDbl(txt_Desconto.Text) / 100 * Valor_Item

                                            If CDbl(Valor_Acrescimo) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Acréscimo não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            ' Surcharge codes are "A%" and "A$", mirroring "D%"
                                            ' and "D$" for discounts; the driver receives the
                                            ' typed percentage.
                                            Variaveis.iRetorno = iCFLancarAcrescimoItem_ECF_Daruma(txt_NrItem.Text.Trim, "A%", txt_Desconto.Text.Trim)
                                            If Variaveis.iRetorno <> 1 Then
                                                If Not DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno) Then
                                                    Exit Sub
                                                End If
                                            End If
                                            Valor_Acrescimo = CDbl(txt_Desconto.Text) / 100 * Valor_Item
                                        Else
                                            Valor_Acrescimo = txt_Desconto.Text

                                            If CDbl(Valor_Acrescimo) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Acréscimo não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            ' The amount surcharge passes Valor_Acrescimo, which
                                            ' at this point holds the typed text, without
                                            ' trimming.
                                            Variaveis.iRetorno = iCFLancarAcrescimoItem_ECF_Daruma(txt_NrItem.Text, "A$", Valor_Acrescimo)
                                            If Variaveis.iRetorno <> 1 Then
                                                If Not DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno) Then
                                                    Exit Sub
                                                End If
                                            End If
                                            Valor_Acrescimo = txt_Desconto.Text
                                        End If
                                        Call CnBanco.Execute("UPDATE DBO.TBL_PDV_ITENS SET " &
                                                             "VL_ACRESCIMO_ITEM = " & Replace(CalcularValorComPrecisao(CDbl(Valor_Acrescimo)), ",", ".") & " " &
                                                             "WHERE (CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & txt_NrItem.Text & ")")

                                        Valor_Acrescimo = CalcularValorComPrecisao(CDbl(Valor_Acrescimo))

                                        Call prj_PDV.frm_Principal.Atualiza_SubTotal()
                                    End If

                                ' Both models share one command, AcresceItemFiscal, for discounts
                                ' and surcharges; a negative value marks a discount.
                                Case Is = ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet ' Impressoras Urano FiscNet
                                    If X_Desconto Then
                                        If X_DescPercentual.Checked Then
                                            Valor_Desconto = Math.Round(CDec(txt_Desconto.Text) * CDec(Valor_Item) / 100, 2, MidpointRounding.AwayFromZero)
                                            Percentual_Desconto = txt_Desconto.Text

                                            If CDbl(Valor_Desconto) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Desconto não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            Percentual_Maximo_Desconto = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "PR_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Arr_Dados_Pagamento(0), "", "", True)
                                            If Not IsNumeric(Percentual_Maximo_Desconto) Then Percentual_Maximo_Desconto = 0
                                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                                If CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                                    MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." &
                                                           "Percenutal Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                    Variaveis.frm_Chamou = Me.Name
                                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                                    If Not Variaveis.X_Autorizou_Credito Then
                                                        Exit Sub
                                                    End If
                                                End If
                                            End If

                                            ' The parameter list is reset, then Cancelar "False",
                                            ' the item number and the two value fields are added.
                                            ' A percentage discount of 10 is sent as
                                            ' ValorPercentual -10 with ValorAcrescimo 0.
                                            Call Urano_ECF.FiscNet_Limpa_Parametros()
                                            Call Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "Cancelar", "False", 0)
                                            Call Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "NumItem", txt_NrItem.Text, 0)
                                            Call Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "ValorAcrescimo", 0, 0)
                                            Call Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "ValorPercentual", CDbl(txt_Desconto.Text) * -1, 9)
                                            Call Urano_ECF.DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "AcresceItemFiscal")
                                            ' If the return-check helper reports a failure, the
                                            ' handler ends before the UPDATE, leaving the item row
                                            ' unchanged.
                                            If Not Urano_ECF.FiscNet_Verifica_iRetorno_Impressora("Suprimento/Sangria - DLLG2_ExecutaComando: AcresceItemFiscal", True) Then
                                                Exit Sub
                                            End If

                                            Percentual_Desconto = txt_Desconto.Text
                                        Else
                                            ' Amount mode keeps the typed amount for
                                            ' VL_DESCONTO_ITEM and derives the stored percentage
                                            ' from it.
                                            Valor_Desconto = txt_Desconto.Text
                                            Percentual_Desconto = (CDbl(txt_Desconto.Text) / CDbl(Valor_Item)) * 100

                                            If CDbl(Valor_Desconto) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Desconto não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            Percentual_Maximo_Desconto = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "VL_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Arr_Dados_Pagamento(0), "", "", True)
                                            If Not IsNumeric(Percentual_Maximo_Desconto) Then Percentual_Maximo_Desconto = 0
                                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                                If CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                                    MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." &
                                                           "Valor Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                    Variaveis.frm_Chamou = Me.Name
                                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                                    If Not Variaveis.X_Autorizou_Credito Then
                                                        Exit Sub
                                                    End If
                                                End If
                                            End If

                                            ' Amount discount: ValorAcrescimo carries the negated
                                            ' amount and ValorPercentual 0, so a discount of 5 is
                                            ' sent as -5.
                                            Call Urano_ECF.FiscNet_Limpa_Parametros()
                                            Call Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "Cancelar", "False", 0)
                                            Call Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "NumItem", txt_NrItem.Text, 0)
                                            Call Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "ValorAcrescimo", CDbl(txt_Desconto.Text) * -1, 9)
                                            Call Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "ValorPercentual", 0, 9)
                                            Call Urano_ECF.DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "AcresceItemFiscal")
                                            If Not Urano_ECF.FiscNet_Verifica_iRetorno_Impressora("Suprimento/Sangria - DLLG2_ExecutaComando: AcresceItemFiscal", True) Then
                                                Exit Sub
                                            End If

                                            ' After a successful command, the stored percentage is
                                            ' recomputed as amount / total * 100.
                                            Percentual_Desconto = (CDbl(txt_Desconto.Text) / CDbl(Valor_Item)) * 100
                                        End If
                                        Call CnBanco.Execute("UPDATE DBO.TBL_PDV_ITENS SET " &
                                                             "PR_DESCONTO = " & Replace(CDbl(Percentual_Desconto), ",", ".") & ", " &
                                                             "VL_DESCONTO_ITEM = " & Replace(CalcularValorComPrecisao(CDbl(Valor_Desconto)), ",", ".") & " " &
                                                             "WHERE (CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & txt_NrItem.Text & ")")

                                        Call prj_PDV.frm_Principal.Atualiza_SubTotal()
                                    Else
                                        If X_DescPercentual.Checked Then
                                            ' The percentage surcharge amount is not rounded here;
                                            ' it is only compared with the total and then stored
                                            ' through CalcularValorComPrecisao.
                                            Valor_Acrescimo = CDbl(txt_Desconto.Text) / 100 * Valor_Item

                                            If CDbl(Valor_Acrescimo) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Acréscimo não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            ' Surcharges send the same parameters with positive
                                            ' values: the percentage in ValorPercentual here, the
                                            ' amount in ValorAcrescimo in the branch below.
                                            Call Urano_ECF.FiscNet_Limpa_Parametros()
                                            Call Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "Cancelar", "False", 0)
                                            Call Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "NumItem", txt_NrItem.Text, 0)
                                            Call Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "ValorAcrescimo", 0, 9)
                                            Call Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "ValorPercentual", CDbl(txt_Desconto.Text), 9)
                                            Call Urano_ECF.DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "AcresceItemFiscal")
                                            If Not Urano_ECF.FiscNet_Verifica_iRetorno_Impressora("Suprimento/Sangria - DLLG2_ExecutaComando: AcresceItemFiscal", True) Then
                                                Exit Sub
                                            End If

                                            ' Amount stored for a percentage surcharge: percent /
                                            ' 100 * total, recomputed after the command.
                                            Valor_Acrescimo = (CDbl(txt_Desconto.Text) / 100) * CDbl(Valor_Item)
                                        Else
                                            Valor_Acrescimo = txt_Desconto.Text

                                            If CDbl(Valor_Acrescimo) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Acréscimo não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            Call Urano_ECF.FiscNet_Limpa_Parametros()
                                            Call Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "Cancelar", "False", 0)
                                            Call Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "NumItem", txt_NrItem.Text, 0)
                                            ' Amount surcharge: ValorAcrescimo holds the positive
                                            ' typed amount and ValorPercentual is 0.
                                            Call Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "ValorAcrescimo", CDbl(txt_Desconto.Text), 9)
                                            Call Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "ValorPercentual", 0, 9)
                                            Call Urano_ECF.DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "AcresceItemFiscal")
                                            If Not Urano_ECF.FiscNet_Verifica_iRetorno_Impressora("Suprimento/Sangria - DLLG2_ExecutaComando: AcresceItemFiscal", True) Then
                                                Exit Sub
                                            End If

                                            Valor_Acrescimo = txt_Desconto.Text
                                        End If
                                        Call CnBanco.Execute("UPDATE DBO.TBL_PDV_ITENS SET " &
                                                             "VL_ACRESCIMO_ITEM = " & Replace(CalcularValorComPrecisao(CDbl(Valor_Acrescimo)), ",", ".") & " " &
                                                             "WHERE (CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & txt_NrItem.Text & ")")

                                        Valor_Acrescimo = CalcularValorComPrecisao(CDbl(Valor_Acrescimo))

                                        Call prj_PDV.frm_Principal.Atualiza_SubTotal()
                                    End If

                                Case Is = ModeloImpressora.Epson ' Impressoras EPSON
                                    ' The same last-item rule that ran before the
                                    ' existing-adjustment checks, repeated inside this model's
                                    ' branch.
                                    If CDbl(txt_NrItem.Text) > CDbl(NrLastItem) Then
                                        MsgBox("Desconto/Acréscimo não aplicado!" & vbNewLine & "O Item Informado não existe no Cupom Fiscal.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                        Exit Sub
                                    End If
                                    If txt_NrItem.Text <> NrLastItem Then
                                        MsgBox("Desconto/Acréscimo não aplicado!" & vbNewLine & "A Impressora Fiscal permite Desconto/Acréscimo apenas no último item do Cupom Fiscal.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                        Exit Sub
                                    End If

                                    If X_Desconto Then
                                        If X_DescPercentual.Checked Then
                                            Valor_Desconto = Math.Round(CDec(txt_Desconto.Text) * CDec(Valor_Item) / 100, 2, MidpointRounding.AwayFromZero)
                                            Percentual_Desconto = txt_Desconto.Text

                                            If CDbl(Valor_Desconto) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Desconto não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            Percentual_Maximo_Desconto = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "PR_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Arr_Dados_Pagamento(0), "", "", False)
                                            If Not IsNumeric(Percentual_Maximo_Desconto) Then Percentual_Maximo_Desconto = 0
                                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                                If CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                                    MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." &
                                                           "Percenutal Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                    Variaveis.frm_Chamou = Me.Name
                                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                                    If Not Variaveis.X_Autorizou_Credito Then
                                                        Exit Sub
                                                    End If
                                                End If
                                            End If

                                            ' The printer helper receives the typed number with
                                            ' commas and dots stripped, so "10,50" becomes "1050".
                                            ' Across the four calls in this Case, the first
                                            ' Boolean is True for a discount and False for a
                                            ' surcharge, and the second is True for a percentage
                                            ' and False for an amount.
                                            Dim msgNrPA As String = Replace(txt_Desconto.Text, ",", "") : msgNrPA = Replace(msgNrPA, ".", "")
                                            Variaveis.iRetorno = EPSON_Fiscal_Desconto_Acrescimo_Item(msgNrPA, 2, True, True)
                                            Percentual_Desconto = txt_Desconto.Text
                                        Else
                                            ' Amount mode: the typed amount is checked against the
                                            ' item total and later stored in VL_DESCONTO_ITEM.
                                            Valor_Desconto = txt_Desconto.Text
                                            Percentual_Desconto = (CDbl(txt_Desconto.Text) / CDbl(Valor_Item)) * 100

                                            If CDbl(Valor_Desconto) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Desconto não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            Percentual_Maximo_Desconto = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "VL_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Arr_Dados_Pagamento(0), "", "", False)
                                            If Not IsNumeric(Percentual_Maximo_Desconto) Then Percentual_Maximo_Desconto = 0
                                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                                If CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                                    MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." &
                                                           "Valor Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                    Variaveis.frm_Chamou = Me.Name
                                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                                    If Not Variaveis.X_Autorizou_Credito Then
                                                        Exit Sub
                                                    End If
                                                End If
                                            End If

                                            Dim msgNrPA As String = Replace(txt_Desconto.Text, ",", "") : msgNrPA = Replace(msgNrPA, ".", "")
                                            Variaveis.iRetorno = EPSON_Fiscal_Desconto_Acrescimo_Item(msgNrPA, 2, True, False)
                                            ' The percentage stored in PR_DESCONTO is recomputed
                                            ' as amount / total * 100 after the call, for example
                                            ' 5 on 50 gives 10.
                                            Percentual_Desconto = (CDbl(txt_Desconto.Text) / CDbl(Valor_Item)) * 100
                                        End If
                                        Call CnBanco.Execute("UPDATE DBO.TBL_PDV_ITENS SET " &
                                                             "PR_DESCONTO = " & Replace(CDbl(Percentual_Desconto), ",", ".") & ", " &
                                                             "VL_DESCONTO_ITEM = " & Replace(CalcularValorComPrecisao(CDbl(Valor_Desconto)), ",", ".") & " " &
                                                             "WHERE (CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & txt_NrItem.Text & ")")

                                        Call prj_PDV.frm_Principal.Atualiza_SubTotal()
                                    Else
                                        Dim msgNrPA = ""
                                        If X_DescPercentual.Checked Then
                                            ' The percentage surcharge amount is percent / 100 *
                                            ' total, unrounded, and is only used for the check and
                                            ' the UPDATE.
                                            Valor_Acrescimo = CDbl(txt_Desconto.Text) / 100 * Valor_Item
                                            Percentual_Acrescimo = txt_Desconto.Text

                                            If CDbl(Valor_Acrescimo) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Acréscimo não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            msgNrPA = Replace(txt_Desconto.Text, ",", "") : msgNrPA = Replace(msgNrPA, ".", "")
                                            Variaveis.iRetorno = EPSON_Fiscal_Desconto_Acrescimo_Item(msgNrPA, 2, False, True)
                                            Percentual_Acrescimo = (CDbl(txt_Desconto.Text) / CDbl(Valor_Item) * 100)
                                        Else
                                            Valor_Acrescimo = txt_Desconto.Text
                                            ' The amount surcharge strips dots and commas the same
                                            ' way, so "2,00" becomes "200" before the call.
                                            msgNrPA = Replace(Valor_Acrescimo, ".", "") : msgNrPA = Replace(msgNrPA, ",", "")

                                            If CDbl(Valor_Acrescimo) >= CDbl(Valor_Item) Then

                                                MsgBox("Valor do Acréscimo não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            Variaveis.iRetorno = EPSON_Fiscal_Desconto_Acrescimo_Item(msgNrPA, 2, False, False)
                                            Valor_Acrescimo = txt_Desconto.Text
                                        End If

                                        ' The surcharge amount is stored through
                                        ' CalcularValorComPrecisao, like the other models'
                                        ' surcharge branches.
                                        Call CnBanco.Execute("UPDATE DBO.TBL_PDV_ITENS SET " &
                                                             "VL_ACRESCIMO_ITEM = " & Replace(CalcularValorComPrecisao(CDbl(Valor_Acrescimo)), ",", ".") & " " &
                                                             "WHERE (CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & txt_NrItem.Text & ")")

                                        Valor_Acrescimo = Replace(Valor_Acrescimo, ".", ",")

                                        Valor_Acrescimo = CalcularValorComPrecisao(CDbl(Valor_Acrescimo))

                                        Call prj_PDV.frm_Principal.Atualiza_SubTotal()
                                    End If

                                Case Is = ModeloImpressora.ElginX5 ' Impressoras Elgin
                                    If X_Desconto Then
                                        If X_DescPercentual.Checked Then
                                            ' Percentage discount amount, rounded to two places
                                            ' away from zero, used for the total check and the
                                            ' stored VL_DESCONTO_ITEM.
                                            Valor_Desconto = Math.Round(CDec(txt_Desconto.Text) * CDec(Valor_Item) / 100, 2, MidpointRounding.AwayFromZero)
                                            Percentual_Desconto = txt_Desconto.Text

                                            If CDbl(Valor_Desconto) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Desconto não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            Percentual_Maximo_Desconto = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "PR_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Arr_Dados_Pagamento(0), "", "", False)
                                            If Not IsNumeric(Percentual_Maximo_Desconto) Then Percentual_Maximo_Desconto = 0
                                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                                If CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                                    MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." &
                                                           "Percenutal Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                    Variaveis.frm_Chamou = Me.Name
                                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                                    If Not Variaveis.X_Autorizou_Credito Then
                                                        Exit Sub
                                                    End If
                                                End If
                                            End If

                                            ' The driver function takes the item, "D" or "A" for
                                            ' discount or surcharge, "%" or "$" for percentage or
                                            ' amount, and the value. For a percentage discount
                                            ' that value is Percentual_Desconto, set to the typed
                                            ' text above.
                                            Variaveis.iRetorno = Elgin_AcrescimoDescontoItemMFD(txt_NrItem.Text, "D", "%", Percentual_Desconto)
                                            ' A return other than 1 is reported through the
                                            ' model's return-check helper, and the handler ends
                                            ' before the UPDATE.
                                            If Variaveis.iRetorno <> 1 Then
                                                Call Elgin_Verifica_iRetorno_Impressora("Descontos - Elgin_AcrescimoDescontoItemMFD")
                                                Exit Sub
                                            Else
                                                Percentual_Desconto = txt_Desconto.Text
                                            End If
                                        Else
                                            Valor_Desconto = txt_Desconto.Text
                                            Percentual_Desconto = (CDbl(txt_Desconto.Text) / CDbl(Valor_Item)) * 100

                                            If CDbl(Valor_Desconto) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Desconto não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            Percentual_Maximo_Desconto = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "VL_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Arr_Dados_Pagamento(0), "", "", False)
                                            If Not IsNumeric(Percentual_Maximo_Desconto) Then Percentual_Maximo_Desconto = 0
                                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                                If CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                                    MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." &
                                                           "Valor Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                    Variaveis.frm_Chamou = Me.Name
                                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                                    If Not Variaveis.X_Autorizou_Credito Then
                                                        Exit Sub
                                                    End If
                                                End If
                                            End If

                                            ' The amount discount sends Valor_Desconto, which in
                                            ' this path is the typed amount.
                                            Variaveis.iRetorno = Elgin_AcrescimoDescontoItemMFD(txt_NrItem.Text, "D", "$", Valor_Desconto)
                                            If Variaveis.iRetorno <> 1 Then
                                                Call Elgin_Verifica_iRetorno_Impressora("Descontos - Elgin_AcrescimoDescontoItemMFD")
                                                Exit Sub
                                            Else
                                                Percentual_Desconto = (CDbl(txt_Desconto.Text) / CDbl(Valor_Item)) * 100
                                            End If
                                        End If
                                        ' Unlike most branches, this UPDATE writes
                                        ' CDbl(Valor_Desconto) directly instead of passing it
                                        ' through CalcularValorComPrecisao. In percentage mode
                                        ' that amount was already rounded to two places above.
                                        Call CnBanco.Execute("UPDATE DBO.TBL_PDV_ITENS SET " &
                                                             "PR_DESCONTO = " & Replace(CDbl(Percentual_Desconto), ",", ".") & ", " &
                                                             "VL_DESCONTO_ITEM = " & Replace(CDbl(Valor_Desconto), ",", ".") & " " &
                                                             "WHERE (CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & txt_NrItem.Text & ")")

                                        Call prj_PDV.frm_Principal.Atualiza_SubTotal()
                                    Else
                                        If X_DescPercentual.Checked Then
                                            Valor_Acrescimo = CDbl(txt_Desconto.Text) / 100 * Valor_Item

                                            If CDbl(Valor_Acrescimo) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Acréscimo não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            ' The percentage surcharge passes the typed text with
                                            ' "A" and "%".
                                            Variaveis.iRetorno = Elgin_AcrescimoDescontoItemMFD(txt_NrItem.Text, "A", "%", txt_Desconto.Text)
                                            If Variaveis.iRetorno <> 1 Then
                                                Call Elgin_Verifica_iRetorno_Impressora("Descontos - Elgin_AcrescimoDescontoItemMFD")
                                                Exit Sub
                                            Else
                                                Valor_Acrescimo = CDbl(txt_Desconto.Text) / 100 * Valor_Item
                                            End If
                                        Else
                                            Valor_Acrescimo = txt_Desconto.Text

                                            If CDbl(Valor_Acrescimo) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Acréscimo não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            ' The amount surcharge sends Valor_Acrescimo, which
                                            ' holds the typed text at this point; a return other
                                            ' than 1 ends the handler before the UPDATE.
                                            Variaveis.iRetorno = Elgin_AcrescimoDescontoItemMFD(txt_NrItem.Text, "A", "$", Valor_Acrescimo)
                                            If Variaveis.iRetorno <> 1 Then
                                                Call Elgin_Verifica_iRetorno_Impressora("Descontos - Elgin_AcrescimoDescontoItemMFD")
                                                Exit Sub
                                            Else
                                                Valor_Acrescimo = txt_Desconto.Text
                                            End If
                                        End If
                                        Call CnBanco.Execute("UPDATE DBO.TBL_PDV_ITENS SET " &
                                                             "VL_ACRESCIMO_ITEM = " & Replace(CalcularValorComPrecisao(CDbl(Valor_Acrescimo)), ",", ".") & " " &
                                                             "WHERE (CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & txt_NrItem.Text & ")")

                                        Valor_Acrescimo = CalcularValorComPrecisao(CDbl(Valor_Acrescimo))

                                        Call prj_PDV.frm_Principal.Atualiza_SubTotal()
                                    End If

                                Case Is = ModeloImpressora.Sweda
                                    If X_Desconto Then
                                        If X_DescPercentual.Checked Then
                                            ' This model calls
                                            ' ECF_ECF.ECF_AcrescimoDescontoItemMFD with the same
                                            ' "D"/"A" and "%"/"$" codes; the discount amount is
                                            ' rounded to two places as in the neighbouring
                                            ' branches.
                                            Valor_Desconto = Math.Round(CDec(txt_Desconto.Text) * CDec(Valor_Item) / 100, 2, MidpointRounding.AwayFromZero)
                                            Percentual_Desconto = txt_Desconto.Text

                                            If CDbl(Valor_Desconto) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Desconto não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            Percentual_Maximo_Desconto = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "PR_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Arr_Dados_Pagamento(0), "", "", False)
                                            If Not IsNumeric(Percentual_Maximo_Desconto) Then Percentual_Maximo_Desconto = 0
                                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                                If CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                                    MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." &
                                                           "Percenutal Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                    Variaveis.frm_Chamou = Me.Name
                                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                                    If Not Variaveis.X_Autorizou_Credito Then
                                                        Exit Sub
                                                    End If
                                                End If
                                            End If

                                            ' Percentual_Desconto still holds the typed percentage
                                            ' from above when it is passed here.
                                            Call ECF_ECF.ECF_AcrescimoDescontoItemMFD(txt_NrItem.Text, "D", "%", Percentual_Desconto)
                                            Percentual_Desconto = txt_Desconto.Text
                                        Else
                                            Valor_Desconto = txt_Desconto.Text
                                            Percentual_Desconto = (CDbl(txt_Desconto.Text) / CDbl(Valor_Item)) * 100

                                            If CDbl(Valor_Desconto) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Desconto não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            Percentual_Maximo_Desconto = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "VL_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Arr_Dados_Pagamento(0), "", "", False)
                                            If Not IsNumeric(Percentual_Maximo_Desconto) Then Percentual_Maximo_Desconto = 0
                                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                                If CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                                    MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." &
                                                           "Valor Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                    Variaveis.frm_Chamou = Me.Name
                                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                                    If Not Variaveis.X_Autorizou_Credito Then
                                                        Exit Sub
                                                    End If
                                                End If
                                            End If

                                            ' The amount discount sends Valor_Desconto, which in
                                            ' this path is the typed text. The stored percentage
                                            ' is then recomputed from it.
                                            Call ECF_ECF.ECF_AcrescimoDescontoItemMFD(txt_NrItem.Text, "D", "$", Valor_Desconto)
                                            Percentual_Desconto = (CDbl(txt_Desconto.Text) / CDbl(Valor_Item)) * 100
                                        End If
                                        Call CnBanco.Execute("UPDATE DBO.TBL_PDV_ITENS SET " &
                                                             "PR_DESCONTO = " & Replace(CDbl(Percentual_Desconto), ",", ".") & ", " &
                                                             "VL_DESCONTO_ITEM = " & Replace(CalcularValorComPrecisao(CDbl(Valor_Desconto)), ",", ".") & " " &
                                                             "WHERE (CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & txt_NrItem.Text & ")")

                                        Call prj_PDV.frm_Principal.Atualiza_SubTotal()
                                    Else
                                        If X_DescPercentual.Checked Then
                                            Valor_Acrescimo = CDbl(txt_Desconto.Text) / 100 * Valor_Item

                                            If CDbl(Valor_Acrescimo) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Acréscimo não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            ' Percentage surcharge: the stored amount, percent /
                                            ' 100 * total, is computed again after the call.
                                            Call ECF_ECF.ECF_AcrescimoDescontoItemMFD(txt_NrItem.Text, "A", "%", txt_Desconto.Text)
                                            Valor_Acrescimo = CDbl(txt_Desconto.Text) / 100 * Valor_Item
                                        Else
                                            Valor_Acrescimo = txt_Desconto.Text

                                            If CDbl(Valor_Acrescimo) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Acréscimo não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            ' The amount surcharge passes the typed text directly.
                                            Call ECF_ECF.ECF_AcrescimoDescontoItemMFD(txt_NrItem.Text, "A", "$", txt_Desconto.Text)
                                            Valor_Acrescimo = txt_Desconto.Text
                                        End If
                                        Call CnBanco.Execute("UPDATE DBO.TBL_PDV_ITENS SET " &
                                                             "VL_ACRESCIMO_ITEM = " & Replace(CalcularValorComPrecisao(CDbl(Valor_Acrescimo)), ",", ".") & " " &
                                                             "WHERE (CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & txt_NrItem.Text & ")")

                                        Valor_Acrescimo = CalcularValorComPrecisao(CDbl(Valor_Acrescimo))

                                        Call prj_PDV.frm_Principal.Atualiza_SubTotal()
                                    End If

                                ' No device call in this Case. After the same checks, the
                                ' adjustment goes to the database and to a shared Variaveis field.
                                Case Is = ModeloImpressora.Nfce
                                    If X_Desconto Then
                                        If X_DescPercentual.Checked Then
                                            ' Percentage discount amount rounded to two places
                                            ' away from zero. It is the value later copied to
                                            ' Variaveis and stored in VL_DESCONTO_ITEM.
                                            Valor_Desconto = Math.Round(CDec(txt_Desconto.Text) * CDec(Valor_Item) / 100, 2, MidpointRounding.AwayFromZero)
                                            Percentual_Desconto = txt_Desconto.Text

                                            If CDbl(Valor_Desconto) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Desconto não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            Percentual_Maximo_Desconto = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "PR_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Arr_Dados_Pagamento(0), "", "", False)
                                            If Not IsNumeric(Percentual_Maximo_Desconto) Then Percentual_Maximo_Desconto = 0
                                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                                If CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                                    MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." &
                                                           "Percenutal Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                    Variaveis.frm_Chamou = Me.Name
                                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                                    If Not Variaveis.X_Autorizou_Credito Then
                                                        Exit Sub
                                                    End If
                                                End If
                                            End If

                                            Percentual_Desconto = txt_Desconto.Text
                                        Else
                                            Valor_Desconto = txt_Desconto.Text
                                            Percentual_Desconto = (CDbl(txt_Desconto.Text) / CDbl(Valor_Item)) * 100

                                            If CDbl(Valor_Desconto) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Desconto não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            Percentual_Maximo_Desconto = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "VL_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Arr_Dados_Pagamento(0), "", "", False)
                                            If Not IsNumeric(Percentual_Maximo_Desconto) Then Percentual_Maximo_Desconto = 0
                                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                                If CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                                    MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." &
                                                           "Valor Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                    Variaveis.frm_Chamou = Me.Name
                                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                                    If Not Variaveis.X_Autorizou_Credito Then
                                                        Exit Sub
                                                    End If
                                                End If
                                            End If

                                            ' The stored percentage in amount mode is amount /
                                            ' total * 100, the same as the value computed before
                                            ' the checks.
                                            Percentual_Desconto = (CDbl(txt_Desconto.Text) / CDbl(Valor_Item)) * 100
                                        End If
                                        ' The discount amount is also left in
                                        ' Variaveis.descontoDemaisDocumentos, overwriting any
                                        ' earlier value. The surcharge branch below does the same
                                        ' with acrescimoDemaisDocumentos.
                                        Variaveis.descontoDemaisDocumentos = CDec(Valor_Desconto)
                                        Call CnBanco.Execute("UPDATE DBO.TBL_PDV_ITENS SET " &
                                                             "PR_DESCONTO = " & Replace(CDbl(Percentual_Desconto), ",", ".") & ", " &
                                                             "VL_DESCONTO_ITEM = " & Replace(CalcularValorComPrecisao(CDbl(Valor_Desconto)), ",", ".") & " " &
                                                             "WHERE (CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & txt_NrItem.Text & ")")

                                        Call prj_PDV.frm_Principal.Atualiza_SubTotal()
                                    Else
                                        If X_DescPercentual.Checked Then
                                            ' The percentage surcharge is rounded to two places
                                            ' away from zero here, unlike the unrounded surcharge
                                            ' formulas of several other models: 7,5% of 33,33
                                            ' gives 2,50.
                                            Valor_Acrescimo = Math.Round(CDec(txt_Desconto.Text) * CDec(Valor_Item) / 100, 2, MidpointRounding.AwayFromZero)

                                            If CDbl(Valor_Acrescimo) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Acréscimo não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If
                                        Else
                                            Valor_Acrescimo = txt_Desconto.Text

                                            If CDbl(Valor_Acrescimo) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Acréscimo não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If
                                        End If
                                        Variaveis.acrescimoDemaisDocumentos = CDec(Valor_Acrescimo)
                                        Call CnBanco.Execute("UPDATE DBO.TBL_PDV_ITENS SET " &
                                                             "VL_ACRESCIMO_ITEM = " & Replace(CalcularValorComPrecisao(CDbl(Valor_Acrescimo)), ",", ".") & " " &
                                                             "WHERE (CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & txt_NrItem.Text & ")")

                                        Valor_Acrescimo = CalcularValorComPrecisao(CDbl(Valor_Acrescimo))

                                        Call prj_PDV.frm_Principal.Atualiza_SubTotal()
                                    End If

                                Case Is = ModeloImpressora.PririroUsb ' Impressoras Pririro MFD
                                    If X_Desconto Then
                                        If X_DescPercentual.Checked Then
                                            ' Percentage discount rounded to two places. The
                                            ' driver below receives the typed percentage, not this
                                            ' amount.
                                            Valor_Desconto = Math.Round(CDec(txt_Desconto.Text) * CDec(Valor_Item) / 100, 2, MidpointRounding.AwayFromZero)
                                            Percentual_Desconto = txt_Desconto.Text

                                            If CDbl(Valor_Desconto) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Desconto não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            Percentual_Maximo_Desconto = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "PR_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Arr_Dados_Pagamento(0), "", "", False)
                                            If Not IsNumeric(Percentual_Maximo_Desconto) Then Percentual_Maximo_Desconto = 0
                                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                                If CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                                    MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." &
                                                           "Percenutal Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                    Variaveis.frm_Chamou = Me.Name
                                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                                    If Not Variaveis.X_Autorizou_Credito Then
                                                        Exit Sub
                                                    End If
                                                End If
                                            End If

                                            ' The model's driver function takes the "D"/"A" and
                                            ' "%"/"$" codes. A return other than 1 is reported
                                            ' through its return-check helper, and the handler
                                            ' ends before the UPDATE.
                                            Variaveis.iRetorno = Pririro_ECF.Pririro_FI_AcrescimoDescontoItemMFD(txt_NrItem.Text, "D", "%", Percentual_Desconto)
                                            If Variaveis.iRetorno <> 1 Then
                                                Call Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Descontos - Pririro_FI_AcrescimoDescontoItemMFD", False)
                                                Exit Sub
                                            End If
                                            Percentual_Desconto = txt_Desconto.Text
                                        Else
                                            Valor_Desconto = txt_Desconto.Text
                                            Percentual_Desconto = (CDbl(txt_Desconto.Text) / CDbl(Valor_Item)) * 100

                                            If CDbl(Valor_Desconto) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Desconto não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            Percentual_Maximo_Desconto = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "VL_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Arr_Dados_Pagamento(0), "", "", False)
                                            If Not IsNumeric(Percentual_Maximo_Desconto) Then Percentual_Maximo_Desconto = 0
                                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                                If CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                                    MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." &
                                                           "Valor Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                    Variaveis.frm_Chamou = Me.Name
                                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                                    If Not Variaveis.X_Autorizou_Credito Then
                                                        Exit Sub
                                                    End If
                                                End If
                                            End If

                                            ' The amount discount sends Valor_Desconto, the typed
                                            ' amount, under the same return rule.
                                            Variaveis.iRetorno = Pririro_ECF.Pririro_FI_AcrescimoDescontoItemMFD(txt_NrItem.Text, "D", "$", Valor_Desconto)
                                            If Variaveis.iRetorno <> 1 Then
                                                Call Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Descontos - Pririro_FI_AcrescimoDescontoItemMFD", False)
                                                Exit Sub
                                            End If
                                            Valor_Desconto = txt_Desconto.Text
                                            Percentual_Desconto = (CDbl(txt_Desconto.Text) / CDbl(Valor_Item)) * 100
                                        End If
                                        ' Like the branch with the "D"/"A" helper above, this
                                        ' UPDATE writes CDbl(Valor_Desconto) without
                                        ' CalcularValorComPrecisao.
                                        Call CnBanco.Execute("UPDATE DBO.TBL_PDV_ITENS SET " &
                                                             "PR_DESCONTO = " & Replace(CDbl(Percentual_Desconto), ",", ".") & ", " &
                                                             "VL_DESCONTO_ITEM = " & Replace(CDbl(Valor_Desconto), ",", ".") & " " &
                                                             "WHERE (CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & txt_NrItem.Text & ")")

                                        Call prj_PDV.frm_Principal.Atualiza_SubTotal()
                                    Else
                                        If X_DescPercentual.Checked Then
                                            ' The percentage surcharge is rounded to two places.
                                            ' Percentual_Acrescimo, the typed text, is what the
                                            ' driver receives.
                                            Valor_Acrescimo = Math.Round(CDec(txt_Desconto.Text) * CDec(Valor_Item) / 100, 2, MidpointRounding.AwayFromZero)
                                            Percentual_Acrescimo = txt_Desconto.Text

                                            If CDbl(Valor_Acrescimo) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Acréscimo não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            Variaveis.iRetorno = Pririro_ECF.Pririro_FI_AcrescimoDescontoItemMFD(txt_NrItem.Text, "A", "%", Percentual_Acrescimo)
                                            If Variaveis.iRetorno <> 1 Then
                                                Call Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Descontos - Pririro_FI_AcrescimoDescontoItemMFD", False)
                                                Exit Sub
                                            End If
                                            Percentual_Acrescimo = txt_Desconto.Text
                                        Else
                                            Valor_Acrescimo = txt_Desconto.Text

                                            If CDbl(Valor_Acrescimo) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Acréscimo não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            ' The amount surcharge sends Valor_Acrescimo, the
                                            ' typed text, and stops before the UPDATE on any
                                            ' return other than 1.
                                            Variaveis.iRetorno = Pririro_ECF.Pririro_FI_AcrescimoDescontoItemMFD(txt_NrItem.Text, "A", "$", Valor_Acrescimo)
                                            If Variaveis.iRetorno <> 1 Then
                                                Call Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Descontos - Pririro_FI_AcrescimoDescontoItemMFD", False)
                                                Exit Sub
                                            End If
                                            Valor_Acrescimo = txt_Desconto.Text
                                        End If
                                        Call CnBanco.Execute("UPDATE DBO.TBL_PDV_ITENS SET " &
                                                             "VL_ACRESCIMO_ITEM = " & Replace(CalcularValorComPrecisao(CDbl(Valor_Acrescimo)), ",", ".") & " " &
                                                             "WHERE (CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & txt_NrItem.Text & ")")

                                        Valor_Acrescimo = CalcularValorComPrecisao(CDbl(Valor_Acrescimo))

                                        Call prj_PDV.frm_Principal.Atualiza_SubTotal()
                                    End If

                                ' These two models share a branch with no device call. After the
                                ' checks, only TBL_PDV_ITENS is updated and the subtotal
                                ' refreshed; unlike the earlier Case without a device call,
                                ' nothing is copied to Variaveis.
                                Case Is = ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                                    If X_Desconto Then
                                        If X_DescPercentual.Checked Then
                                            ' Percentage discount amount rounded to two places
                                            ' away from zero, stored through
                                            ' CalcularValorComPrecisao below.
                                            Valor_Desconto = Math.Round(CDec(txt_Desconto.Text) * CDec(Valor_Item) / 100, 2, MidpointRounding.AwayFromZero)
                                            Percentual_Desconto = txt_Desconto.Text

                                            If CDbl(Valor_Desconto) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Desconto não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            Percentual_Maximo_Desconto = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "PR_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Arr_Dados_Pagamento(0), "", "", False)
                                            If Not IsNumeric(Percentual_Maximo_Desconto) Then Percentual_Maximo_Desconto = 0
                                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                                If CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                                    MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." &
                                                           "Percenutal Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                    Variaveis.frm_Chamou = Me.Name
                                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                                    If Not Variaveis.X_Autorizou_Credito Then
                                                        Exit Sub
                                                    End If
                                                End If
                                            End If

                                            Percentual_Desconto = txt_Desconto.Text
                                        Else
                                            Valor_Desconto = txt_Desconto.Text
                                            Percentual_Desconto = (CDbl(txt_Desconto.Text) / CDbl(Valor_Item)) * 100

                                            If CDbl(Valor_Desconto) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Desconto não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If

                                            Percentual_Maximo_Desconto = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "VL_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Arr_Dados_Pagamento(0), "", "", False)
                                            If Not IsNumeric(Percentual_Maximo_Desconto) Then Percentual_Maximo_Desconto = 0
                                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                                If CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                                    MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." &
                                                           "Valor Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                    Variaveis.frm_Chamou = Me.Name
                                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                                    If Not Variaveis.X_Autorizou_Credito Then
                                                        Exit Sub
                                                    End If
                                                End If
                                            End If

                                            Percentual_Desconto = (CDbl(txt_Desconto.Text) / CDbl(Valor_Item)) * 100
                                        End If
                                        Call CnBanco.Execute("UPDATE DBO.TBL_PDV_ITENS SET " &
                                                             "PR_DESCONTO = " & Replace(CDbl(Percentual_Desconto), ",", ".") & ", " &
                                                             "VL_DESCONTO_ITEM = " & Replace(CalcularValorComPrecisao(CDbl(Valor_Desconto)), ",", ".") & " " &
                                                             "WHERE (CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & txt_NrItem.Text & ")")

                                        Call prj_PDV.frm_Principal.Atualiza_SubTotal()
                                    Else
                                        If X_DescPercentual.Checked Then
                                            ' The percentage surcharge is rounded to two places
                                            ' away from zero, the same as the discount formula.
                                            Valor_Acrescimo = Math.Round(CDec(txt_Desconto.Text) * CDec(Valor_Item) / 100, 2, MidpointRounding.AwayFromZero)

                                            If CDbl(Valor_Acrescimo) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Acréscimo não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If
                                        Else
                                            Valor_Acrescimo = txt_Desconto.Text

                                            If CDbl(Valor_Acrescimo) >= CDbl(Valor_Item) Then
                                                MsgBox("Valor do Acréscimo não pode ser igual ou maior que o Valor Total" & vbNewLine & "do Item do Cupom.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                                Exit Sub
                                            End If
                                        End If

                                        Call CnBanco.Execute("UPDATE DBO.TBL_PDV_ITENS SET " &
                                                             "VL_ACRESCIMO_ITEM = " & Replace(CalcularValorComPrecisao(CDbl(Valor_Acrescimo)), ",", ".") & " " &
                                                             "WHERE (CD_PDV = " & prj_PDV.frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & txt_NrItem.Text & ")")

                                        Valor_Acrescimo = CalcularValorComPrecisao(CDbl(Valor_Acrescimo))

                                        Call prj_PDV.frm_Principal.Atualiza_SubTotal()
                                    End If
                            End Select
                        End If
                    End If
                End If
            End If

            Dim Vetor_Valor_Desconto() As String = Split(Valor_Desconto, ",")
            If Vetor_Valor_Desconto.Length > 1 Then
                If Vetor_Valor_Desconto(1) > 2 Then
                    Valor_Desconto = Vetor_Valor_Desconto(0) & "," & Mid(Vetor_Valor_Desconto(1), 1, 2)
                End If
            End If

            Dim Vetor_Valor_Acrescimo() As String = Split(Valor_Acrescimo, ",")
            If Vetor_Valor_Acrescimo.Length > 1 Then
                If Vetor_Valor_Acrescimo(1) > 2 Then
                    Valor_Acrescimo = Vetor_Valor_Acrescimo(0) & "," & Mid(Vetor_Valor_Acrescimo(1), 1, 2)
                End If
            End If

            ' Clears the shared caller marker, which Load set and the approval requests may have
            ' replaced, so it does not keep this form's value after the form ends.
            Variaveis.frm_Chamou = ""

            ' Dispose ends the form after a completed request, a zero amount or a model with no
            ' Case. Most refusals above exit earlier and leave the form open for correction.
            Me.Dispose()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the form closes, for example through Me.Close after a declined promotion. It
    ''' clears frm_Chamou and passes the form to Libera_Form.
    ''' </summary>
    Private Sub frm_Descontos_Acrescimo_Item_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Variaveis.frm_Chamou = ""
        Call Libera_Form(Me)
    End Sub

    Private Sub frm_Descontos_Acrescimo_Item_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' The form-level key handler delegates to Enter_Tab with this form and the key event.
            Call Enter_Tab(Me, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "natureza do evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Load sets the mode and the printer object before the first confirm can run.
    ''' </summary>
    Private Sub frm_Descontos_Acrescimo_Item_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ' The caller's form name is read from Variaveis.frm_Nome and kept in frm_Chamou. Only
            ' the exact value "frm_Principal_Acrescimo_Item" switches to surcharge mode; any other
            ' value leaves discount mode.
            Variaveis.frm_Chamou = Variaveis.frm_Nome
            If Variaveis.frm_Chamou = "frm_Principal_Acrescimo_Item" Then
                X_Desconto = False
            End If

            ' Built on every load, whatever model is configured, although only one printer Case
            ' uses it.
            ImpressoraECF = Pririro.Fiscal.ECF.ImpressoraFiscal.Construir
            ' A non-empty mensagemPadraoPafNFCe of the main form is appended to the title in
            ' parentheses, giving "Title (message)".
            If Not String.IsNullOrEmpty(frm_Principal.mensagemPadraoPafNFCe) Then
                Me.Text = String.Format("{0} ({1})", Me.Text, frm_Principal.mensagemPadraoPafNFCe)
            End If
            Application.DoEvents()
            ' Normalizes the amount box at startup so it shows a numeric value before the user
            ' types.
            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(sender As System.Object, e As System.EventArgs) Handles btn_Cancelar.Click
        ' Cancel disposes the form; nothing in the sale or on the printer changes.
        Me.Dispose()
    End Sub


    ''' <summary>
    ''' Enter moves focus to the next control through SendKeys. Otherwise only digits, backspace
    ''' (Chr(8)) and the comma (Chr(44)) get through, so the box accepts non-negative numbers with a
    ''' decimal comma and no dot or sign. Pasted text is still covered by the IsNumeric test in
    ''' Formata_Campos.
    ''' </summary>
    Private Sub txt_Desconto_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Desconto.KeyPress
        If e.KeyChar = Chr(13) Then
            SendKeys.Send("{TAB}")
        Else
            Select Case e.KeyChar
                Case "0" To "9"
                    e.Handled = False
                Case Chr(8)
                    e.Handled = False
                Case Chr(44)
                    e.Handled = False
                Case Else
                    e.Handled = True
            End Select
        End If
    End Sub

    Private Sub txt_Desconto_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Desconto.Validating
        ' Leaving the box normalizes it again, so a bad value becomes 0 before focus moves on.
        Call Formata_Campos()
    End Sub

    ''' <summary>
    ''' The same filter as the amount box without the comma, because item numbers are digits only.
    ''' </summary>
    Private Sub txt_NrItem_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrItem.KeyPress
        If e.KeyChar = Chr(13) Then
            SendKeys.Send("{TAB}")
        Else
            Select Case e.KeyChar
                Case "0" To "9"
                    e.Handled = False
                Case Chr(8)
                    e.Handled = False
                Case Else
                    e.Handled = True
            End Select
        End If
    End Sub
End Class

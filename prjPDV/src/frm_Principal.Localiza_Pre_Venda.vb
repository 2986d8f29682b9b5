' Replays a stored pre-sale into the current sale. It reads the item rows of the pre-sale
' identified by Cd_Pre_Venda and, for each row, fills the product, quantity and unit-price boxes
' and a fresh Promocao, then calls Vender_Item_Global to register the item. A stored discount and
' then a stored surcharge are each sent through a per-model Select Case on
' Codigo_Modelo_Impressora, written to TBL_PDV_ITENS for that item, and reflected by
' Atualiza_SubTotal and Carrega_Grid. Rows flagged as cancelled are then cancelled through
' Cancelar_Item_Importado using the running row counter, and any exception is handed to
' Trata_Erros instead of being rethrown.
Imports Pririro.Fiscal
Imports Pririro

Imports System.Threading

Imports ADODB

Imports jalneMex
Imports Mivorio.Parametros

Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.DBO

Imports Mivorio.Empresarial.Repositorio

Imports Mivorio.Empresarial.Utilitarios

Imports Mivorio.Empresarial.Bibliotecas

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region "Variáveis "

#End Region

    ''' <summary>
    ''' X_Cancelar_Pre_Venda is passed unchanged to Vender_Item_Global for every row; this method
    ''' never branches on it itself.
    ''' </summary>
    Private Sub Localiza_Pre_Venda(ByVal X_Cancelar_Pre_Venda As Boolean)

        Try
            ' Cont is the 1-based position of the current row in read order, so the third row read
            ' calls Cancelar_Item_Importado with 3. It advances once per row, whether or not the
            ' row is cancelled.
            Dim Cont As Int64 = 1
            ' Declared as String but initialised with 0, so both amounts start as the text "0".
            ' Some printer branches use them for the formatted amount before the database update.
            Dim Valor_Acrescimo_Item As String = 0
            Dim Valor_Desconto_Item As String = 0

            ' With a zero or negative pre-sale code the lookup is skipped entirely, and only the
            ' grid reload at the end runs.
            If Cd_Pre_Venda > 0 Then

                st_Status.Text = "Aguarde... Pesquisando Itens Da Pré-Venda."

                Dim Rc_Pre_Venda As New ADODB.Recordset
                Dim Ds_Pre_Venda As String = String.Empty

                With Rc_Pre_Venda
                    .ActiveConnection = ConexaoBd.CnBanco
                    ' A client-side cursor makes ADO fill RecordCount, which the emptiness check
                    ' after opening depends on.
                    .CursorLocation = CursorLocationEnum.adUseClientBatch
                    ' State 1 means the recordset is already open, so it is closed before the new
                    ' query is run on it.
                    If .State = 1 Then
                        .Close()
                    End If
                End With

                ' The query has no ORDER BY, so rows, and therefore the Cont values used for
                ' cancellation, follow the order the database returns.
                Ds_Pre_Venda = " SELECT CD_PRE_VENDA, " & _
                               "        CD_PRODUTO," & _
                               "        NR_QUANTIDADE, " & _
                               "        VL_UNITARIO, " & _
                               "        CD_ITEM, " & _
                               "        VL_DESCONTO, " & _
                               "        VL_ACRESCIMO," & _
                               "        VL_TOTAL, " & _
                               "        CD_NOME_PROMOCAO," & _
                               "        DT_INICIO_PROMOCAO," & _
                               "        DT_FIM_PROMOCAO," & _
                               "        X_PROMOCAO," & _
                               "        X_CANCELADO" & _
                               " FROM   DBO.TBL_PDV_PRE_VENDA_ITENS" & _
                               " WHERE  CD_PRE_VENDA = " & Cd_Pre_Venda

                ' Abrir_RecordSet runs the query on the recordset and is also given the current
                ' method and form names.
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                Me.Name, Rc_Pre_Venda, Ds_Pre_Venda)
                Ds_Pre_Venda = String.Empty

                ' For a pre-sale with no item rows the loop never runs, but the recordset is still
                ' closed further down.
                If Rc_Pre_Venda.RecordCount > 0 Then
                    Rc_Pre_Venda.MoveFirst()

                    st_Status.Text = "Aguarde... Pesquisando Itens Da Pré-Venda."

                    Do While Not Rc_Pre_Venda.EOF

                        ' Every row resets the search label to product code before its product
                        ' code is placed in txt_Codigo_Barra.
                        lbl_Codigo_Pesquisa.Text = "CÓDIGO PRODUTO"

                        ' These boxes are filled before Vender_Item_Global is called, so each
                        ' row's product, quantity and unit price are in place when the item is
                        ' sold.
                        txt_Codigo_Barra.Text = Rc_Pre_Venda.Fields("CD_PRODUTO").Value
                        txt_NrQuantidade.Text = Rc_Pre_Venda.Fields("NR_QUANTIDADE").Value
                        txt_VlUnitario.Text = Rc_Pre_Venda.Fields("VL_UNITARIO").Value

                        ' A new Promocao per row keeps the previous item's promotion code or dates
                        ' from carrying over when this row's fields are null or invalid.
                        Me.Promocao = New Promocao
                        X_Produto_Promocao = Rc_Pre_Venda.Fields("X_PROMOCAO").Value

                        ' Each optional promotion field is copied only if it passes IsNumeric or
                        ' IsDate. A null or non-matching value leaves the new Promocao's default.
                        If IsNumeric(Rc_Pre_Venda.Fields("CD_NOME_PROMOCAO").Value) Then
                            Me.Promocao.CodigoPromocao = Rc_Pre_Venda.Fields("CD_NOME_PROMOCAO").Value
                        End If

                        If IsDate(Rc_Pre_Venda.Fields("DT_INICIO_PROMOCAO").Value) Then
                            Me.Promocao.DataInicio = Rc_Pre_Venda.Fields("DT_INICIO_PROMOCAO").Value
                        End If

                        If IsDate(Rc_Pre_Venda.Fields("DT_FIM_PROMOCAO").Value) Then
                            Me.Promocao.DataFim = Rc_Pre_Venda.Fields("DT_FIM_PROMOCAO").Value
                        End If

                        ' The item is sold first; the discount, surcharge and cancellation steps
                        ' below all work on the item just registered.
                        Vender_Item_Global(X_Cancelar_Pre_Venda, False, False, 0, False, "")

                        ' For the two models in this list the thread pauses 500 ms after each sold
                        ' item before any further printer command is sent.
                        If Funcoes.Contains(Codigo_Modelo_Impressora, New Long() {ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet}) Then Thread.Sleep(500)

                        '########## INICIO - DESCONTO DE ITEM OU CUPOM ###################################################################################################
                        If Not X_CancelaDesconto_Item Then
                            ' The discount block is skipped entirely while X_CancelaDesconto_Item
                            ' is True; the surcharge block below has no such guard. Nr_Item takes
                            ' the item number stored in the pre-sale row.
                            Nr_Item = Rc_Pre_Venda.Fields("CD_ITEM").Value

                            ' Only a positive discount triggers the printer command, the database
                            ' update and the refresh; zero skips all three.
                            If CDbl(Rc_Pre_Venda.Fields("VL_DESCONTO").Value) > 0.0 Then
                                ' Each model receives the discount in its own format. A model with
                                ' no Case here gets no printer command, but the database update
                                ' below still runs.
                                Select Case Codigo_Modelo_Impressora
                                    Case ModeloImpressora.Pririro 'Pririro.
                                        ImpressoraECF.Cupom.DescontarItem(Nr_Item, ECF.TipoAcrescimoDesconto.Valor, CDbl(Rc_Pre_Venda.Fields("VL_DESCONTO").Value))

                                    Case ModeloImpressora.Daruma 'Daruma.
                                        ' The amount is formatted with two decimals and digit
                                        ' grouping, so 1234.5 becomes 1,234.50 with the current
                                        ' culture's separators. Any return other than 1 is passed
                                        ' to the model's error display routine.
                                        iRetorno = iCFLancarDescontoItem_ECF_Daruma(CStr(Nr_Item), "D$", Format(CDbl(Rc_Pre_Venda.Fields("VL_DESCONTO").Value), "#,##0.00"))

                                        If iRetorno <> 1 Then
                                            DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                        End If

                                    Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet '[ URANO / URANO_USB ]

                                        FiscNet_Limpa_Parametros()
                                        DLLG2_AdicionaParam(iRetorno_FiscNet, "Cancelar", "False", 0)
                                        DLLG2_AdicionaParam(iRetorno_FiscNet, "NumItem", CStr(Nr_Item), 0)

                                        ' The discount goes through the AcresceItemFiscal command
                                        ' as a negative ValorAcrescimo: a discount of 2.50 is sent
                                        ' as -2.5, with ValorPercentual 0.
                                        DLLG2_AdicionaParam(iRetorno_FiscNet, "ValorAcrescimo", CDbl(Rc_Pre_Venda.Fields("VL_DESCONTO").Value) * -1, PhpType.TpFloat)
                                        DLLG2_AdicionaParam(iRetorno_FiscNet, "ValorPercentual", 0, PhpType.TpFloat)
                                        DLLG2_ExecutaComando(iRetorno_FiscNet, "AcresceItemFiscal")

                                        ' If the return check fails, the whole method exits at
                                        ' once. The remaining rows are not processed, the
                                        ' recordset is not closed and the final grid reload does
                                        ' not run.
                                        If Not FiscNet_Verifica_iRetorno_Impressora("Localiza Pre_Venda - DLLG2_ExecutaComando: AcresceItemFiscal", True) Then Exit Sub

                                    Case ModeloImpressora.Epson 'Epson.

                                        ' Both separators are stripped from the field's text, so a
                                        ' discount of 12.75 is sent as "1275".
                                        Dim Epson_Desconto As String = Replace(Rc_Pre_Venda.Fields("VL_DESCONTO").Value, ",", "")
                                        Epson_Desconto = Replace(Epson_Desconto, ".", "")

                                        iRetorno = EPSON_Fiscal_Desconto_Acrescimo_Item(Epson_Desconto, 2, True, False)
                                        If iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Localiza Pre_Venda - EPSON_Fiscal_Desconto_Acrescimo_Item")
                                        Epson_Desconto = Nothing

                                    Case ModeloImpressora.ElginX5 'Elgin.
                                        Valor_Desconto_Item = Format(CDbl(Rc_Pre_Venda.Fields("VL_DESCONTO").Value), "#,##0.00")
                                        iRetorno = Elgin_AcrescimoDescontoItemMFD(CStr(Nr_Item), "D", "$", Valor_Desconto_Item)
                                        If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("Localiza Pre_Venda - Elgin_AcrescimoDescontoItemMFD")

                                    Case ModeloImpressora.Sweda 'Sweda.
                                        Valor_Desconto_Item = Format(CDbl(Rc_Pre_Venda.Fields("VL_DESCONTO").Value), "#,##0.00")
                                        iRetorno = ECF_AcrescimoDescontoItemMFD(CStr(Nr_Item), "D", "$", Valor_Desconto_Item)
                                        If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("Localiza Pre_Venda - ECF_AcrescimoDescontoItemMFD")

                                    Case ModeloImpressora.Nfce

                                        Valor_Desconto_Item = Format(CDbl(Rc_Pre_Venda.Fields("VL_DESCONTO").Value), "#,##0.00")

                                    Case ModeloImpressora.PririroUsb 'Pririro - 4200TH / MP4200TH
                                        Dim Pririro_Desconto As String = String.Empty

                                        ' The space buffer is replaced by the formatted text. Mid
                                        ' then caps the amount at 14 characters and the item
                                        ' number at its first 3 characters.
                                        Pririro_Desconto = Space(14)
                                        Pririro_Desconto = Format(CDbl(Rc_Pre_Venda.Fields("VL_DESCONTO").Value), "#,##0.00")

                                        iRetorno = Pririro_FI_AcrescimoDescontoItemMFD(Mid(Nr_Item, 1, 3), "D", "$", Mid(Pririro_Desconto, 1, 14))

                                        If iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Localiza Pre_Venda - Pririro_FI_AcrescimoDescontoItemMFD", False)
                                        Pririro_Desconto = Nothing

                                    Case ModeloImpressora.SatCfe

                                        Valor_Desconto_Item = Format(CDbl(Rc_Pre_Venda.Fields("VL_DESCONTO").Value), "#,##0.00")

                                End Select

                                ' After the Select, the raw field value is what gets written to
                                ' the database, regardless of which branch ran.
                                Valor_Desconto_Item = Rc_Pre_Venda.Fields("VL_DESCONTO").Value
                                ' The percentage is the discount relative to the row's VL_TOTAL: 5
                                ' off a total of 50 gives 10. A zero VL_TOTAL gives a non-finite
                                ' Double rather than an exception at this line.
                                Pr_Desconto_Item = CDbl(Rc_Pre_Venda.Fields("VL_DESCONTO").Value) / CDbl(Rc_Pre_Venda.Fields("VL_TOTAL").Value) * 100

                                ' Valores.
                                Call RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV_ITENS" &
                                                                                     " SET VL_DESCONTO_ITEM = " & Replace(CDbl(Valor_Desconto_Item), ",", ".") & ", " &
                                                                                     "PR_DESCONTO = " & Replace(CDbl(Pr_Desconto_Item), ",", ".") &
                                                                                     " WHERE (CD_PDV = " & st_PDV.Text & ") AND " &
                                                                                     "(CD_ITEM = " & Nr_Item & ")")

                                ' Totals and the grid are refreshed after each discounted item so
                                ' the screen matches the updated row.
                                Atualiza_SubTotal()
                                Carrega_Grid()
                            End If
                        End If
                        '########## FIM - DESCONTO DE ITEM OU CUPOM #####################################################################################################


                        '########## INICIO - ACRESCIMO DE ITEM OU CUPOM #################################################################################################
                        If CDbl(Rc_Pre_Venda.Fields("VL_ACRESCIMO").Value) > 0.0 Then
                            ' Surcharges follow the discount path with "A" flags instead of "D".
                            ' They are applied even when X_CancelaDesconto_Item is True, and the
                            ' item number is read again from the row.
                            Nr_Item = Rc_Pre_Venda.Fields("CD_ITEM").Value

                            Select Case Codigo_Modelo_Impressora
                                Case ModeloImpressora.Pririro 'Pririro.
                                    ImpressoraECF.Cupom.AcrescerItem(Nr_Item, ECF.TipoAcrescimoDesconto.Valor, CDbl(Rc_Pre_Venda.Fields("VL_ACRESCIMO").Value))

                                Case ModeloImpressora.Daruma 'Daruma.
                                    iRetorno = iCFLancarAcrescimoItem_ECF_Daruma(CStr(Nr_Item), "A$", Format(CDbl(Rc_Pre_Venda.Fields("VL_ACRESCIMO").Value), "#,##0.00"))

                                    If iRetorno <> 1 Then
                                        DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                    End If

                                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet '[ URANO / URANO_USB ]

                                    FiscNet_Limpa_Parametros()
                                    DLLG2_AdicionaParam(iRetorno_FiscNet, "Cancelar", "False", 0)
                                    DLLG2_AdicionaParam(iRetorno_FiscNet, "NumItem", CStr(Nr_Item), 0)

                                    ' Unlike the discount path, the surcharge is sent as a
                                    ' positive ValorAcrescimo: 3.00 goes as 3.
                                    DLLG2_AdicionaParam(iRetorno_FiscNet, "ValorAcrescimo", CDbl(Rc_Pre_Venda.Fields("VL_ACRESCIMO").Value), PhpType.TpFloat)
                                    DLLG2_AdicionaParam(iRetorno_FiscNet, "ValorPercentual", 0, PhpType.TpFloat)
                                    DLLG2_ExecutaComando(iRetorno_FiscNet, "AcresceItemFiscal")

                                    ' A failed return check exits the method here too, leaving
                                    ' later rows unprocessed.
                                    If Not FiscNet_Verifica_iRetorno_Impressora("Localiza Pre_Venda - DLLG2_ExecutaComando: AcresceItemFiscal", True) Then Exit Sub

                                Case ModeloImpressora.Epson 'Epson.

                                    Dim Epson_Acrescimo As String = Replace(Rc_Pre_Venda.Fields("VL_ACRESCIMO").Value, ",", "")
                                    Epson_Acrescimo = Replace(Epson_Acrescimo, ".", "")

                                    ' This is the same call as the discount branch; only the third
                                    ' argument, here False, tells it the amount is a surcharge.
                                    iRetorno = EPSON_Fiscal_Desconto_Acrescimo_Item(Epson_Acrescimo, 2, False, False)
                                    If iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Localiza Pre_Venda - EPSON_Fiscal_Desconto_Acrescimo_Item")
                                    Epson_Acrescimo = Nothing

                                Case ModeloImpressora.ElginX5 'Elgin.
                                    Valor_Acrescimo_Item = Format(CDbl(Rc_Pre_Venda.Fields("VL_ACRESCIMO").Value), "#,##0.00")
                                    iRetorno = Elgin_AcrescimoDescontoItemMFD(CStr(Nr_Item), "A", "$", Valor_Acrescimo_Item)
                                    If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("Localiza Pre_Venda - Elgin_AcrescimoDescontoItemMFD")

                                Case ModeloImpressora.Sweda 'Sweda.
                                    Valor_Acrescimo_Item = Format(CDbl(Rc_Pre_Venda.Fields("VL_ACRESCIMO").Value), "#,##0.00")
                                    iRetorno = ECF_AcrescimoDescontoItemMFD(CStr(Nr_Item), "A", "$", Valor_Acrescimo_Item)
                                    If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("Localiza Pre_Venda - ECF_AcrescimoDescontoItemMFD")

                                Case ModeloImpressora.Nfce
                                    Valor_Acrescimo_Item = Format(CDbl(Rc_Pre_Venda.Fields("VL_ACRESCIMO").Value), "#,##0.00")

                                Case ModeloImpressora.PririroUsb 'Pririro - 4200TH / MP4200TH
                                    Dim Pririro_Acrescimo As String = String.Empty

                                    Pririro_Acrescimo = Space(14)
                                    Pririro_Acrescimo = Format(CDbl(Rc_Pre_Venda.Fields("VL_ACRESCIMO").Value), "#,##0.00")

                                    ' As with the discount, the item number is cut to its first 3
                                    ' characters and the amount to 14.
                                    iRetorno = Pririro_FI_AcrescimoDescontoItemMFD(Mid(Nr_Item, 1, 3), "A", "$", Mid(Pririro_Acrescimo, 1, 14))
                                    If iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Localiza Pre_Venda - Pririro_FI_AcrescimoDescontoItemMFD", False)
                                    Pririro_Acrescimo = Nothing

                                Case ModeloImpressora.SatCfe
                                    Valor_Acrescimo_Item = Format(CDbl(Rc_Pre_Venda.Fields("VL_ACRESCIMO").Value), "#,##0.00")

                            End Select

                            Valor_Acrescimo_Item = Rc_Pre_Venda.Fields("VL_ACRESCIMO").Value
                            ' The surcharge percentage is taken against VL_TOTAL: 3 on a total of
                            ' 60 gives 5.
                            Pr_Acrescimo_Item = CDbl(Rc_Pre_Venda.Fields("VL_ACRESCIMO").Value) / CDbl(Rc_Pre_Venda.Fields("VL_TOTAL").Value) * 100

                            ' Valores e Parametros.
                            Call RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV_ITENS" &
                                                                                 " SET VL_ACRESCIMO_ITEM = " & Replace(CDbl(Valor_Acrescimo_Item), ",", ".") & ", " &
                                                                                 "PR_ACRESCIMO = " & Replace(CDbl(Pr_Acrescimo_Item), ",", ".") &
                                                                                 " WHERE (CD_PDV = " & st_PDV.Text & ") AND " &
                                                                                 "(CD_ITEM = " & Nr_Item & ")")

                            ' Here the grid is reloaded before the subtotal, the reverse of the
                            ' discount block's order.
                            Carrega_Grid()
                            Atualiza_SubTotal()

                        End If
                        '########## FIM - ACRESCIMO DE ITEM OU CUPOM ####################################################################################################

                        '########## INICIO - CANCELAMENTO DO ITEM #######################################################################################################
                        If Rc_Pre_Venda.Fields("X_CANCELADO").Value = True Then
                            ' Cancellation uses the row position Cont, not CD_ITEM, so it refers
                            ' to the item by the order in which rows were read. It runs after any
                            ' discount or surcharge for the same row.
                            Call Cancelar_Item_Importado(Cont)
                        End If
                        '########## FIM - CANCELAMENTO DO ITEM ##########################################################################################################

                        Cont += 1
                        ' Cont is incremented just before this, so the counter and the cursor move
                        ' together for every row.
                        Rc_Pre_Venda.MoveNext()
                    Loop

                End If

                ' The recordset is closed only if it is still open; the local references are then
                ' released.
                If Rc_Pre_Venda.State = 1 Then Rc_Pre_Venda.Close()

                Rc_Pre_Venda = Nothing
                Ds_Pre_Venda = Nothing
                Rc_Pre_Venda = Nothing

            End If

            ' This reload runs on every path that does not throw or exit early, including when no
            ' pre-sale was set.
            Carrega_Grid()
            Cont = 0

            Valor_Acrescimo_Item = Nothing
            Valor_Desconto_Item = Nothing

        Catch Excecao As Exception

            ' The exception message and method name are handed to Trata_Erros with the form's
            ' name. Items already sold before the failure stay in the sale.
            Call Trata_Erros(Excecao.Message & vbCrLf _
                                    & "Natureza do Evento: " &
                                    System.Reflection.MethodBase.GetCurrentMethod().Name,
                             Me.Name, Nothing)

        End Try

    End Sub

End Class

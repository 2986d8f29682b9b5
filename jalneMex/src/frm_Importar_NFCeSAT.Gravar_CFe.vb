' Imports one parsed SAT CFe coupon into the point-of-sale tables and, if the form asks for it,
' into the financial tables. Gravar_CFe first writes or updates one TBL_PDV header row. For status
' "6000" it then writes one TBL_PDV_ITENS row per product that has a known material, plus a
' cash-book entry or a receivable title with installments for each payment. For status "7000" it
' marks the header cancelled and deletes the financial rows linked to it. The CD_PDV key, read
' back after the header update, ties all later rows together, and every step shares the connection
' Variaveis.CnBanco and the form field SqlPesq. On success the file goes to
' Copia_Arquivo_Importado; on an exception the rows linked to the header are deleted and the file
' goes to Copia_Arquivo_Invalido.
Imports ADODB
Imports nMivorio.SATCFe
Imports nMivorio.SATCFe.CFe
Imports nMivorio.Tools
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Entities.Financeiro
Imports Utils
Partial Public Class frm_Importar_NFCeSAT
    Inherits System.Windows.Forms.Form

#Region "Tratamento dos XML"

    ''' <summary>
    ''' Runs once per coupon. The early payment check is the only code that sets xmlInvalido to
    ''' True, and in every other case it keeps the caller's value. This lets a caller tell a
    ''' rejected coupon apart from one that was written or that failed with an exception.
    ''' </summary>
    Private Sub Gravar_CFe(cfe As CFeInfCFe_, caminho As String, Cfexml As Byte(), chCfe As String, ByRef xmlInvalido As Boolean)
        ' Holds the header's CD_PDV once the header is saved and stays empty until then. The Catch
        ' block tests it with IsNumeric to decide whether any rows need to be removed.
        Dim strRegistro As String = String.Empty

        Try
            Dim cfeVO = cfe
            Dim cfeIDEVO = CType(cfe.ide, CFeInfCFeIde_)
            Dim cfeEMITVO = CType(cfe.emit, CFeInfCFeEmit_)
            Dim cfeDestVO = cfe.dest
            Dim cfeDetVO = cfe.det_
            Dim cfeINFADICVO = cfe.infAdic
            Dim cfeTotalVO = CType(cfe.total, CFeInfCFeTotal_)
            Dim cfePagamentoVO = cfe.MPComTroco

            ' Reads dEmi as yyyyMMdd: characters 7–8, 5–6 and 1–4 are rearranged into dd/MM/yyyy.
            ' Later steps parse this string with CDate and Date.Parse and also write it straight
            ' into the date columns.
            Dim Dt_Emiss = Mid(cfeIDEVO.dEmi, 7, 2) & "/" & Mid(cfeIDEVO.dEmi, 5, 2) & "/" & Mid(cfeIDEVO.dEmi, 1, 4)
            ' Built from dEmi in exactly the same way, and used only for the protocol and
            ' cancellation-protocol date columns.
            Dim Dt_Protocolo = Mid(cfeIDEVO.dEmi, 7, 2) & "/" & Mid(cfeIDEVO.dEmi, 5, 2) & "/" & Mid(cfeIDEVO.dEmi, 1, 4)

            ' Resolves the customer from the dest group. Its Codigo, CnpjCpf, Nome and Endereco
            ' fill the header, and its Codigo also fills the financial rows.
            Dim vo_CLIENTE = CarregarCliente(cfeDestVO, False)

            TreeView.Nodes.Add("Gravando NFC-e " & cfeIDEVO.nCFe & ".")

            ' Looks up a default payment form code once. Both status paths write it to the header,
            ' whatever payments the coupon carries.
            Dim FormaPagamento As String = Funcoes.Busca_Campo_Tabela(Name, "CD_FORMA_PAGAMENTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "DS_FORMA_PAGAMENTO = 'A VISA' OR CD_TIPO_PAGAMENTO = 0", "")

            ' Runs before any database write. If a "7000" coupon has the payment-type combo on its
            ' first entry, and its first payment's cMP maps to a default form whose Codigo is 0,
            ' the coupon is flagged invalid and left without a header, item or financial row.
            If cfeVO.status = "7000" AndAlso cmbTipoPagamento.SelectedIndex = 0 AndAlso cfePagamentoVO.Count > 0 Then
                If ObterPadraoTipoPagamento(CInt(cfePagamentoVO.Item(0).cMP))?.Codigo = 0 Then
                    xmlInvalido = True
                    Exit Sub
                End If
            End If

            ' The client-side cursor makes RecordCount reliable, and each lookup below uses it to
            ' tell an existing row from a missing one.
            Dim mAdoRs = New Recordset
            With mAdoRs
                .CursorLocation = CursorLocationEnum.adUseClient
                .ActiveConnection = Variaveis.CnBanco
                If .State = 1 Then .Close()

                ' A "6000" coupon is matched by coupon number plus emission date; any other is
                ' matched by its key with the "CFe" prefix, which is written below in the same
                ' form. Re-importing the same file therefore finds and updates the same header
                ' instead of adding a second one.
                If cfeVO.status = "6000" Then
                    SqlPesq = "SELECT * FROM DBO.TBL_PDV WHERE (NR_CUPOM_FISCAL = '" & CInt(cfeIDEVO.nCFe) & "') AND (DT_CUPOM_FISCAL = CONVERT(DATETIME, '" & Format(CDate(Dt_Emiss), "yyyy-MM-dd") & "', 102))"
                Else
                    SqlPesq = "SELECT * FROM DBO.TBL_PDV WHERE (NR_CHAVE_NFE = 'CFe" & Replace(chCfe, "'", "''") & "')"
                End If
                .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                ' When nothing matches, AddNew starts a row. Otherwise the assignments below
                ' overwrite the row that was found. A "7000" coupon with no earlier sale row
                ' therefore produces a header that exists only in cancelled form.
                If .RecordCount <= 0 Then
                    Variaveis.st_Status.Text = "Aguarde... Gravando Cupom-Fiscal - " & cfeIDEVO.nCFe
                    ' DoEvents lets the status text and TreeView repaint while the import holds
                    ' the UI thread.
                    System.Windows.Forms.Application.DoEvents()

                    If cfeVO.status = "7000" Then
                        TreeView.Nodes.Add("Cupom " & cfeIDEVO.nCFe & " é de cancelamento, mas ainda não foi encontrado lançamento no sistema. Será gerado cupom cancelado.")
                    End If

                    .AddNew()
                End If

                .Fields("CD_EMPRESA").Value = impressoraStr.Empresa
                .Fields("CD_FILIAL").Value = impressoraStr.Filial
                ' These fields are written on both status paths, so a cancellation also refreshes
                ' the customer, printer, totals and key data of a header that already exists.
                .Fields("CD_CLIENTE").Value = vo_CLIENTE.Codigo
                .Fields("CD_USUARIO").Value = Codigo_Usuario
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Fields("CD_IMPRESSORA").Value = impressoraStr.Codigo
                .Fields("NR_CUPOM_FISCAL").Value = CInt(cfeIDEVO.nCFe)
                .Fields("VL_TOTAL_CUPOM").Value = cfeTotalVO.vCFe
                .Fields("NR_ITENS").Value = cfeDetVO.Count
                .Fields("CD_VENDEDOR").Value = impressoraStr.Vendedor
                .Fields("CD_TRANSPORTADOR").Value = impressoraStr.Transportador
                .Fields("NR_CAIXA").Value = impressoraStr.Caixa
                .Fields("NR_SERIE").Value = impressoraStr.SerieNumero
                .Fields("NR_CPFCNPJ").Value = vo_CLIENTE.CnpjCpf
                .Fields("X_INFORMOU_CPFCNPJ_CUPOM").Value = 1
                .Fields("DS_ENTIDADE_PDV").Value = vo_CLIENTE.Nome
                .Fields("DS_ENDERECO_ENTIDADE_PDV").Value = vo_CLIENTE.Endereco
                .Fields("NR_TIPO_NFE").Value = 1
                .Fields("CD_SERIE_NF").Value = impressoraStr.SerieCodigo
                .Fields("DS_CHAVE_CONSULTA_SAT").Value = chCfe
                .Fields("NR_CHAVE_NFE").Value = "CFe" & chCfe
                ' A tpAmb of 1 is stored as 2 and any other value as 1.
                .Fields("NR_AMBIENTE_NFE").Value = IIf(CDbl(cfeIDEVO.tpAmb) = 1, 2, 1)
                ' vOutro from the total group fills the addition column on both paths; the
                ' sale-only values follow in the branch below.
                .Fields("VL_ACRESCIMO").Value = cfeTotalVO.icmsTot.vOutro
                If cfeVO.status = "6000" Then
                    .Fields("CD_FORMA_PAGAMENTO").Value = FormaPagamento
                    .Fields("DT_LANCAMENTO").Value = Dt_Emiss
                    .Fields("HR_LANCAMENTO").Value = Dt_Emiss
                    .Fields("DT_CUPOM_FISCAL").Value = Dt_Emiss
                    .Fields("HR_CUPOM_FISCAL").Value = Dt_Emiss
                    .Fields("VL_DESCONTO").Value = cfeTotalVO.icmsTot.vDesc
                    .Fields("VL_BASE_ICMS").Value = cfeTotalVO.icmsTot.vProd
                    .Fields("VL_ICMS").Value = cfeTotalVO.icmsTot.vICMS
                    .Fields("VL_BASE_ICMS_SUBST").Value = 0
                    .Fields("VL_ICMS_SUBST").Value = 0
                    ' Stores the declared tax total as a percentage of the coupon total. For
                    ' example, 12,50 of tax on a total of 100,00 gives 12,5. When the tax total is
                    ' zero the column gets 0.
                    .Fields("NR_ALIQUOTA_TRIBUTOS_NF").Value = IIf(CDbl(cfeTotalVO.vCFeLei12741) > 0, CDbl(cfeTotalVO.vCFeLei12741) * 100 / CDbl(cfeTotalVO.vCFe), 0)
                    .Fields("VL_TRIBUTOS_NF").Value = cfeTotalVO.vCFeLei12741
                    ' The sale path stores status 2 and the XML bytes in IM_XML, next to the ICMS
                    ' totals taken from the total group.
                    .Fields("CD_STATUS").Value = 2
                    .Fields("IM_XML").Value = Cfexml ' Possibilita a Impressão da DANFCE.
                    .Fields("DT_PROTOCOLO_NFE").Value = Dt_Protocolo
                Else
                    ' The cancellation path sets status 4 and stores the XML and the protocol date
                    ' in the cancellation columns. On an existing sale row, the sale values,
                    ' IM_XML and the protocol date written by an earlier import stay unchanged.
                    .Fields("CD_FORMA_PAGAMENTO").Value = FormaPagamento
                    .Fields("DT_LANCAMENTO").Value = Dt_Emiss
                    .Fields("HR_LANCAMENTO").Value = Dt_Emiss
                    .Fields("DT_CUPOM_FISCAL").Value = Dt_Emiss
                    .Fields("HR_CUPOM_FISCAL").Value = Dt_Emiss
                    .Fields("CD_STATUS").Value = 4
                    .Fields("DT_PROTOCOLO_NFE_CANCELAMENTO").Value = Dt_Protocolo
                    .Fields("IM_XML_CANCELAMENTO").Value = Cfexml
                End If
                .Update()

                ' Reads the CD_PDV value back after Update. It becomes the key for the item rows,
                ' the stock call, the financial rows and the rollback in the Catch block.
                strRegistro = .Fields("CD_PDV").Value

                mAdoRs.Close()
                mAdoRs = Nothing
            End With

            ' Item and financial rows are written only for a "6000" coupon; the other status gets
            ' the deletion branch further down.
            If cfeVO.status = "6000" Then
                Dim mAdoRs2 = New Recordset
                mAdoRs2.CursorLocation = CursorLocationEnum.adUseClient
                mAdoRs2.ActiveConnection = Variaveis.CnBanco

                ' Both item triggers stay disabled for the whole item loop and are turned back on
                ' after it and in the Catch block. The rows written here therefore do not fire
                ' them.
                Variaveis.CnBanco.Execute("ALTER TABLE DBO.TBL_PDV_ITENS DISABLE TRIGGER TRG_TBL_PDV_ITENS_REGINSERIR")
                Variaveis.CnBanco.Execute("ALTER TABLE DBO.TBL_PDV_ITENS DISABLE TRIGGER TRG_TBL_PDV_ITENS_REGATUALIZAR")

                ' The counter rises only for products whose material was found, so the numbering
                ' has no gaps. With three products where the second has no material, the rows
                ' written are items 1 and 2.
                Dim Item As Integer = 0

                For Each det In cfeDetVO
                    ' GetCodigoMaterial maps the XML product to a material. A Codigo of zero or
                    ' less skips the product entirely: no item row is written and
                    ' ExecutarCalculaEstoque is not called.
                    Dim codigoMaterial = GetCodigoMaterial(det.produto_)

                    If codigoMaterial.Codigo > 0 Then
                        Dim Al_ICMS As Double = 0
                        Dim Bs_ICMS As Double = 0
                        Dim Vl_ICMS As Double = 0
                        Dim Al_PIS As Double = 0
                        Dim Bs_PIS As Double = 0
                        Dim Vl_PIS As Double = 0
                        Dim Al_COFINS As Double = 0
                        Dim Bs_COFINS As Double = 0
                        Dim Vl_COFINS As Double = 0
                        Dim Al_ISS As Double = 0
                        Dim Bs_ISS As Double = 0
                        Dim Vl_ISS As Double = 0
                        Dim strSitTributaria As String = String.Empty

                        With mAdoRs2
                            ' One recordset is reused for every item and closed before each new
                            ' query.
                            If .State = 1 Then .Close()

                            Item += 1

                            ' Looks up an item by header and item number, so importing the coupon
                            ' again overwrites its items instead of adding copies.
                            SqlPesq = "SELECT * FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = " & strRegistro & " And " & "(CD_ITEM = " & Item & ")"
                            .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                            If (.RecordCount <= 0) Then
                                Variaveis.st_Status.Text = "Aguarde... Gravando Cupom-Fiscal - " & cfeIDEVO.nCFe
                                System.Windows.Forms.Application.DoEvents()

                                .AddNew()
                            End If

                            ' The material's code, descriptions and unit come from the catalogue
                            ' lookup. CFOP, quantity, unit price, total and addition come from the
                            ' XML product as they are.
                            mAdoRs2.Fields("CD_PDV").Value = strRegistro
                            mAdoRs2.Fields("CD_ITEM").Value = Item
                            mAdoRs2.Fields("CD_MATERIAL").Value = codigoMaterial.Codigo
                            mAdoRs2.Fields("CD_CME").Value = codigoMaterial.NaturezaCodigo
                            mAdoRs2.Fields("DS_CME").Value = codigoMaterial.NaturezaDescricao
                            mAdoRs2.Fields("DS_MATERIAL").Value = codigoMaterial.Descricao
                            mAdoRs2.Fields("DS_UNIDADE").Value = codigoMaterial.UnidadeDescricao
                            mAdoRs2.Fields("DS_NATUREZA").Value = codigoMaterial.NaturezaDescricao
                            mAdoRs2.Fields("DS_CFOP").Value = det.produto_.CFOP
                            mAdoRs2.Fields("NR_QUANTIDADE").Value = det.produto_.qCom
                            mAdoRs2.Fields("VL_UNITARIO").Value = det.produto_.vUnCom
                            mAdoRs2.Fields("VL_TOTAL").Value = det.produto_.vProd
                            mAdoRs2.Fields("VL_TRIBUTOS_NF").Value = 0
                            mAdoRs2.Fields("VL_ACRESCIMO_ITEM").Value = det.produto_.vOutro

                            ' The discount is written only when it is numeric. Otherwise a new row
                            ' keeps the column default and an existing row keeps its earlier
                            ' value.
                            If IsNumeric(det.produto_.vDesc) Then
                                mAdoRs2.Fields("VL_DESCONTO_ITEM").Value = det.produto_.vDesc
                            End If

                            ' PIS
                            If Not det.imposto.PIS Is Nothing Then
                                ' The PIS group is chosen by the runtime type name of its Item.
                                ' Only the Aliq and Qtde variants fill values; NT, SN and Outr
                                ' leave all three PIS numbers at zero.
                                Select Case det.imposto.PIS.Item.GetType().Name
                                    Case "CFeInfCFeDetImpostoPISPISAliq"
                                        Dim pisALIQ As CFeInfCFeDetImpostoPISPISAliq = det.imposto.PIS.Item
                                        ' Dots in the XML numbers are replaced with commas so that
                                        ' the implicit conversions to Double read the decimals
                                        ' under a culture whose decimal separator is a comma.
                                        Al_PIS = Replace(pisALIQ.pPIS, ".", ",")
                                        Bs_PIS = Replace(pisALIQ.vBC, ".", ",")
                                        ' The value is the rate times the base as read, with no
                                        ' division by 100. For example, a rate of 0,0165 on a base
                                        ' of 100 gives 1,65.
                                        Vl_PIS = Replace(Al_PIS * Bs_PIS, ".", ",")
                                    Case "CFeInfCFeDetImpostoPISPISQtde"
                                        Dim pisQTDE As CFeInfCFeDetImpostoPISPISQtde = det.imposto.PIS.Item
                                        Al_PIS = Replace(pisQTDE.vAliqProd, ".", ",")
                                        ' In the quantity form the value is the rate per unit
                                        ' times the quantity base. For example, 0,10 on 30 units
                                        ' gives 3. Bs_PIS stays zero in this form.
                                        Vl_PIS = Replace(Al_PIS * CDbl(Replace(pisQTDE.qBCProd, ".", ",")), ".", ",")
                                    Case "CFeInfCFeDetImpostoPISPISNT"
                                    Case "CFeInfCFeDetImpostoPISPISSN"
                                    Case "CFeInfCFeDetImpostoPISPISOutr"
                                End Select
                            End If

                            ' COFINS
                            If Not det.imposto.COFINS Is Nothing Then
                                ' COFINS follows the same pattern as PIS. Only the Aliq and Qtde
                                ' variants fill values; the NT, SN and Outr variants leave zeros.
                                Select Case det.imposto.COFINS.Item.GetType().Name
                                    Case "CFeInfCFeDetImpostoCOFINSCOFINSAliq"
                                        Dim cofinsALIQ As CFeInfCFeDetImpostoCOFINSCOFINSAliq = det.imposto.COFINS.Item
                                        Al_COFINS = Replace(cofinsALIQ.pCOFINS, ".", ",")
                                        Bs_COFINS = Replace(cofinsALIQ.vBC, ".", ",")
                                        ' A rate of 0,076 on a base of 100 gives 7,6, again with
                                        ' no division by 100.
                                        Vl_COFINS = Replace(Al_COFINS * Bs_COFINS, ".", ",")
                                    Case "CFeInfCFeDetImpostoCOFINSCOFINSQtde"
                                        Dim cofinsQTDE As CFeInfCFeDetImpostoCOFINSCOFINSQtde = det.imposto.COFINS.Item
                                        Al_COFINS = Replace(cofinsQTDE.vAliqProd, ".", ",")
                                        Vl_COFINS = Replace(Al_COFINS * CDbl(Replace(cofinsQTDE.qBCProd, ".", ",")), ".", ",")
                                    Case "CFeInfCFeDetImpostoCOFINSCOFINSNT"
                                    Case "CFeInfCFeDetImpostoCOFINSCOFINSSN"
                                    Case "CFeInfCFeDetImpostoCOFINSCOFINSOutr"
                                End Select
                            End If

                            ' ISSQN
                            If Not det.imposto.Item Is Nothing Then
                                ' imposto.Item holds either the ISSQN group or the ICMS group, and
                                ' the two are told apart by their runtime type name.
                                Select Case det.imposto.Item.GetType().Name
                                    Case "CFeInfCFeDetImpostoISSQN"
                                        Dim issqn As CFeInfCFeDetImpostoISSQN = det.imposto.Item

                                        Al_ISS = Replace(issqn.vAliq, ".", ",")
                                        ' The ISS base is vItem minus vDeducISSQN. For example, an
                                        ' item of 200 with a deduction of 50 gives a base of 150,
                                        ' and a rate of 0,05 then gives 7,5.
                                        Bs_ISS = Replace(CDbl(Replace(det.produto_.vItem, ".", ",")) - CDbl(Replace(issqn.vDeducISSQN, ".", ",")), ".", ",")
                                        Vl_ISS = Replace(Bs_ISS * Al_ISS, ".", ",")
                                    Case "CFeInfCFeDetImpostoICMS"
                                        ' Only ICMS00 and SN900 fill the rate, base and value.
                                        ' ICMS40 and SN102 set only the tax-situation code, and
                                        ' any other variant leaves it empty.
                                        If det.imposto.Item.IcmsNormaleST.GetType().Name = "CFeInfCFeDetImpostoICMSICMS00" Then
                                            Dim icms As CFeInfCFeDetImpostoICMSICMS00 = det.imposto.Item.IcmsNormaleST
                                            ' The tax situation is the origin followed by the CST.
                                            ' For example, origin "0" with CST "00" gives "000".
                                            strSitTributaria = String.Format("{0}{1}", icms.Orig, icms.CST)

                                            Al_ICMS = Replace(icms.pICMS, ".", ",")
                                            ' The ICMS base is the whole vItem, and the value is
                                            ' vItem times the percentage divided by 100. For
                                            ' example, 100 at 18 gives 18.
                                            Bs_ICMS = Convert.ToDecimal(det.produto_.vItem.Replace(".", ","))
                                            Vl_ICMS = Convert.ToDecimal(det.produto_.vItem.Replace(".", ",")) * Al_ICMS / 100
                                        ElseIf det.imposto.Item.IcmsNormaleST.GetType().Name = "CFeInfCFeDetImpostoICMSICMS40" Then
                                            strSitTributaria = String.Format("{0}{1}", det.imposto.Item.IcmsNormaleST.Orig, det.imposto.Item.IcmsNormaleST.CST)

                                        ElseIf det.imposto.Item.IcmsNormaleST.GetType().Name = "CFeInfCFeDetImpostoICMSICMSSN102" Then
                                            Dim icms As CFeInfCFeDetImpostoICMSICMSSN102 = det.imposto.Item.IcmsNormaleST
                                            ' For the Simples variants the code is the origin
                                            ' followed by the CSOSN. For example, "0" with "102"
                                            ' gives "0102".
                                            strSitTributaria = String.Format("{0}{1}", icms.Orig, icms.CSOSN)
                                        ElseIf det.imposto.Item.IcmsNormaleST.GetType().Name = "CFeInfCFeDetImpostoICMSICMSSN900" Then
                                            Dim icms As CFeInfCFeDetImpostoICMSICMSSN900 = det.imposto.Item.IcmsNormaleST
                                            strSitTributaria = String.Format("{0}{1}", icms.Orig, icms.CSOSN)

                                            Al_ICMS = Replace(icms.pICMS, ".", ",")
                                            Bs_ICMS = Convert.ToDecimal(det.produto_.vItem.Replace(".", ","))
                                            Vl_ICMS = Convert.ToDecimal(det.produto_.vItem.Replace(".", ",")) * Al_ICMS / 100
                                        End If
                                End Select
                            End If

                            ' Every tax figure is rounded to two decimals only here, as it is
                            ' written; the earlier calculations keep full precision.
                            .Fields("DS_SITTRIBUTARIA").Value = strSitTributaria
                            .Fields("AL_ICMS").Value = Math.Round(Al_ICMS, 2)
                            .Fields("VL_BASE_ICMS").Value = Math.Round(Bs_ICMS, 2)
                            .Fields("VL_ICMS").Value = Math.Round(Vl_ICMS, 2)
                            .Fields("VL_BASE_PIS").Value = Math.Round(Bs_PIS, 2)
                            .Fields("AL_PIS").Value = Math.Round(Al_PIS, 2)
                            .Fields("VL_PIS").Value = Math.Round(Vl_PIS, 2)
                            .Fields("VL_BASE_COFINS").Value = Math.Round(Bs_COFINS, 2)
                            .Fields("AL_COFINS").Value = Math.Round(Al_COFINS, 2)
                            .Fields("VL_COFINS").Value = Math.Round(Vl_COFINS, 2)
                            .Fields("AL_ISS").Value = Math.Round(Al_ISS, 2)
                            .Fields("VL_BASE_ISS").Value = Math.Round(Bs_ISS, 2)
                            .Fields("VL_ISS").Value = Math.Round(Vl_ISS, 2)
                            ' The material's Servico flag is converted to an integer for
                            ' X_SERVICO.
                            .Fields("X_SERVICO").Value = Convert.ToInt32(codigoMaterial.Servico)
                            .Fields("NR_SERIE").Value = impressoraStr.SerieNumero
                            .Update()

                            ' The stock calculation receives the header key, the material and the
                            ' item number right after each item row is saved.
                            ExecutarCalculaEstoque(strRegistro, codigoMaterial, Item)
                        End With
                    End If
                Next

                ' Turns the triggers back on once, after every product has been processed.
                Variaveis.CnBanco.Execute("ALTER TABLE DBO.TBL_PDV_ITENS ENABLE TRIGGER TRG_TBL_PDV_ITENS_REGINSERIR")
                Variaveis.CnBanco.Execute("ALTER TABLE DBO.TBL_PDV_ITENS ENABLE TRIGGER TRG_TBL_PDV_ITENS_REGATUALIZAR")

                If mAdoRs2.State = 1 Then mAdoRs2.Close()
                mAdoRs2 = Nothing

                ' Financial rows are written only when the financial combo is set to "Sim".
                If cmb_GeraFinanceiro.SelectedItem = "Sim" Then
                    ' Lançamento Diário Financeiro
                    Dim mAdoRs3 = New Recordset
                    mAdoRs3.CursorLocation = CursorLocationEnum.adUseClient
                    mAdoRs3.ActiveConnection = Variaveis.CnBanco

                    ' Contas à Receber
                    Dim mAdoRs4 = New Recordset
                    mAdoRs4.CursorLocation = CursorLocationEnum.adUseClient
                    mAdoRs4.ActiveConnection = Variaveis.CnBanco

                    'Parcelas a Receber
                    Dim mAdoRs5 = New Recordset
                    mAdoRs5.CursorLocation = CursorLocationEnum.adUseClient
                    mAdoRs5.ActiveConnection = Variaveis.CnBanco

                    ' Parcela is declared outside the payment loop, so installment numbers run on
                    ' across all receivable payments of one coupon. Two receivable payments get
                    ' installments 1 and 2.
                    Dim DataServidor As String = String.Empty
                    Dim strTituloACReceber As String
                    Dim intervalosPagamentos As List(Of IntervaloFormaPagamento)
                    Dim Parcela As Integer = 1

                    For Each pagamento In cfePagamentoVO
                        ' Each payment is mapped to a default form through its cMP code. A payment
                        ' with no default form is logged to the TreeView and skipped, and nothing
                        ' is written for it.
                        Dim vo_FormaPagamento = ObterPadraoTipoPagamento(Convert.ToInt32(pagamento.cMP))

                        If IsNothing(vo_FormaPagamento) Then
                            TreeView.Nodes.Add($"Não foi encontrada uma forma de pagamento padrão {pagamento.cMP} para o Cupom {cfeIDEVO.nCFe}.")

                            Continue For
                        End If

                        Dim formaPagamentoCodigo = vo_FormaPagamento.Codigo

                        ' A payment with cMP "1", or with "01" while the payment-type combo is
                        ' "Sim", goes to the daily cash book. Every other payment becomes a
                        ' receivable title.
                        If (cmbTipoPagamento.SelectedItem = "Sim" AndAlso pagamento.cMP = "01") Or (pagamento.cMP = "1") Then
                            intervalosPagamentos = _faturamentoRepositorio.ObterIntervalosFormaPagamento(formaPagamentoCodigo)

                            With mAdoRs3
                                If .State = 1 Then .Close()

                                ' The daily entry is looked up by CD_PDV alone. It is created when
                                ' missing; otherwise the existing entry for the coupon is updated
                                ' with this payment's values.
                                SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE (CD_PDV = '" & strRegistro & "')"
                                .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                                Variaveis.st_Status.Text = "Aguarde... Gravando Caixa Diário do Cupom-Fiscal - " & cfeIDEVO.nCFe
                                System.Windows.Forms.Application.DoEvents()

                                If (.RecordCount <= 0) Then
                                    .AddNew()
                                End If

                                .Fields("CD_ENTIDADE").Value = vo_CLIENTE.Codigo
                                .Fields("CD_EMPRESA").Value = impressoraStr.Empresa
                                .Fields("CD_FILIAL").Value = impressoraStr.Filial
                                .Fields("CD_CONTA_CORRENTE").Value = impressoraStr.ContaCorrente
                                .Fields("CD_PDV").Value = strRegistro
                                .Fields("CD_USUARIO").Value = Codigo_Usuario
                                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                .Fields("CD_HISTORICO").Value = impressoraStr.Historico
                                .Fields("CD_CONTA_ENTRADA").Value = impressoraStr.ContaContabil
                                .Fields("DT_LANCAMENTO").Value = Dt_Emiss
                                .Fields("DT_CONTABIL").Value = Dt_Emiss
                                ' The server date and time fill the registration and update
                                ' columns, while the posting and accounting dates take the
                                ' coupon's emission date.
                                .Fields("DT_CADASTRO").Value = Funcoes.Busca_DataHora_Servidor(4)
                                .Fields("DT_ATUALIZACAO").Value = Funcoes.Busca_DataHora_Servidor(4)
                                .Fields("DS_REFERENTE").Value = lbl_FormaPagamento.Text.ToUpper() & " -  Importação Dados via Importação NFCe/CFe"
                                .Fields("NR_DOCUMENTO").Value = cfeIDEVO.nCFe
                                .Fields("DS_OBS").Value = lbl_FormaPagamento.Text.ToUpper() & " - Importação Dados via Importação NFCe/CFe"
                                ' The entry records the payment amount as money in, with zero
                                ' money out.
                                .Fields("VL_ENTRADA").Value = pagamento.vMP
                                .Fields("VL_SAIDA").Value = 0
                                .Fields("CD_STATUS_INTEGRACAO_MIVORIO").Value = 0
                                .Update()

                                If .State = 1 Then .Close()
                            End With
                        Else
                            strTituloACReceber = String.Empty

                            ' The wallet is looked up from the payment's default form when the
                            ' combo is on its first entry, and from the text box otherwise. An
                            ' empty result is stored as NULL in CD_CARTEIRA.
                            Dim CARTEIRA As String = Funcoes.Busca_Campo_Tabela(Name, "CD_CARTEIRA_PDV", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & If(cmbTipoPagamento.SelectedIndex = 0, ObterPadraoTipoPagamento(Convert.ToInt32(pagamento.cMP))?.Codigo, txt_FormaPagamento.Text), "")
                            ' The installment intervals come from the form code typed in the text
                            ' box, not from the payment's default form.
                            intervalosPagamentos = _faturamentoRepositorio.ObterIntervalosFormaPagamento(CInt(txt_FormaPagamento.Text))

                            With mAdoRs4
                                If .State = 1 Then .Close()

                                ' BuscarTitulo finds the title for this header and payment code. A
                                ' matching row is updated; otherwise AddNew starts one.
                                SqlPesq = $"SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE (CD_LANCAMENTO = {BuscarTitulo(strRegistro, pagamento.cMP)})"
                                .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                                Variaveis.st_Status.Text = "Aguarde... Gravando Contas à Receber do Cupom-Fiscal - " & cfeIDEVO.nCFe
                                System.Windows.Forms.Application.DoEvents()

                                If (.RecordCount <= 0) Then
                                    .AddNew()
                                End If

                                .Fields("CD_EMPRESA").Value = impressoraStr.Empresa
                                .Fields("CD_FILIAL").Value = impressoraStr.Filial
                                ' The customer is the payment form's TEF entity when one is set,
                                ' and the coupon's customer otherwise.
                                .Fields("CD_CLIENTE").Value = If(Not vo_FormaPagamento.CodigoEntidadeTEF Is Nothing, CType(vo_FormaPagamento.CodigoEntidadeTEF, Integer), vo_CLIENTE.Codigo)
                                .Fields("CD_CARTEIRA").Value = IIf(Not CARTEIRA = "", CARTEIRA, DBNull.Value)

                                ' The form code follows the same rule as the wallet: the default
                                ' form at combo index 0, the text box otherwise.
                                .Fields("CD_FORMA_PAGAMENTO").Value = If(cmbTipoPagamento.SelectedIndex = 0, vo_FormaPagamento?.Codigo, txt_FormaPagamento.Text)

                                .Fields("CD_PDV").Value = strRegistro
                                .Fields("CD_USUARIO").Value = Codigo_Usuario
                                .Fields("CD_USUARIOAT").Value = Codigo_Usuario

                                .Fields("DT_EMISSAO").Value = Dt_Emiss
                                DataServidor = Funcoes.Busca_DataHora_Servidor(4)
                                .Fields("DT_CADASTRO").Value = DataServidor
                                .Fields("DT_ATUALIZACAO").Value = DataServidor

                                .Fields("DS_REFERENTE").Value = lbl_FormaPagamento.Text.ToUpper() & " - Importação Dados via Importação NFCe/CFe"

                                ' The title is always recorded as one installment with no
                                ' generated installments, whichever installment branch follows.
                                .Fields("NR_PARCELAS").Value = 1
                                .Fields("CD_CONTA_CREDITO").Value = impressoraStr.ContaContabil
                                .Fields("DS_ESPECIE").Value = "CFe"
                                .Fields("DS_OBS").Value = "Importação NFCe/CFe"
                                .Fields("VL_TITULO").Value = pagamento.vMP
                                .Fields("DT_LANCAMENTO").Value = Dt_Emiss

                                .Fields("NR_DOCUMENTO").Value = cfeIDEVO.nCFe
                                .Fields("X_GEROU_PARCELAS").Value = 0
                                .Fields("X_MOVIMENTA_LIMITE_CREDITO").Value = 0
                                .Fields("VL_COTACAO").Value = 0
                                .Fields("VL_TITULO_MOEDA").Value = 0
                                .Fields("X_BOLETO_AGRUPADO").Value = 0
                                .Update()

                                ' Reads CD_LANCAMENTO back after Update; it keys the installments
                                ' written next.
                                strTituloACReceber = .Fields("CD_LANCAMENTO").Value

                                Variaveis.st_Status.Text = "Aguarde... Pesquisando Parcelas do Contas à Receber do Cupom-Fiscal - " & cfeIDEVO.nCFe
                                System.Windows.Forms.Application.DoEvents()

                                With mAdoRs5
                                    If .State = 1 Then .Close()

                                    Variaveis.st_Status.Text = "Aguarde... Gravando Parcelas do Contas à Receber do Cupom-Fiscal - " & cfeIDEVO.nCFe
                                    System.Windows.Forms.Application.DoEvents()

                                    ' When the coupon has exactly one payment and the text-box
                                    ' form is of type AVista, the installments are built as
                                    ' TituloReceberParcela objects and saved through the
                                    ' repository, one per interval. Otherwise a single installment
                                    ' row is written with ADO.
                                    If cfePagamentoVO.Count = 1 AndAlso _faturamentoRepositorio.ObterFormaPagamento(CInt(txt_FormaPagamento.Text)).TipoPagamento = Mivorio.Empresarial.Entities.Faturamento.Enumeradores.TipoPagamento.AVista Then
                                        Dim intervalo As Integer = 1

                                        ' With no intervals this loop adds nothing, and the title
                                        ' is left without any installment.
                                        For Each intervaloFormaPagamento In intervalosPagamentos
                                            Dim tituloReceberParcela_ As New TituloReceberParcela()
                                            tituloReceberParcela_.CodigoTituloReceber = CType(strTituloACReceber, Integer)
                                            tituloReceberParcela_.NumeroParcela = intervalo
                                            tituloReceberParcela_.CodigoUsuario = CInt(Codigo_Usuario)
                                            tituloReceberParcela_.CodigoUsuarioAtualizou = CInt(Codigo_Usuario)
                                            ' Each due date is the emission date plus that
                                            ' interval's day count.
                                            tituloReceberParcela_.DataVencimento = Date.Parse(Dt_Emiss).AddDays(intervaloFormaPagamento.Dias)
                                            ' The payment is split evenly and each share is
                                            ' rounded. For example, 100,00 over 3 intervals gives
                                            ' 33,33 each, which adds up to 99,99.
                                            tituloReceberParcela_.Valor = Math.Round(CDbl(pagamento.vMP.Replace(".", ",")) / intervalosPagamentos.Count, 2)
                                            tituloReceberParcela_.ValorMoeda = Decimal.Zero
                                            tituloReceberParcela_.ValorComissao = Decimal.Zero
                                            tituloReceberParcela_.ValorSaldo = Decimal.Zero
                                            tituloReceberParcela_.NrAtraso = 0
                                            tituloReceberParcela_.DataCadastro = Funcoes.Busca_DataHora_Servidor(4)
                                            tituloReceberParcela_.DataAtualizacao = Funcoes.Busca_DataHora_Servidor(4)
                                            tituloReceberParcela_.ValorMoeda = Decimal.Zero

                                            _faturamentoRepositorio.AdicionarParcela(tituloReceberParcela_)

                                            intervalo += 1
                                        Next
                                    Else
                                        ' The single installment is keyed by the title and the
                                        ' running Parcela number, so an existing one is updated
                                        ' instead of duplicated.
                                        SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE (CD_LANCAMENTO = '" & strTituloACReceber & "') AND (NR_PARCELA = " & Parcela & ")"
                                        .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                                        If (.RecordCount <= 0) Then
                                            .AddNew()
                                        End If

                                        .Fields("CD_LANCAMENTO").Value = strTituloACReceber
                                        .Fields("NR_PARCELA").Value = Parcela
                                        .Fields("CD_USUARIO").Value = Codigo_Usuario
                                        .Fields("CD_USUARIOAT").Value = Codigo_Usuario

                                        ' The due date is the emission date when there are no
                                        ' intervals, and otherwise the emission date plus the
                                        ' first interval's days.
                                        .Fields("DT_VENCIMENTO").Value = If(intervalosPagamentos.Count = 0, Date.Parse(Dt_Emiss), Date.Parse(Dt_Emiss).AddDays(intervalosPagamentos.First().Dias))
                                        ' This single installment carries the full payment amount.
                                        .Fields("VL_PARCELA").Value = pagamento.vMP
                                        .Fields("VL_SALDO").Value = 0
                                        .Fields("NR_ATRASO").Value = 0

                                        DataServidor = Funcoes.Busca_DataHora_Servidor(4)
                                        .Fields("DT_CADASTRO").Value = DataServidor
                                        .Fields("DT_ATUALIZACAO").Value = DataServidor

                                        .Fields("VL_PARCELA_MOEDA").Value = 0

                                        .Update()
                                    End If

                                    ' Parcela advances for every receivable payment, whichever
                                    ' installment branch ran.
                                    Parcela += 1

                                    If .State = 1 Then .Close()
                                End With

                                If .State = 1 Then .Close()
                            End With
                        End If
                    Next
                End If
            ElseIf cfeVO.status = "7000" Then
                ' On the cancellation path, this checks whether a receivable title exists for the
                ' header.
                Dim idTitulo = Funcoes.Busca_Campo_Tabela(Name, "CD_LANCAMENTO", "TBL_FINANCEIRO_TITULOS_ARECEBER", "CD_PDV = " & strRegistro, "")

                If IsNumeric(idTitulo) Then
                    ' Installments are deleted before titles because their filter finds titles
                    ' through a subquery. Deleting the titles first would leave nothing to match.
                    ' Daily cash entries for the header are removed afterwards.
                    Variaveis.CnBanco.Execute("DELETE FROM dbo.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM dbo.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_PDV = " & strRegistro & ")")
                End If

                Variaveis.CnBanco.Execute("DELETE FROM dbo.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_PDV = " & strRegistro)
                Variaveis.CnBanco.Execute("DELETE FROM dbo.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE CD_PDV = " & strRegistro)
            End If

            ' The source file is copied through Copia_Arquivo_Importado only after every write
            ' above has succeeded.
            Copia_Arquivo_Importado(caminho)
        Catch ex As Exception
            ' Turns the triggers back on, because the failure may have happened inside the item
            ' loop while they were disabled.
            Variaveis.CnBanco.Execute("ALTER TABLE DBO.TBL_PDV_ITENS ENABLE TRIGGER TRG_TBL_PDV_ITENS_REGINSERIR")
            Variaveis.CnBanco.Execute("ALTER TABLE DBO.TBL_PDV_ITENS ENABLE TRIGGER TRG_TBL_PDV_ITENS_REGATUALIZAR")

            ' Rows are removed only if the header was saved. The order is installments, then
            ' titles and cash entries, then items, and the header last.
            If IsNumeric(strRegistro) Then
                Dim idTitulo = Funcoes.Busca_Campo_Tabela(Name, "CD_LANCAMENTO", "TBL_FINANCEIRO_TITULOS_ARECEBER", "CD_PDV = " & strRegistro, "")

                If IsNumeric(idTitulo) Then
                    Variaveis.CnBanco.Execute("DELETE FROM dbo.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM dbo.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_PDV = " & strRegistro & ")")
                End If

                Variaveis.CnBanco.Execute("DELETE FROM dbo.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_PDV = " & strRegistro)
                Variaveis.CnBanco.Execute("DELETE FROM dbo.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE CD_PDV = " & strRegistro)

                Variaveis.CnBanco.Execute("DELETE FROM dbo.TBL_PDV_ITENS WHERE CD_PDV = " & strRegistro)
                Variaveis.CnBanco.Execute("DELETE FROM dbo.TBL_PDV WHERE CD_PDV = " & strRegistro)
            End If

            ' The error message and the method name go to Trata_Erros, and the file is then copied
            ' through Copia_Arquivo_Invalido.
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
            Funcoes.Copia_Arquivo_Invalido(caminho)
        End Try
    End Sub
#End Region

End Class

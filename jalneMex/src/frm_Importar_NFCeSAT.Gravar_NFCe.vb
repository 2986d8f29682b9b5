' Writes one imported NFC-e into the point-of-sale tables and, when the form asks for it, into
' receivables or daily cash entries; the NFe object arrives already parsed, with its SEFAZ
' protocol. Gravar_NFCe first finds or creates the TBL_PDV header row. For cStat 100 it then
' writes one TBL_PDV_ITENS row per recognised product, with its tax values and a stock update,
' followed by one financial entry per payment. For cStat 101 it deletes the financial records tied
' to the sale instead. On success the file goes to Copia_Arquivo_Importado; on any exception the
' rows written so far are deleted and the file goes to Copia_Arquivo_Invalido. The routine reads
' form state (combo boxes, text boxes, impressoraStr, CnBanco), which must be set up before the
' call.
Imports System.Xml
Imports System.Xml.Serialization
Imports nMivorio_NFe
Imports System.IO.Compression
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Xml
Imports System.Security.Cryptography.X509Certificates
Imports CrystalDecisions
Imports nMivorio_NFe.ConfiguraServicoNFe
Imports nMivorio.Utils
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios.Faturamento
Imports Mivorio.Empresarial.IntegracaoTributario
Imports ADODB

Partial Public Class frm_Importar_NFCeSAT
    Inherits Form


    ''' <summary>
    ''' Saves a single NFC-e. xmlInvalido is set to True only when automatic payment mapping is
    ''' selected and the first payment type has no configured pattern; in that case nothing is
    ''' written and the file is left where it is. Duplicates, orphan cancellations and exceptions
    ''' are reported in the TreeView and sent to the invalid folder, but they leave xmlInvalido
    ''' unchanged.
    ''' </summary>
    Private Sub Gravar_NFCe(nfce As NFe, ByRef xmlInvalido As Boolean)

        ' Stays empty until the TBL_PDV row has been saved. The Catch block uses IsNumeric on it
        ' to decide whether there are rows to undo, so it must not be assigned anywhere earlier.
        Dim CD_PDV As String = String.Empty

        Try

            Dim ide As ide = nfce.infNFe.ide
            Dim emit As emit = nfce.infNFe.emit
            Dim dest As dest = nfce.infNFe.dest
            Dim det As List(Of det) = nfce.infNFe.det
            Dim InfAdic As infAdic = nfce.infNFe.infAdic
            Dim pag As List(Of pag) = nfce.infNFe.pag()
            Dim total As total = nfce.infNFe.total
            Dim transp As transp = nfce.infNFe.transp
            ' The duplicate list from cobr is read here, but receivable parcels are actually built
            ' from pag further down.
            Dim parcelas As List(Of dup) = nfce.infNFe.cobr.dup

            ' The protocol block supplies cStat, the access key, the protocol number and the
            ' receipt timestamp. Every branch below depends on it, so a file without protNFe fails
            ' here and ends up in the Catch block.
            Dim _retornoSEFAZ As TProtNFeInfProt = CType(nfce.protNFe.infProt, TProtNFeInfProt)

            ' The ISO-style timestamp is cut by position: characters 9-10 give the day, 6-7 the
            ' month and 1-4 the year. A value shaped "yyyy-MM-ddTHH:mm:ss..." therefore becomes
            ' "dd/MM/yyyy" text for the date fields.
            Dim DataEmissao As String = Mid(ide.dhEmi, 9, 2) & "/" & Mid(ide.dhEmi, 6, 2) & "/" & Mid(ide.dhEmi, 1, 4)
            ' Characters 12-13, 15-16 and 18-19 hold hours, minutes and seconds. The result is
            ' "HH:mm:ss", and it is later joined to DataEmissao to fill the date-time columns.
            Dim horaEmissao As String = Mid(ide.dhEmi, 12, 2) & ":" & Mid(ide.dhEmi, 15, 2) & ":" & Mid(ide.dhEmi, 18, 2)
            ' When the protocol has no receipt time, both authorization strings stay empty. The
            ' checks further down then skip the protocol date columns instead of writing a
            ' malformed date.
            Dim DataAut_Str As String = If(_retornoSEFAZ.dhRecbto IsNot Nothing, Mid(_retornoSEFAZ.dhRecbto, 9, 2) & "/" & Mid(_retornoSEFAZ.dhRecbto, 6, 2) & "/" & Mid(_retornoSEFAZ.dhRecbto, 1, 4), "")
            Dim Hora_Aut_Str As String = If(_retornoSEFAZ.dhRecbto IsNot Nothing, Mid(_retornoSEFAZ.dhRecbto, 12, 2) & ":" & Mid(_retornoSEFAZ.dhRecbto, 15, 2) & ":" & Mid(_retornoSEFAZ.dhRecbto, 18, 2), "")

            ' Verifica se não possui padrão para importação automática
            If (cmbTipoPagamento.SelectedIndex = 0 AndAlso pag.Count > 0 AndAlso ObterPadraoTipoPagamento(pag(0).tPag)?.Codigo = 0) Then
                ' Exits before any database access. Only this path reports back to the caller
                ' through xmlInvalido.
                xmlInvalido = True
                Exit Sub
            End If

            ' Resolves or creates the customer from the recipient block. Its code, document
            ' number, name and address are copied into the sale header.
            Dim Cliente As Cliente = CarregarCliente(dest, True)

            ' Each processed note adds a line to the TreeView, which serves as the on-screen
            ' import log.
            TreeView.Nodes.Add("Gravando NFC-e " & ide.nNF & ".")

            ' Fallback payment-form code, used only when manual payment mode is selected and
            ' finance generation is not "Sim".
            Dim DS_FORMA_PAGAMENTO As String = Funcoes.Busca_Campo_Tabela(Me.Name, "CD_FORMA_PAGAMENTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "DS_FORMA_PAGAMENTO = 'A VISA' OR CD_TIPO_PAGAMENTO = 0", "")

            Dim Tabela As New ADODB.Recordset

            ' A client-side cursor lets RecordCount be read right after Open. The .State = 1 check
            ' closes the recordset if it is already open, because an open recordset cannot be
            ' opened again.
            With Tabela
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                .ActiveConnection = CnBanco
                If .State = 1 Then .Close()

                ' Authorized notes are looked up by number plus emission date, so a re-import
                ' finds the existing row. Any other status is looked up by access key, which is
                ' how a cancellation file reaches the sale that was imported earlier.
                If _retornoSEFAZ.cStat = "100" Then
                    SqlPesq = "SELECT * FROM DBO.TBL_PDV WHERE (NR_CUPOM_FISCAL = '" & CInt(ide.nNF) & "') AND (DT_CUPOM_FISCAL = CONVERT(DATETIME , '" & Format(CDate(ide.dhEmi), "yyyy-MM-dd") & "', 102))"
                Else
                    ' Single quotes in the key are doubled so that the text can be embedded in the
                    ' SQL literal.
                    SqlPesq = "SELECT * FROM DBO.TBL_PDV WHERE (NR_CHAVE_NFE = '" & Replace(_retornoSEFAZ.chNFe, "'", "''") & "')"
                End If

                ' When a row is found, the recordset stays positioned on it, and the field
                ' assignments below overwrite that row in place rather than inserting a new one.
                .Open(SqlPesq, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                ' Only when no row matched is a second, key-based check made before a new row is
                ' created.
                If .RecordCount <= 0 Then
                    st_Status.Text = "Aguarde... Gravando Cupom-Fiscal - " & ide.nNF

                    ' Lets the status label repaint during the import; the same pattern is
                    ' repeated before every slow write below.
                    Application.DoEvents()

                    ' Catches a note whose key is already stored even though the number/date
                    ' search missed it. Without this check the same key could be inserted twice.
                    If Funcoes.retornarValorConsulta(Of Integer)(
                        String.Format("SELECT CD_PDV FROM DBO.TBL_PDV WHERE (NR_CHAVE_NFE = '{0}')", Replace(_retornoSEFAZ.chNFe, "'", "''")), 0, False
                    ) > 0 Then
                        TreeView.Nodes.Add("Cupom " & ide.nNF & " já esta cadastrado no sistema. Movido para arquivos inválidos.")
                        Copia_Arquivo_Invalido(nfce.caminho)
                        Exit Sub
                    ElseIf _retornoSEFAZ.cStat = "101" Then
                        TreeView.Nodes.Add("Cupom " & ide.nNF & " é de cancelamento, mas ainda não possui lançamento no sistema. Movido para arquivos inválidos.")
                        Copia_Arquivo_Invalido(nfce.caminho)
                        Exit Sub
                    Else
                        .AddNew()
                    End If


                End If

                ' Any status other than 100 only writes the cancellation columns: status 4,
                ' reason, protocol, date, application version and the raw XML. The sale values and
                ' items already stored are kept as they are.
                If _retornoSEFAZ.cStat <> "100" Then
                    .Fields("CD_STATUS").Value = 4
                    .Fields("DS_MOTIVO_CANCELAMENTO").Value = _retornoSEFAZ.xMotivo
                    .Fields("NR_PROTOCOLO_NFE_CANCELAMENTO").Value = _retornoSEFAZ.nProt
                    ' Both parts must be present, otherwise the column is left alone rather than
                    ' receiving " " or half a timestamp.
                    If DataAut_Str <> "" AndAlso Hora_Aut_Str <> "" Then
                        .Fields("DT_PROTOCOLO_NFE_CANCELAMENTO").Value = DataAut_Str & " " & Hora_Aut_Str
                    End If
                    .Fields("DS_VERSAO_NFE_CANCELAMENTO").Value = _retornoSEFAZ.verAplic
                    .Fields("IM_XML_CANCELAMENTO").Value = nfce.xml
                Else
                    .Fields("CD_EMPRESA").Value = impressoraStr.Empresa
                    .Fields("CD_FILIAL").Value = impressoraStr.Filial
                    .Fields("CD_CLIENTE").Value = Cliente.Codigo

                    ' Automatic mode (index 0) takes the configured pattern code for the first
                    ' payment's tPag. Manual mode uses the code typed in txt_FormaPagamento when
                    ' finance is generated, and the DS_FORMA_PAGAMENTO lookup otherwise.
                    .Fields("CD_FORMA_PAGAMENTO").Value = If(
                        (
                            cmbTipoPagamento.SelectedIndex = 0 AndAlso pag.Count > 0),
                            ObterPadraoTipoPagamento(pag(0).tPag)?.Codigo,
                            IIf(cmb_GeraFinanceiro.SelectedItem = "Sim", txt_FormaPagamento.Text, DS_FORMA_PAGAMENTO)
                        )

                    .Fields("CD_USUARIO").Value = Variaveis.Codigo_Usuario
                    .Fields("CD_USUARIOAT").Value = Variaveis.Codigo_Usuario

                    .Fields("CD_IMPRESSORA").Value = impressoraStr.Codigo
                    ' Launch date and cupom date both come from the emission timestamp, not from
                    ' the import time. The HR_ columns receive the full date-time text.
                    .Fields("DT_LANCAMENTO").Value = DataEmissao
                    .Fields("HR_LANCAMENTO").Value = DataEmissao & " " & horaEmissao
                    .Fields("DT_CUPOM_FISCAL").Value = DataEmissao & " " & horaEmissao
                    .Fields("HR_CUPOM_FISCAL").Value = DataEmissao & " " & horaEmissao

                    ' CInt removes any leading zeros from nNF. This keeps the stored number
                    ' consistent with the CInt value used in the lookup query above.
                    .Fields("NR_CUPOM_FISCAL").Value = CInt(ide.nNF)
                    .Fields("VL_TOTAL_CUPOM").Value = total.ICMSTot.vNF

                    '' Desconto Itens
                    Dim desc As Double =
                        det.Where(
                            Function(x)
                                ' Only items with a positive discount are summed. The amounts are
                                ' parsed with cultureInfo, so the XML decimal format is honoured.
                                ' Example: item discounts "1.00" and "0.50" add up to 1.5.
                                Return CDbl(x.prod.vDesc) > 0
                            End Function).Select(
                                Function(x) x.prod.vDesc).ToList().Sum(
                                    Function(x) Double.Parse(x, cultureInfo)
                                    )

                    ' Item-level and note-level discounts are mutually exclusive here. When items
                    ' carry discounts, only VL_DESCONTO_ITENS is written; otherwise the total
                    ' discount from ICMSTot goes to VL_DESCONTO.
                    If desc > 0 Then
                        .Fields("VL_DESCONTO_ITENS").Value = desc
                    Else
                        .Fields("VL_DESCONTO").Value = total.ICMSTot.vDesc
                    End If

                    .Fields("VL_BASE_ICMS").Value = total.ICMSTot.vBC
                    .Fields("VL_ICMS").Value = total.ICMSTot.vICMS
                    .Fields("VL_BASE_ICMS_SUBST").Value = total.ICMSTot.vBCST
                    .Fields("VL_ICMS_SUBST").Value = total.ICMSTot.vST

                    .Fields("NR_ITENS").Value = det.Count
                    .Fields("CD_VENDEDOR").Value = impressoraStr.Vendedor
                    .Fields("CD_TRANSPORTADOR").Value = impressoraStr.Transportador

                    .Fields("NR_CAIXA").Value = impressoraStr.Caixa
                    .Fields("NR_SERIE").Value = impressoraStr.SerieNumero
                    .Fields("NR_CPFCNPJ").Value = Cliente.CnpjCpf
                    .Fields("X_INFORMOU_CPFCNPJ_CUPOM").Value = 1
                    .Fields("DS_ENTIDADE_PDV").Value = Cliente.Nome
                    .Fields("DS_ENDERECO_ENTIDADE_PDV").Value = Cliente.Endereco
                    ' Stores the approximate tax burden as a percentage of the note total.
                    ' Example: vTotTrib 12.50 and vNF 100.00 give 12.50 * 100 / 100.00 = 12.5.
                    ' When vTotTrib is zero, the rate is 0 and no division is done.
                    .Fields("NR_ALIQUOTA_TRIBUTOS_NF").Value = IIf(
                        CDbl(total.ICMSTot.vTotTrib) > 0,
                        CDbl(total.ICMSTot.vTotTrib) * 100 / CDbl(total.ICMSTot.vNF),
                        0
                        )

                    .Fields("VL_TRIBUTOS_NF").Value = total.ICMSTot.vTotTrib

                    ' The fixed value 1 is written as NR_TIPO_NFE for every imported record.
                    .Fields("NR_TIPO_NFE").Value = 1

                    .Fields("CD_SERIE_NF").Value = impressoraStr.SerieCodigo
                    .Fields("CD_STATUS_NFE_RETORNO").Value = _retornoSEFAZ.cStat
                    .Fields("DS_DIGEST_VALUE_NFE").Value = _retornoSEFAZ.digValStr
                    .Fields("NR_CHAVE_NFE").Value = _retornoSEFAZ.chNFe
                    ' TAmb.Item2 is mapped to 2 and anything else to 1, so the column only ever
                    ' holds those two values.
                    .Fields("NR_AMBIENTE_NFE").Value = IIf(_retornoSEFAZ.tpAmb = TAmb.Item2, 2, 1)

                    .Fields("IM_XML").Value = nfce.xml
                    .Fields("NR_PROTOCOLO_NFE").Value = _retornoSEFAZ.nProt
                    .Fields("DS_VERSAO_NFE").Value = _retornoSEFAZ.verAplic

                    If DataAut_Str <> "" AndAlso Hora_Aut_Str <> "" Then
                        .Fields("DT_PROTOCOLO_NFE").Value = DataAut_Str & " " & Hora_Aut_Str
                    End If

                    ' Status 2 is written for every authorized import, whether the row is new or
                    ' was found by the lookup.
                    .Fields("CD_STATUS").Value = 2
                End If

                ' Update saves the header. Reading CD_PDV afterwards gives the new key for an
                ' inserted row, or the existing key when an earlier row was reused. Items, stock
                ' and receivables are all linked to that value.
                .Update()
                ' Fim Alterar

                '============ *** obtendo código recém inserido *** ===================
                CD_PDV = CStr(Tabela.Fields("CD_PDV").Value)
                '======================================================================
                'FIM - salvando TBL_PDV

                .Close()
                ' The recordset is closed before the items are written, so no open cursor on
                ' TBL_PDV remains while the per-item recordsets run.
                Tabela = Nothing

            End With

            '### INÍCIO - salvando TBL_PDV_ITENS
            If _retornoSEFAZ.cStat = "100" Then
                ' Items, stock and finance are written only for authorized notes. Cancellations
                ' take the ElseIf branch at the end instead.
                Dim Table_ITENS_1 As New ADODB.Recordset
                With Table_ITENS_1
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    .ActiveConnection = CnBanco

                    ' Trigger state on TBL_PDV_ITENS is changed while the items are written, and
                    ' it is put back after the loop and again in the Catch block. Any new exit
                    ' path added inside this section must also re-enable both triggers.
                    CnBanco.Execute("ALTER TABLE DBO.TBL_PDV_ITENS DISABLE TRIGGER TRG_TBL_PDV_ITENS_REGINSERIR")
                    CnBanco.Execute("ALTER TABLE DBO.TBL_PDV_ITENS ENABLE TRIGGER TRG_TBL_PDV_ITENS_REGATUALIZAR")


                    ' Items are processed in document order. nItem becomes the CD_ITEM key, so the
                    ' same item number maps to the same row on a re-import.
                    For Each itm In det

                        Dim produtoItem As Produto = GetCodigoMaterial(itm.prod)

                        ' A product that GetCodigoMaterial cannot resolve (code 0 or less) is
                        ' skipped entirely: no item row and no stock movement. NR_ITENS in the
                        ' header still counts it, because it was set from det.Count.
                        If (produtoItem.Codigo > 0) Then
                            ' Every tax variable starts at zero or empty. A tax group that is
                            ' missing, or that carries no rate or base, is stored as 0 rather than
                            ' as a value left over from the previous item.
                            Dim PICMS As Double = 0, vBC As Double = 0, ICMS As Double = 0, PIS As Double = 0, VBCPIS As Double = 0, VPIS As Double = 0, COFINS As Double = 0, VBCCOFINS As Double = 0, VCOFINS As Double = 0, PISS As Double = 0, VBCIss As Double = 0, TTriVISS As Double = 0, CST As String = String.Empty

                            With Table_ITENS_1
                                If .State = 1 Then .Close()
                                ' The item key is the sale, the item number and the material. If
                                ' all three match an existing row, the row is updated instead of
                                ' duplicated.
                                SqlPesq = "SELECT * FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = " & CD_PDV & " And (CD_ITEM = " & CInt(itm.nItem) & ") And (CD_MATERIAL = " & produtoItem.Codigo & ")"

                                .Open(SqlPesq, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                                If .RecordCount <= 0 Then
                                    st_Status.Text = "Aguarde... Gravando Cupom-Fiscal - " & ide.nNF

                                    Application.DoEvents()
                                    .AddNew()
                                End If

                                .Fields("CD_PDV").Value = CD_PDV
                                .Fields("CD_ITEM").Value = itm.nItem
                                .Fields("CD_MATERIAL").Value = produtoItem.Codigo
                                .Fields("CD_CME").Value = produtoItem.NaturezaCodigo
                                .Fields("DS_CME").Value = produtoItem.NaturezaDescricao
                                .Fields("DS_MATERIAL").Value = produtoItem.Descricao
                                .Fields("DS_UNIDADE").Value = produtoItem.UnidadeDescricao
                                .Fields("DS_NATUREZA").Value = produtoItem.NaturezaDescricao
                                .Fields("DS_CFOP").Value = itm.prod.CFOP
                                .Fields("NR_QUANTIDADE").Value = itm.prod.qCom
                                .Fields("VL_UNITARIO").Value = itm.prod.vUnCom
                                .Fields("VL_TOTAL").Value = itm.prod.vProd
                                .Fields("VL_DESCONTO_ITEM").Value = itm.prod.vDesc
                                ' When the item has no vTotTrib, "0" is stored instead of null.
                                .Fields("VL_TRIBUTOS_NF").Value = If(itm.imposto.vTotTrib, "0")

                                ' Exactly one PIS group is read, the first one found in the order
                                ' Aliq, NT, Outr, Qtde, ST. PISNT leaves all three values at zero.
                                ' PISQtde supplies only the amount, so its rate and base stay
                                ' zero.
                                If itm.imposto.PIS.PISAliq IsNot Nothing Then

                                    ' Dots become commas before the implicit conversion to Double.
                                    ' The conversion follows the current culture, so the values
                                    ' convert correctly when that culture uses comma decimals.
                                    PIS = Replace(itm.imposto.PIS.PISAliq.pPIS, ".", ",")
                                    VBCPIS = Replace(itm.imposto.PIS.PISAliq.vBC, ".", ",")
                                    VPIS = Replace(itm.imposto.PIS.PISAliq.vPIS, ".", ",")

                                ElseIf itm.imposto.PIS.PISNT IsNot Nothing Then

                                ElseIf itm.imposto.PIS.PISOutr IsNot Nothing Then
                                    PIS = Replace(itm.imposto.PIS.PISOutr.pPIS, ".", ",")
                                    VBCPIS = Replace(itm.imposto.PIS.PISOutr.vBC, ".", ",")
                                    VPIS = Replace(itm.imposto.PIS.PISOutr.vPIS, ".", ",")

                                ElseIf itm.imposto.PIS.PISQtde IsNot Nothing Then
                                    VPIS = Replace(itm.imposto.PIS.PISQtde.vPIS, ".", ",")

                                ElseIf itm.imposto.PIS.PISST IsNot Nothing Then
                                    PIS = Replace(itm.imposto.PIS.PISST.pPIS, ".", ",")
                                    VBCPIS = Replace(itm.imposto.PIS.PISST.vBC, ".", ",")
                                    VPIS = Replace(itm.imposto.PIS.PISST.vPIS, ".", ",")

                                End If

                                ' COFINS follows the same precedence and zero defaults as PIS: NT
                                ' writes nothing, and Qtde supplies only the amount.
                                If itm.imposto.COFINS.COFINSAliq IsNot Nothing Then

                                    COFINS = Replace(itm.imposto.COFINS.COFINSAliq.pCOFINS, ".", ",")
                                    VBCCOFINS = Replace(itm.imposto.COFINS.COFINSAliq.vBC, ".", ",")
                                    VCOFINS = Replace(itm.imposto.COFINS.COFINSAliq.vCOFINS, ".", ",")

                                ElseIf itm.imposto.COFINS.COFINSNT IsNot Nothing Then

                                ElseIf itm.imposto.COFINS.COFINSOutr IsNot Nothing Then
                                    COFINS = Replace(itm.imposto.COFINS.COFINSOutr.pCOFINS, ".", ",")
                                    VBCCOFINS = Replace(itm.imposto.COFINS.COFINSOutr.vBC, ".", ",")
                                    VCOFINS = Replace(itm.imposto.COFINS.COFINSOutr.vCOFINS, ".", ",")

                                ElseIf itm.imposto.COFINS.COFINSQtde IsNot Nothing Then
                                    VCOFINS = Replace(itm.imposto.COFINS.COFINSQtde.vCOFINS, ".", ",")

                                ElseIf itm.imposto.COFINS.COFINSST IsNot Nothing Then
                                    COFINS = Replace(itm.imposto.COFINS.COFINSST.pCOFINS, ".", ",")
                                    VBCCOFINS = Replace(itm.imposto.COFINS.COFINSST.vBC, ".", ",")
                                    VCOFINS = Replace(itm.imposto.COFINS.COFINSST.vCOFINS, ".", ",")

                                End If

                                ' ISSQN is optional per item. When it is absent, rate, base and
                                ' amount all stay at zero.
                                If itm.imposto.ISSQN IsNot Nothing Then

                                    PISS = Replace(itm.imposto.ISSQN.vAliq, ".", ",")
                                    VBCIss = Replace(itm.imposto.ISSQN.vBC, ".", ",")
                                    TTriVISS = Replace(itm.imposto.ISSQN.vISSQN, ".", ",")

                                End If

                                ' Only the first ICMS group present is read. Groups 30, 40, 60 and
                                ' SN101 to SN500 set only the situation code, so rate, base and
                                ' value remain 0 for those items. Simples Nacional groups supply
                                ' CSOSN, and it is stored in the same column as CST.
                                If itm.imposto.ICMS.ICMS00 IsNot Nothing Then

                                    PICMS = Replace(itm.imposto.ICMS.ICMS00.pICMS, ".", ",")
                                    vBC = Replace(itm.imposto.ICMS.ICMS00.vBC, ".", ",")
                                    ICMS = Replace(itm.imposto.ICMS.ICMS00.vICMS, ".", ",")
                                    CST = itm.imposto.ICMS.ICMS00.CST

                                ElseIf itm.imposto.ICMS.ICMS10 IsNot Nothing Then

                                    PICMS = Replace(itm.imposto.ICMS.ICMS10.pICMS, ".", ",")
                                    vBC = Replace(itm.imposto.ICMS.ICMS10.vBC, ".", ",")
                                    ICMS = Replace(itm.imposto.ICMS.ICMS10.vICMS, ".", ",")
                                    CST = itm.imposto.ICMS.ICMS10.CST

                                ElseIf itm.imposto.ICMS.ICMS20 IsNot Nothing Then

                                    PICMS = Replace(itm.imposto.ICMS.ICMS20.pICMS, ".", ",")
                                    vBC = Replace(itm.imposto.ICMS.ICMS20.vBC, ".", ",")
                                    ICMS = Replace(itm.imposto.ICMS.ICMS20.vICMS, ".", ",")
                                    CST = itm.imposto.ICMS.ICMS20.CST

                                ElseIf itm.imposto.ICMS.ICMS30 IsNot Nothing Then
                                    CST = itm.imposto.ICMS.ICMS30.CST

                                ElseIf itm.imposto.ICMS.ICMS40 IsNot Nothing Then
                                    CST = itm.imposto.ICMS.ICMS40.CST

                                ElseIf itm.imposto.ICMS.ICMS51 IsNot Nothing Then

                                    PICMS = Replace(itm.imposto.ICMS.ICMS51.pICMS, ".", ",")
                                    vBC = Replace(itm.imposto.ICMS.ICMS51.vBC, ".", ",")
                                    ICMS = Replace(itm.imposto.ICMS.ICMS51.vICMS, ".", ",")
                                    CST = itm.imposto.ICMS.ICMS51.CST

                                ElseIf itm.imposto.ICMS.ICMS60 IsNot Nothing Then
                                    CST = itm.imposto.ICMS.ICMS60.CST

                                ElseIf itm.imposto.ICMS.ICMS70 IsNot Nothing Then

                                    PICMS = Replace(itm.imposto.ICMS.ICMS70.pICMS, ".", ",")
                                    vBC = Replace(itm.imposto.ICMS.ICMS70.vBC, ".", ",")
                                    ICMS = Replace(itm.imposto.ICMS.ICMS70.vICMS, ".", ",")
                                    CST = itm.imposto.ICMS.ICMS70.CST

                                ElseIf itm.imposto.ICMS.ICMS90 IsNot Nothing Then

                                    PICMS = Replace(itm.imposto.ICMS.ICMS90.pICMS, ".", ",")
                                    vBC = Replace(itm.imposto.ICMS.ICMS90.vBC, ".", ",")
                                    ICMS = Replace(itm.imposto.ICMS.ICMS90.vICMS, ".", ",")
                                    CST = itm.imposto.ICMS.ICMS90.CST

                                ElseIf itm.imposto.ICMS.ICMSSN101 IsNot Nothing Then
                                    CST = itm.imposto.ICMS.ICMSSN101.CSOSN

                                ElseIf itm.imposto.ICMS.ICMSSN102 IsNot Nothing Then
                                    CST = itm.imposto.ICMS.ICMSSN102.CSOSN

                                ElseIf itm.imposto.ICMS.ICMSSN201 IsNot Nothing Then
                                    CST = itm.imposto.ICMS.ICMSSN201.CSOSN

                                ElseIf itm.imposto.ICMS.ICMSSN202 IsNot Nothing Then
                                    CST = itm.imposto.ICMS.ICMSSN202.CSOSN

                                ElseIf itm.imposto.ICMS.ICMSSN500 IsNot Nothing Then
                                    CST = itm.imposto.ICMS.ICMSSN500.CSOSN

                                ElseIf itm.imposto.ICMS.ICMSSN900 IsNot Nothing Then

                                    PICMS = Replace(itm.imposto.ICMS.ICMSSN900.pICMS, ".", ",")
                                    vBC = Replace(itm.imposto.ICMS.ICMSSN900.vBC, ".", ",")
                                    ICMS = Replace(itm.imposto.ICMS.ICMSSN900.vICMS, ".", ",")
                                    CST = itm.imposto.ICMS.ICMSSN900.CSOSN

                                End If

                                ' Everything collected from the tax groups is written in one block
                                ' after the branches, so each column gets either a parsed value or
                                ' its zero default.
                                .Fields("DS_SITTRIBUTARIA").Value = CST
                                .Fields("AL_ICMS").Value = PICMS
                                .Fields("VL_BASE_ICMS").Value = vBC
                                .Fields("VL_ICMS").Value = ICMS
                                .Fields("VL_BASE_PIS").Value = VBCPIS
                                .Fields("AL_PIS").Value = PIS
                                .Fields("VL_PIS").Value = VPIS
                                .Fields("VL_BASE_COFINS").Value = VBCCOFINS
                                .Fields("AL_COFINS").Value = COFINS
                                .Fields("VL_COFINS").Value = VCOFINS
                                .Fields("AL_ISS").Value = PISS
                                .Fields("VL_BASE_ISS").Value = VBCIss
                                .Fields("VL_ISS").Value = TTriVISS
                                ' Converts the product's Servico flag to an integer before it is
                                ' stored in the X_SERVICO column.
                                .Fields("X_SERVICO").Value = Convert.ToInt32(produtoItem.Servico)
                                .Fields("NR_SERIE").Value = impressoraStr.SerieNumero

                                ' Each item is saved before ExecutarCalculaEstoque is called with
                                ' the sale code, the product and the item number. The stock
                                ' routine can therefore rely on the item row already existing.
                                .Update()

                                'realizando baixa no estoque
                                ExecutarCalculaEstoque(CD_PDV, produtoItem, CType(itm.nItem, Integer))

                            End With

                        End If

                    Next

                    ' Normal-path restore of the trigger state changed before the loop. Both
                    ' triggers end up enabled.
                    CnBanco.Execute("ALTER TABLE DBO.TBL_PDV_ITENS ENABLE TRIGGER TRG_TBL_PDV_ITENS_REGINSERIR")
                    CnBanco.Execute("ALTER TABLE DBO.TBL_PDV_ITENS ENABLE TRIGGER TRG_TBL_PDV_ITENS_REGATUALIZAR")

                    ' Closes the item recordset if it is still open and releases it after the last
                    ' item.
                    If Table_ITENS_1.State = 1 Then Table_ITENS_1.Close()
                    Table_ITENS_1 = Nothing

                End With

                '# FIM - salvando TBL_PDV_ITENS
                '*************************************************************************************************************************

                ' ******* INÍCIO contas a receber (financeiro)

                If cmb_GeraFinanceiro.SelectedItem = "Sim" Then
                    ' One financial entry is produced per payment in pag. Each payment is routed
                    ' separately, so a note paid partly in cash and partly by card can create both
                    ' a cash entry and a receivable.
                    If pag IsNot Nothing Then
                        For Each pagItem In pag

                            ' tPag is converted to an integer and used for both lookups below.
                            ' BuscarTipoFormaPagamento decides where the payment goes, and
                            ' ObterPadraoTipoPagamento supplies the configured pattern.
                            Dim codigoForma = Convert.ToInt32(pagItem.tPag)
                            Dim padraoTipoPagamentoXML As Integer = BuscarTipoFormaPagamento(codigoForma)
                            Dim padraoPagamento = ObterPadraoTipoPagamento(codigoForma)
                            ' In automatic mode the pattern's code is used; when the pattern is
                            ' not found, the null result is converted for the Integer. In manual
                            ' mode the code typed in txt_FormaPagamento is used for every payment.
                            Dim CD_FORMA_PAGAMENTO As Integer = If(cmbTipoPagamento.SelectedIndex = 0, padraoPagamento?.Codigo, txt_FormaPagamento.Text)
                            ' The intervals configured for the chosen payment form. Only the first
                            ' interval is used, to set the due date of the parcel written below.
                            Dim intervalos = _faturamentoRepositorio.ObterIntervalosFormaPagamento(CD_FORMA_PAGAMENTO)

                            ' Routing by type: 0 writes a daily cash entry through
                            ' GravarLancamentoDiario, -1 writes nothing, and any other value
                            ' creates a receivable title with its parcel.
                            If padraoTipoPagamentoXML = 0 Then '' 2024-05-14 verifica se é caixa ou emitir cheque, como não emite cheque verificamos se não é um caixa
                                ' lança em caixa
                                GravarLancamentoDiario(CD_PDV, ide, Cliente, pagItem, DataEmissao, total)
                            ElseIf padraoTipoPagamentoXML <> -1 Then '' 2024-05-15 Não lança em Contas A Receber
                                Dim Tabela_TITULOS_RECEBER_1 As New ADODB.Recordset
                                With Tabela_TITULOS_RECEBER_1
                                    .ActiveConnection = CnBanco
                                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                                    Dim DS_CARTEIRA_PDV_STR As String = String.Empty
                                    ' The wallet linked to the payment form. An empty result
                                    ' leaves CD_CARTEIRA null.
                                    Dim CD_CARTEIRA_PDV As String = Funcoes.Busca_Campo_Tabela(Me.Name, "CD_CARTEIRA_PDV", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & CD_FORMA_PAGAMENTO, "")

                                    If .State = 1 Then .Close()
                                    ' No title has CD_LANCAMENTO 0: the query only provides a
                                    ' recordset to add to.
                                    SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE (CD_LANCAMENTO = 0)"
                                    .Open(SqlPesq, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                                    st_Status.Text = "Aguarde... Gravando Contas à Receber do Cupom-Fiscal - " & ide.nNF

                                    Application.DoEvents()

                                    ' The query at CD_LANCAMENTO = 0 is expected to return no
                                    ' rows, so this branch normally runs and a fresh title is
                                    ' appended.
                                    If .RecordCount <= 0 Then
                                        .AddNew()
                                        .Fields("CD_EMPRESA").Value = impressoraStr.Empresa
                                        .Fields("CD_FILIAL").Value = impressoraStr.Filial
                                        ' Card-style payments with a configured TEF entity are
                                        ' billed to that entity instead of the buyer. Without a
                                        ' pattern, with pattern code 0, or with no entity, the
                                        ' title stays with the NFC-e customer.
                                        .Fields("CD_CLIENTE").Value = If(padraoPagamento IsNot Nothing AndAlso padraoPagamento.Codigo <> 0 AndAlso padraoPagamento.CodigoEntidadeTEF IsNot Nothing, padraoPagamento.CodigoEntidadeTEF, Cliente.Codigo)
                                        .Fields("CD_CARTEIRA").Value = IIf(CD_CARTEIRA_PDV <> "", CD_CARTEIRA_PDV, DBNull.Value)
                                        .Fields("CD_FORMA_PAGAMENTO").Value = CD_FORMA_PAGAMENTO
                                        .Fields("CD_PDV").Value = CD_PDV
                                        .Fields("CD_USUARIO").Value = Codigo_Usuario
                                        .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                        .Fields("DT_EMISSAO").Value = DataEmissao
                                        ' Server time is read once and reused for the title's and
                                        ' the parcel's created and updated stamps, so all of them
                                        ' carry the same value.
                                        DS_CARTEIRA_PDV_STR = Busca_DataHora_Servidor(4)
                                        .Fields("DT_CADASTRO").Value = DS_CARTEIRA_PDV_STR
                                        .Fields("DT_ATUALIZACAO").Value = DS_CARTEIRA_PDV_STR
                                        ' The reference text combines the label currently shown on
                                        ' the form with a fixed import note.
                                        .Fields("DS_REFERENTE").Value = lbl_FormaPagamento.Text.ToUpper & " - " & "Importação Dados via Importação NFCe/CFe"
                                        .Fields("NR_PARCELAS").Value = 1
                                        .Fields("CD_CONTA_CREDITO").Value = impressoraStr.ContaContabil
                                        .Fields("DS_OBS").Value = "Importação NFCe/CFe"
                                        ' Each title holds exactly this payment's amount, and it
                                        ' is recorded as a single parcel.
                                        .Fields("VL_TITULO").Value = pagItem.vPag
                                        .Fields("DT_LANCAMENTO").Value = DataEmissao
                                        .Fields("NR_DOCUMENTO").Value = ide.nNF
                                        .Fields("X_GEROU_PARCELAS").Value = 0
                                        .Fields("X_MOVIMENTA_LIMITE_CREDITO").Value = 0
                                        .Fields("VL_COTACAO").Value = 0
                                        .Fields("VL_TITULO_MOEDA").Value = 0
                                        .Fields("X_BOLETO_AGRUPADO").Value = 0

                                        ' After Update the new title's CD_LANCAMENTO is read from
                                        ' the same row. That value becomes the foreign key of the
                                        ' parcel written next.
                                        .Update()

                                        ' *********** SALVAR PARCELAS
                                        ' ***********************

                                        Dim CD_PDV_Str As String = CStr(.Fields("CD_LANCAMENTO").Value)

                                        ' The title recordset is closed before the parcel
                                        ' recordset opens.
                                        If .State = 1 Then .Close()

                                        st_Status.Text = "Aguarde... Pesquisando Parcelas do Contas à Receber do Cupom-Fiscal - " & ide.nNF
                                        Application.DoEvents()

                                        Const MSG As String = "Aguarde... Gravando Parcelas do Contas à Receber do Cupom-Fiscal - "
                                        Dim Tabela_TITULOS_RECEBER_PARCELAS_1 As New ADODB.Recordset

                                        With Tabela_TITULOS_RECEBER_PARCELAS_1

                                            .ActiveConnection = CnBanco
                                            .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                                            ' The parcel counter starts at 1, so the parcel
                                            ' written for this title is number 1.
                                            Dim i As Integer = 1

                                            ' Writes one parcel for the current payment. A parcel
                                            ' already stored under this title and number is
                                            ' updated instead of appended.
                                            If pag.Count > 0 Then

                                                If .State = 1 Then .Close()
                                                SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE (CD_LANCAMENTO = '" & CD_PDV_Str & "') AND (NR_PARCELA = " & i & ")"
                                                .Open(SqlPesq, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                                                st_Status.Text = MSG & ide.nNF
                                                Application.DoEvents()

                                                If .RecordCount <= 0 Then
                                                    .AddNew()
                                                End If

                                                .Fields("CD_LANCAMENTO").Value = CD_PDV_Str
                                                .Fields("NR_PARCELA").Value = i

                                                .Fields("CD_USUARIO").Value = Codigo_Usuario
                                                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                                ' Due date is the emission date plus the first
                                                ' configured interval, or the emission date itself
                                                ' when the payment form has no intervals. Example:
                                                ' an interval of 30 days gives a due date 30 days
                                                ' after emission.
                                                .Fields("DT_VENCIMENTO").Value = DateTime.Parse(DataEmissao).AddDays(If(intervalos.Count = 0, 0, intervalos.First().Dias))
                                                ' The parcel carries the full payment amount, and
                                                ' the saldo and delay fields start at 0.
                                                .Fields("VL_PARCELA").Value = pagItem.vPag
                                                .Fields("VL_SALDO").Value = 0
                                                .Fields("NR_ATRASO").Value = 0
                                                .Fields("DT_CADASTRO").Value = DS_CARTEIRA_PDV_STR
                                                .Fields("DT_ATUALIZACAO").Value = DS_CARTEIRA_PDV_STR
                                                .Fields("VL_PARCELA_MOEDA").Value = 0

                                                .Update()

                                                i += 1

                                                If .State = 1 Then .Close()

                                            ElseIf parcelas.Count > 0 Then

                                                Dim Table2 As New ADODB.Recordset

                                                With Table2
                                                    .ActiveConnection = CnBanco
                                                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                                                    For Each itm In parcelas

                                                        If .State = 1 Then .Close()
                                                        SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE (CD_LANCAMENTO = '" & CD_PDV_Str & "') AND (NR_PARCELA = " & i & ")"
                                                        .Open(SqlPesq, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                                                        st_Status.Text = MSG & ide.nNF
                                                        Application.DoEvents()

                                                        If .RecordCount <= 0 Then
                                                            .AddNew()
                                                        End If

                                                        .Fields("CD_LANCAMENTO").Value = CD_PDV_Str
                                                        .Fields("NR_PARCELA").Value = i

                                                        .Fields("CD_USUARIO").Value = Codigo_Usuario
                                                        .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                                        .Fields("DT_VENCIMENTO").Value = DateTime.Parse(itm.dVenc).AddDays(intervalos(i - 1).Dias)
                                                        .Fields("VL_PARCELA").Value = itm.vDup
                                                        .Fields("VL_SALDO").Value = 0
                                                        .Fields("NR_ATRASO").Value = 0
                                                        .Fields("DT_CADASTRO").Value = DS_CARTEIRA_PDV_STR
                                                        .Fields("DT_ATUALIZACAO").Value = DS_CARTEIRA_PDV_STR
                                                        .Fields("VL_PARCELA_MOEDA").Value = 0

                                                        .Update()

                                                        i += 1

                                                        If .State = 1 Then .Close()

                                                    Next

                                                End With

                                            End If

                                        End With

                                        ' Contas a Receber gerada

                                    End If

                                    ' Closes the title recordset whether or not a title was added.
                                    If .State = 1 Then .Close()

                                End With
                            End If

                        Next
                    End If

                    'FIM - Existe forma de pagamento

                End If

                ' ******* FIM contas a receber (financeiro)

            ElseIf _retornoSEFAZ.cStat = "101" Then
                ' For a cancellation, CD_PDV is the key of the sale found by access key. Parcels
                ' are deleted first, through their title, and then the titles and the daily cash
                ' entries. The TBL_PDV row, now status 4, and its items are kept.
                Dim CD_LANCAMENTO_STR As String = Busca_Campo_Tabela(Me.Name, "CD_LANCAMENTO", "TBL_FINANCEIRO_TITULOS_ARECEBER", "CD_PDV = " & CD_PDV, "")

                ' Parcels can only be located through the title's CD_LANCAMENTO. When no title
                ' exists, the lookup result is not numeric and this delete is skipped.
                If IsNumeric(CD_LANCAMENTO_STR) Then
                    CnBanco.Execute("DELETE FROM dbo.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO = " & CD_LANCAMENTO_STR)
                End If

                CnBanco.Execute("DELETE FROM dbo.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_PDV = " & CD_PDV)
                ' Removes any cash-register entries written by GravarLancamentoDiario for this
                ' sale. After this the file is passed to Copia_Arquivo_Importado, the same as a
                ' successful authorized import.
                CnBanco.Execute("DELETE FROM dbo.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE CD_PDV = " & CD_PDV)

            End If

            ' Move o arquivo para pasta nfce/importados
            Copia_Arquivo_Importado(nfce.caminho)

        Catch ex As Exception
            ' Any exception, including one raised in the middle of the item loop, ends here. Both
            ' item triggers are re-enabled first, so the table is left with the same trigger state
            ' as after the normal path.
            CnBanco.Execute("ALTER TABLE DBO.TBL_PDV_ITENS ENABLE TRIGGER TRG_TBL_PDV_ITENS_REGINSERIR")
            CnBanco.Execute("ALTER TABLE DBO.TBL_PDV_ITENS ENABLE TRIGGER TRG_TBL_PDV_ITENS_REGATUALIZAR")

            ' Undo runs only once the header has been saved and CD_PDV holds a number. An error
            ' before that point has written nothing that needs removing.
            If IsNumeric(CD_PDV) Then

                ' Undo works from children to parents: parcels through their title, then titles,
                ' cash entries, items and finally the header. Each DELETE therefore runs before
                ' the delete of the row it points to.
                Dim CD_LANCAMENTO_STR As String = Busca_Campo_Tabela(Me.Name, "CD_LANCAMENTO", "TBL_FINANCEIRO_TITULOS_ARECEBER", "CD_PDV = " & CD_PDV, "")

                If IsNumeric(CD_LANCAMENTO_STR) Then
                    CnBanco.Execute("DELETE FROM dbo.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO = " & CD_LANCAMENTO_STR)
                End If

                CnBanco.Execute("DELETE FROM dbo.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_PDV = " & CD_PDV)
                CnBanco.Execute("DELETE FROM dbo.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE CD_PDV = " & CD_PDV)


                'desfazendo cupom fiscal
                CnBanco.Execute("DELETE FROM dbo.TBL_PDV_ITENS WHERE CD_PDV = " & CD_PDV)
                ' Deleting the header last removes the TBL_PDV row identified by CD_PDV, so a
                ' later re-import of the same file goes through the lookup again.
                CnBanco.Execute("DELETE FROM dbo.TBL_PDV WHERE CD_PDV = " & CD_PDV)

            End If

            ' The error message is logged together with the method name, which is read through
            ' reflection.
            Trata_Erros(ex.Message & vbNewLine & "Natureza Do Evento: " & Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
            ' The failed file goes to the invalid folder, the same destination used for duplicates
            ' and orphan cancellations.
            Copia_Arquivo_Invalido(nfce.caminho)

        End Try

    End Sub

End Class

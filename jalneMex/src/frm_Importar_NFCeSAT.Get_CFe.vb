Imports System.Xml
Imports System.Xml.Serialization
Imports nMivorio.SATCFe.CFe

' Written for this part: the Get_*CFe readers that BuscarInformacaoesCupomFiscalEletronico calls
' and no file of the first commit holds. Each reads one group of a CF-e (the CFe or CFeCanc element
' of a batch, or a bare infCFe) into the receipt classes of this form; values stay the text of the
' XML, as the classes keep them.
Partial Public Class frm_Importar_NFCeSAT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The infCFe element of the receipt node: the node itself when it is infCFe.
    ''' </summary>
    Private Function InfCFe(ByVal cupomFiscalEletronico As XmlNode) As XmlNode
        If cupomFiscalEletronico.Name = "infCFe" Then Return cupomFiscalEletronico
        Return cupomFiscalEletronico.SelectSingleNode("infCFe")
    End Function

    ''' <summary>
    ''' Text of the element at the path under the node; Nothing when the element is absent.
    ''' </summary>
    Private Function Texto(ByVal no As XmlNode, ByVal caminho As String) As String
        If no Is Nothing Then Return Nothing
        Dim elemento = no.SelectSingleNode(caminho)
        Return If(elemento Is Nothing, Nothing, elemento.InnerText)
    End Function

    Private Function Get_CFe(ByVal cupomFiscalEletronico As XmlNode) As CFeInfCFeIde_
        Dim ide = InfCFe(cupomFiscalEletronico).SelectSingleNode("ide")
        Return New CFeInfCFeIde_ With {
            .cUF = Texto(ide, "cUF"), .cNF = Texto(ide, "cNF"), .Modelo = Texto(ide, "mod"), .nserieSAT = Texto(ide, "nserieSAT"),
            .nCFe = Texto(ide, "nCFe"), .dEmi = Texto(ide, "dEmi"), .hEmi = Texto(ide, "hEmi"), .cDV = Texto(ide, "cDV"),
            .tpAmb = Texto(ide, "tpAmb"), .assinaturaQRCODE = Texto(ide, "assinaturaQRCODE"),
            .CNPJ = Texto(ide, "CNPJ"), .signAC = Texto(ide, "signAC"), .numeroCaixa = Texto(ide, "numeroCaixa")}
    End Function

    Private Function Get_EmitenteCFe(ByVal cupomFiscalEletronico As XmlNode) As CFeInfCFeEmit_
        Dim emit = InfCFe(cupomFiscalEletronico).SelectSingleNode("emit")
        Dim endereco = If(emit Is Nothing, Nothing, emit.SelectSingleNode("enderEmit"))
        Return New CFeInfCFeEmit_ With {
            .CNPJ = Texto(emit, "CNPJ"), .IE = Texto(emit, "IE"), .IM = Texto(emit, "IM"), .indRatISSQN = Texto(emit, "indRatISSQN"),
            .xNome = Texto(emit, "xNome"), .xFant = Texto(emit, "xFant"),
            .enderEmit = New CFeInfCFeEmitEnderEmit_ With {
                .xLgr = Texto(endereco, "xLgr"), .nro = Texto(endereco, "nro"), .xCpl = Texto(endereco, "xCpl"),
                .xBairro = Texto(endereco, "xBairro"), .xMun = Texto(endereco, "xMun"), .CEP = Texto(endereco, "CEP")}}
    End Function

    ''' <summary>
    ''' The buyer's CPF or CNPJ (empty when the receipt names none) and name.
    ''' </summary>
    Private Function Get_DestinatarioCFe(ByVal cupomFiscalEletronico As XmlNode) As CFeInfCFeDest
        Dim dest = InfCFe(cupomFiscalEletronico).SelectSingleNode("dest")
        Dim destinatario As New CFeInfCFeDest With {.xNome = Texto(dest, "xNome"), .numDoc = ""}
        If Texto(dest, "CPF") IsNot Nothing Then
            destinatario.numDoc = Texto(dest, "CPF")
            destinatario.tipoDoc = nMivorio.SATCFe.TipoDocumento.CPF
        ElseIf Texto(dest, "CNPJ") IsNot Nothing Then
            destinatario.numDoc = Texto(dest, "CNPJ")
            destinatario.tipoDoc = nMivorio.SATCFe.TipoDocumento.CNPJ
        End If
        Return destinatario
    End Function

    ''' <summary>
    ''' One entry per det element: the product (prod and produto_ are the same object) and its
    ''' taxes, read by the serializer of the CF-e classes.
    ''' </summary>
    Private Function Get_ProdutosCFe(ByVal cupomFiscalEletronico As XmlNode) As List(Of CFeInfCFeDet_)
        Dim produtos As New List(Of CFeInfCFeDet_)
        Dim leitorImposto As New XmlSerializer(GetType(CFeInfCFeDetImposto), New XmlRootAttribute("imposto"))

        For Each det As XmlNode In InfCFe(cupomFiscalEletronico).SelectNodes("det")
            Dim prod = det.SelectSingleNode("prod")
            Dim produto As New CFeInfCFeDetProd_ With {
                .cProd = Texto(prod, "cProd"), .cEAN = Texto(prod, "cEAN"), .xProd = Texto(prod, "xProd"), .NCM = Texto(prod, "NCM"),
                .CFOP = Texto(prod, "CFOP"), .uCom = Texto(prod, "uCom"), .qCom = Texto(prod, "qCom"), .vUnCom = Texto(prod, "vUnCom"),
                .indRegra = Texto(prod, "indRegra"), .vDesc = Texto(prod, "vDesc"), .vOutro = Texto(prod, "vOutro"),
                .vProd = Texto(prod, "vProd"), .vItem = Texto(prod, "vItem")}

            Dim item As New CFeInfCFeDet_ With {.nItem = det.Attributes("nItem")?.Value, .prod = produto, .produto_ = produto,
                                                .infAdProd = Texto(det, "infAdProd")}
            Dim imposto = det.SelectSingleNode("imposto")
            If imposto IsNot Nothing Then
                Using leitor As New XmlNodeReader(imposto)
                    item.imposto = CType(leitorImposto.Deserialize(leitor), CFeInfCFeDetImposto)
                End Using
            End If
            produtos.Add(item)
        Next

        Return produtos
    End Function

    Private Function Get_TotalCFe(ByVal cupomFiscalEletronico As XmlNode) As CFeInfCFeTotal_
        Dim total = InfCFe(cupomFiscalEletronico).SelectSingleNode("total")
        Dim icms = If(total Is Nothing, Nothing, total.SelectSingleNode("ICMSTot"))
        Dim issqn = If(total Is Nothing, Nothing, total.SelectSingleNode("ISSQNtot"))
        Return New CFeInfCFeTotal_ With {
            .vCFe = Texto(total, "vCFe"), .vCFeLei12741 = Texto(total, "vCFeLei12741"),
            .icmsTot = New CFeInfCFeTotalICMSTot_ With {
                .vICMS = Texto(icms, "vICMS"), .vProd = Texto(icms, "vProd"), .vDesc = Texto(icms, "vDesc"), .vPis = Texto(icms, "vPIS"),
                .vCofins = Texto(icms, "vCOFINS"), .vPisSt = Texto(icms, "vPISST"), .vCofinsSt = Texto(icms, "vCOFINSST"), .vOutro = Texto(icms, "vOutro")},
            .issqnTot = New CFeInfCFeTotalISSQNTot_ With {
                .vBC = Texto(issqn, "vBC"), .vISS = Texto(issqn, "vISS"), .vPis = Texto(issqn, "vPIS"), .vCofins = Texto(issqn, "vCOFINS"),
                .vPisSt = Texto(issqn, "vPISST"), .vCofinsSt = Texto(issqn, "vCOFINSST")}}
    End Function

    ''' <summary>
    ''' One entry per payment (pgto/MP); the change of the receipt (pgto/vTroco) goes with each.
    ''' </summary>
    Private Function Get_PagamentoCFe(ByVal cupomFiscalEletronico As XmlNode) As List(Of CFeInfCFeMP_)
        Dim pagamentos As New List(Of CFeInfCFeMP_)
        Dim pgto = InfCFe(cupomFiscalEletronico).SelectSingleNode("pgto")
        If pgto Is Nothing Then Return pagamentos

        For Each mp As XmlNode In pgto.SelectNodes("MP")
            pagamentos.Add(New CFeInfCFeMP_ With {.cMP = Texto(mp, "cMP"), .vMP = Texto(mp, "vMP"), .vTroco = Texto(pgto, "vTroco")})
        Next
        Return pagamentos
    End Function

    Private Function Get_InfAdicCFe(ByVal cupomFiscalEletronico As XmlNode) As CFeInfCFeInfAdic_
        Return New CFeInfCFeInfAdic_ With {.infCpl = Texto(InfCFe(cupomFiscalEletronico), "infAdic/infCpl")}
    End Function

End Class

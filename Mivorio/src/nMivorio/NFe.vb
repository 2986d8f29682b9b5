' Declares plain data holders for an electronic invoice and for the outcome of one request to the
' tax authority. nMivorio_NFe creates a UtilNFe, which creates a ValidacoesNFe, which creates a
' RetornoProtocolo, so on a new instance the whole chain down to the status, key and message is
' already built. The NFe tree follows the invoice XML's groups: infNFe gathers identification,
' issuer, recipient, item list, totals, transport, payments, billing and additional information.
' Nearly every leaf is a String that keeps the XML's text, so the caller parses numbers and dates.
' ICMS, PIS, COFINS and IPI each take one flat data object and file it under the group chosen by
' its CST or CSOSN.
Namespace nMivorio_NFe

    ''' <summary>
    ''' The electronic invoice service of one request: the routine that builds and sends the
    ''' NF-e/NFC-e leaves its result in Util.Validacoes.
    ''' </summary>
    Public Class nMivorio_NFe
        ''' <summary>
        ''' Util is created by its initializer, so Util.Validacoes.Retorno_Protocolo can be read at
        ''' once, unless a caller replaces one of the links with Nothing.
        ''' </summary>
        Public Property Util As New UtilNFe
    End Class

    Public Class UtilNFe
        Public Property Validacoes As New ValidacoesNFe
    End Class

    ''' <summary>Outcome of the last request to the tax authority.</summary>
    Public Class ValidacoesNFe
        ''' <summary>
        ''' Starts as False, so a new instance reads as a failed request until the routine sets it.
        ''' </summary>
        Public Property Sucesso_Solicitacao As Boolean
        ''' <summary>
        ''' Created by its initializer, so cStat, chNFe and Mensagem_Retorno can be read even when
        ''' no reply arrived; each of them is Nothing until it is set.
        ''' </summary>
        Public Property Retorno_Protocolo As New RetornoProtocolo
    End Class

    Public Class RetornoProtocolo
        ''' <summary>
        ''' The status is kept as text, so any test against a code compares strings rather than
        ''' numbers.
        ''' </summary>
        Public Property cStat As String
        Public Property chNFe As String
        Public Property Mensagem_Retorno As String
    End Class

End Namespace

Namespace nMivorio_NFe

    ''' <summary>The electronic invoice (NF-e/NFC-e) as read from its XML.</summary>
    Public Class NFe
        Public Property infNFe As infNFe
        Public Property protNFe As TProtNFe
    End Class

    ''' <summary>The authorisation protocol of an invoice.</summary>
    Public Class TProtNFe
        Public Property infProt As TProtNFeInfProt
    End Class

    ''' <summary>The environment of the tax authority (tpAmb): 1 production, 2 homologation.</summary>
    Public Enum TAmb
        ''' <summary>
        ''' Item1 and Producao share the value 1, and Item2 and Homologacao share the value 2, so
        ''' each pair names one value and comparisons match either name. ToString on such a value
        ''' may return either name of the pair.
        ''' </summary>
        Item1 = 1
        Item2 = 2
        Producao = 1
        Homologacao = 2
    End Enum

    Public Class TProtNFeInfProt
        Public Property Id As String
        ''' <summary>
        ''' Because of the aliases in TAmb, a value read as Item2 equals Homologacao.
        ''' </summary>
        Public Property tpAmb As TAmb
        Public Property verAplic As String
        Public Property chNFe As String
        Public Property cStat As String
        ''' <summary>
        ''' The receipt time stays as the XML text and is not parsed into a Date here.
        ''' </summary>
        Public Property dhRecbto As String
        Public Property nProt As String
        Public Property xMotivo As String
    End Class

    Public Class infNFe
        Public Property ide As ide
        Public Property emit As emit
        Public Property dest As dest
        ''' <summary>
        ''' Has no initializer, so det is Nothing until assigned, and a loop over the items must
        ''' check it first; pag and cobr.dup work the same way.
        ''' </summary>
        Public Property det As List(Of det)
        Public Property total As total
        Public Property transp As transp
        Public Property pag As List(Of pag)
        Public Property cobr As cobr
        Public Property infAdic As infAdic
    End Class

    Public Class ide
        Public Property cUF As String
        Public Property cNF As String
        Public Property natOp As String
        Public Property indPag As String
        Public Property serie As String
        Public Property nNF As String
        Public Property dhEmi As String
        Public Property cMunFG As String
        Public Property cDV As String
        Public Property finNFe As String
        Public Property indFinal As String
        Public Property indPres As String
        Public Property procEmi As String
        Public Property verProc As String
    End Class

    Public Class emit
        Public Property CNPJ As String
        Public Property xNome As String
        Public Property xFant As String
        Public Property IE As String
        Public Property IEST As String
        Public Property IM As String
        Public Property CNAE As String
        Public Property CRT As String
        Public Property enderEmit As enderEmit
    End Class

    Public Class enderEmit
        Public Property xLgr As String
        Public Property nro As String
        Public Property xCpl As String
        Public Property xBairro As String
        Public Property cMun As String
        Public Property xMun As String
        Public Property UF As String
        Public Property CEP As String
        Public Property cPais As String
        Public Property xPais As String
    End Class

    Public Class dest
        Public Property CNPJ As String
        Public Property CPF As String
        Public Property xNome As String
        Public Property IE As String
        Public Property enderDest As enderDest
    End Class

    Public Class enderDest
        Public Property xLgr As String
        Public Property nro As String
        Public Property xCpl As String
        Public Property xBairro As String
        Public Property cMun As String
        Public Property xMun As String
        Public Property UF As String
        Public Property CEP As String
        Public Property cPais As String
        Public Property xPais As String
        Public Property fone As String
    End Class

    Public Class det
        Public Property nItem As String
        Public Property prod As prod
        Public Property imposto As imposto
    End Class

    Public Class prod
        Public Property cProd As String
        Public Property cEAN As String
        Public Property xProd As String
        Public Property NCM As String
        Public Property CFOP As String
        Public Property uCom As String
        ''' <summary>
        ''' Quantities and values are kept as text as read, so any arithmetic first needs a parse
        ''' whose culture matches the text's decimal separator.
        ''' </summary>
        Public Property qCom As String
        Public Property vUnCom As String
        Public Property vProd As String
        Public Property cEANTrib As String
        Public Property uTrib As String
        Public Property qTrib As String
        Public Property vUnTrib As String
        Public Property vDesc As String
        Public Property vOutro As String
        Public Property indTot As String
    End Class

    Public Class imposto
        Public Property vTotTrib As String
        Public Property ICMS As ICMS
        Public Property IPI As IPI
        Public Property PIS As PIS
        Public Property COFINS As COFINS
        Public Property ISSQN As ISSQN
    End Class

    ''' <summary>
    ''' The ICMS of an item: the fields read from the XML go to the group of its CST (regime
    ''' normal) or CSOSN (Simples Nacional); the other groups stay Nothing.
    ''' </summary>
    Public Class ICMS
        Public Property ICMS00 As ICMS_Dados
        Public Property ICMS10 As ICMS_Dados
        Public Property ICMS20 As ICMS_Dados
        Public Property ICMS30 As ICMS_Dados
        Public Property ICMS40 As ICMS_Dados
        Public Property ICMS51 As ICMS_Dados
        Public Property ICMS60 As ICMS_Dados
        Public Property ICMS70 As ICMS_Dados
        Public Property ICMS90 As ICMS_Dados
        Public Property ICMSSN101 As ICMS_Dados
        Public Property ICMSSN102 As ICMS_Dados
        Public Property ICMSSN201 As ICMS_Dados
        Public Property ICMSSN202 As ICMS_Dados
        Public Property ICMSSN500 As ICMS_Dados
        Public Property ICMSSN900 As ICMS_Dados

        ''' <summary>
        ''' Declaring New(dados) removes the implicit parameterless constructor, so this one keeps
        ''' New ICMS() available for object initializers and for serializers that need it.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' dados must not be Nothing, because its CST is read at once. The two Select blocks run
        ''' one after the other, so a value with both a CST and a CSOSN is stored in two groups, and
        ''' a value that matches neither leaves every group Nothing. For example, CST "41" goes to
        ''' ICMS40, and CSOSN "103" goes to ICMSSN102.
        ''' </summary>
        Public Sub New(ByVal dados As ICMS_Dados)
            ' A missing CST becomes "", which matches no case, so only the CSOSN block can place
            ' the value.
            Select Case If(dados.CST, "")
                Case "00" : ICMS00 = dados
                Case "10" : ICMS10 = dados
                Case "20" : ICMS20 = dados
                Case "30" : ICMS30 = dados
                ' Codes 40, 41 and 50 share the ICMS40 group; the stored CST still tells them
                ' apart.
                Case "40", "41", "50" : ICMS40 = dados
                Case "51" : ICMS51 = dados
                Case "60" : ICMS60 = dados
                Case "70" : ICMS70 = dados
                Case "90" : ICMS90 = dados
            End Select
            Select Case If(dados.CSOSN, "")
                Case "101" : ICMSSN101 = dados
                ' Codes 102, 103, 300 and 400 all go to ICMSSN102, and the CSOSN inside keeps the
                ' exact code.
                Case "102", "103", "300", "400" : ICMSSN102 = dados
                Case "201" : ICMSSN201 = dados
                Case "202", "203" : ICMSSN202 = dados
                Case "500" : ICMSSN500 = dados
                Case "900" : ICMSSN900 = dados
            End Select
        End Sub
    End Class

    ''' <summary>The fields of an ICMS group; only those of its CST/CSOSN are filled.</summary>
    Public Class ICMS_Dados
        Public Property orig As String
        Public Property CST As String
        Public Property CSOSN As String
        Public Property modBC As String
        Public Property vBC As String
        Public Property pICMS As String
        Public Property vICMS As String
        Public Property modBCST As String
        Public Property pMVAST As String
        Public Property pRedBCST As String
        Public Property vBCST As String
        Public Property pICMSST As String
        Public Property vICMSST As String
        Public Property pCredSN As String
        Public Property vCredICMSSN As String
    End Class

    ''' <summary>The PIS of an item, in the group of its CST (01/02 rate, 03 quantity, 04 to 09 not taxed, 49 to 99 others).</summary>
    Public Class PIS
        Public Property PISAliq As PIS_Dados
        Public Property PISQtde As PIS_Dados
        Public Property PISNT As PIS_Dados
        Public Property PISOutr As PIS_Dados
        Public Property PISST As PIS_Dados

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The CST is parsed as an integer, so "01" and "1" both reach Case 1. When the CST is
        ''' Nothing or not numeric, TryParse fails and the method returns before any group is set.
        ''' Codes 10 to 48 match no case, and PISST is filled only by direct assignment.
        ''' </summary>
        Public Sub New(ByVal dados As PIS_Dados)
            Dim cst As Integer
            If Not Integer.TryParse(dados.CST, cst) Then Return
            Select Case cst
                Case 1, 2 : PISAliq = dados
                Case 3 : PISQtde = dados
                Case 4 To 9 : PISNT = dados
                ' Matches any number from 49 upward, so a value such as 120 also lands in PISOutr.
                Case Is >= 49 : PISOutr = dados
            End Select
        End Sub
    End Class

    Public Class PIS_Dados
        Public Property CST As String
        Public Property vBC As String
        Public Property pPIS As String
        Public Property qBCProd As String
        Public Property vAliqProd As String
        Public Property vPIS As String
    End Class

    ''' <summary>The COFINS of an item, in the group of its CST (01/02 rate, 03 quantity, 04 to 09 not taxed, 49 to 99 others).</summary>
    Public Class COFINS
        Public Property COFINSAliq As COFINS_Dados
        Public Property COFINSQtde As COFINS_Dados
        Public Property COFINSNT As COFINS_Dados
        Public Property COFINSOutr As COFINS_Dados
        Public Property COFINSST As COFINS_Dados

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Follows the same rule as PIS: the CST is parsed as an integer, text that is not a number
        ''' leaves every group Nothing, and codes 10 to 48 fall through.
        ''' </summary>
        Public Sub New(ByVal dados As COFINS_Dados)
            Dim cst As Integer
            If Not Integer.TryParse(dados.CST, cst) Then Return
            Select Case cst
                Case 1, 2 : COFINSAliq = dados
                Case 3 : COFINSQtde = dados
                Case 4 To 9 : COFINSNT = dados
                Case Is >= 49 : COFINSOutr = dados
            End Select
        End Sub
    End Class

    Public Class COFINS_Dados
        Public Property CST As String
        Public Property vBC As String
        Public Property pCOFINS As String
        Public Property qBCProd As String
        Public Property vAliqProd As String
        Public Property vCOFINS As String
    End Class

    ''' <summary>The IPI of an item: taxed (CST 00, 49, 50, 99) or not taxed.</summary>
    Public Class IPI
        Public Property cEnq As String
        Public Property IPITrib As IPI_Dados
        Public Property IPINT As IPI_Dados

        Public Sub New()
        End Sub

        ''' <summary>
        ''' dados must not be Nothing. cEnq is copied before the CST is checked, so it is kept even
        ''' when the CST is empty and the method returns early.
        ''' </summary>
        Public Sub New(ByVal dados As IPI_Dados)
            cEnq = dados.cEnq
            ' A Nothing CST becomes "" and returns. Any other non-empty code that is not in the
            ' taxed list, such as "53", goes to IPINT.
            Select Case If(dados.CST, "")
                Case "" : Return
                Case "00", "49", "50", "99" : IPITrib = dados
                Case Else : IPINT = dados
            End Select
        End Sub
    End Class

    Public Class IPI_Dados
        Public Property cEnq As String
        Public Property CST As String
        Public Property vBC As String
        Public Property pIPI As String
        Public Property qUnid As String
        Public Property vUnid As String
        Public Property vIPI As String
    End Class

    Public Class II
        Public Property vBC As String
        Public Property vDespAdu As String
        Public Property vII As String
        Public Property vIOF As String
    End Class

    Public Class ISSQN
        Public Property vBC As String
        Public Property vAliq As String
        Public Property vISSQN As String
        Public Property cMunFG As String
        Public Property cListServ As String
        Public Property cSitTrib As String
    End Class

    Public Class total
        Public Property ICMSTot As ICMSTot
        Public Property ISSQNtot As ISSQNtot
    End Class

    Public Class ICMSTot
        Public Property vBC As String
        Public Property vICMS As String
        Public Property vICMSDeson As String
        Public Property vBCST As String
        Public Property vST As String
        Public Property vFrete As String
        Public Property vSeg As String
        Public Property vDesc As String
        Public Property vII As String
        Public Property vIPI As String
        Public Property vCOFINS As String
        Public Property vOutro As String
        Public Property vNF As String
        Public Property vTotTrib As String
    End Class

    Public Class ISSQNtot
        Public Property vServ As String
    End Class

    Public Class transp
        ''' <summary>
        ''' When this is unset it keeps the enum's default value 0, which is Emitente.
        ''' </summary>
        Public Property modFrete As Tipos.TmodFrete
        Public Property transporta As transporta
        ''' <summary>
        ''' A single vol object, not a list, so only one volume group can be held.
        ''' </summary>
        Public Property vol As vol
    End Class

    Public Class transporta
        Public Property CNPJ As String
        Public Property xNome As String
        Public Property IE As String
        Public Property xEnder As String
        Public Property xMun As String
        Public Property UF As String
    End Class

    Public Class veicTransp
        Public Property placa As String
        Public Property UF As String
    End Class

    Public Class vol
        Public Property qVol As String
        Public Property marca As String
        Public Property nVol As String
        Public Property pesoL As String
        Public Property pesoB As String
    End Class

    Public Class pag
        Public Property tPag As String
        Public Property vPag As String
        Public Property vTroco As String
    End Class

    Public Class cobr
        Public Property dup As List(Of dup)
    End Class

    Public Class dup
        Public Property nDup As String
        Public Property dVenc As String
        Public Property vDup As String
    End Class

    Public Class infAdic
        Public Property infAdFisco As String
        Public Property infCpl As String
    End Class

End Namespace

Namespace nMivorio_NFe.Tipos

    ''' <summary>Who pays the freight (modFrete).</summary>
    Public Enum TmodFrete
        ''' <summary>
        ''' The values run from 0 to 4 and then jump to 9. An integer from 5 to 8 cast to this type
        ''' gives an unnamed value, which Enum.IsDefined reports as not defined.
        ''' </summary>
        Emitente = 0
        Destinatario = 1
        Terceiros = 2
        ProprioRemetente = 3
        ProprioDestinatario = 4
        SemFrete = 9
    End Enum

End Namespace

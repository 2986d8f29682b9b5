' Builds the XML documents of a sale and of its cancellation for the SAT device, and stores them
' with the device's replies in a SAT folder under the program's base directory. CFe and CFeCanc
' inherit ArquivoSAT: its Gravar serializes any object graph with XmlSerializer, and its
' GravarResposta stores a reply. Each class's Serializar and GravarRetorno only choose the file
' suffix, so one key names every file of an operation. The classes follow the XML. Property names
' become element names, and choice properties let one property write one of several element names,
' chosen by its runtime type or by a paired enum.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

Namespace nMivorio.SATCFe

    ''' <summary>Which document identifies the buyer: the element name written for dest.</summary>
    Public Enum TipoDocumento
        CNPJ
        CPF
    End Enum

    ''' <summary>Writes the CF-e files that go to and come from the SAT device, in the SAT folder beside the program.</summary>
    Public MustInherit Class ArquivoSAT

        ''' <summary>
        ''' CreateDirectory does nothing when the folder already exists, so the folder can be
        ''' ensured before every write.
        ''' </summary>
        Protected Shared Function Pasta() As String
            Dim caminho = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SAT")
            Directory.CreateDirectory(caminho)
            Return caminho
        End Function

        ''' <summary>Writes the document as the device expects it (UTF-8, no namespaces) and returns the file's path.</summary>
        Protected Shared Function Gravar(ByVal documento As Object, ByVal nomeArquivo As String) As String
            ' XmlWriter.Create on a path replaces an existing file, so serializing the same key
            ' twice keeps only the last document.
            Dim caminho = Path.Combine(Pasta(), nomeArquivo)
            Dim vazio As New XmlSerializerNamespaces()
            ' An empty prefix mapped to an empty namespace stops XmlSerializer from adding its
            ' default xsi and xsd declarations to the root.
            vazio.Add("", "")
            ' UTF8Encoding(False) writes no byte-order mark, and Indent False keeps the whole
            ' document on one line.
            Dim configuracao As New XmlWriterSettings With {.Encoding = New UTF8Encoding(False), .Indent = False}
            Using escritor = XmlWriter.Create(caminho, configuracao)
                ' The serializer is built from the runtime type, so the root name comes from the
                ' XmlRoot of CFe or CFeCanc. The Using block closes the writer, so the file is
                ' complete before its path is returned.
                Call New XmlSerializer(documento.GetType()).Serialize(escritor, documento, vazio)
            End Using
            Return caminho
        End Function

        ''' <summary>Keeps the device's reply, its fields joined by "|", as {chave}-{sufixo}.txt.</summary>
        Protected Shared Sub GravarResposta(ByVal retorno() As String, ByVal chave As String, ByVal sufixo As String)
            ' A Nothing reply becomes an empty array, because String.Join would throw on Nothing;
            ' the file is then empty. For example, the reply {"a","b","c"} with key K and suffix
            ' venda is written to K-venda.txt as a|b|c.
            File.WriteAllText(Path.Combine(Pasta(), chave & "-" & sufixo & ".txt"), String.Join("|", If(retorno, New String() {})))
        End Sub

    End Class

End Namespace

Namespace nMivorio.SATCFe.CFe

    ''' <summary>The sale document (CF-e) sent to the SAT device.</summary>
    <XmlRoot("CFe")>
    Public Class CFe
        Inherits ArquivoSAT

        ''' <summary>
        ''' Created by its initializer, and infCFe creates ide, emit, dest, total and the lists the
        ''' same way, so these elements are written even when they are empty. Properties left as
        ''' Nothing, such as entrega, are left out of the XML.
        ''' </summary>
        Public Property infCFe As New CFeInfCFe

        ''' <summary>Writes the sale as {chave}-env.xml and returns its path.</summary>
        Public Function Serializar(ByVal cfe As CFe, ByVal chave As String) As String
            ' Writes the cfe argument, not Me, so any instance can write any sale. With key K the
            ' file is K-env.xml.
            Return Gravar(cfe, chave & "-env.xml")
        End Function

        Public Sub GravarRetorno(ByVal retorno() As String, ByVal chave As String)
            GravarResposta(retorno, chave, "venda")
        End Sub
    End Class

    Public Class CFeInfCFe
        ''' <summary>
        ''' A Nothing version leaves the attribute out.
        ''' </summary>
        <XmlAttribute()> Public Property versaoDadosEnt As String
        Public Property ide As New CFeInfCFeIde
        Public Property emit As New CFeInfCFeEmit
        Public Property dest As New CFeInfCFeDest
        Public Property entrega As CFeInfCFeEntrega
        ''' <summary>
        ''' XmlElement on a list writes each item as its own det element directly under infCFe, with
        ''' no wrapper element.
        ''' </summary>
        <XmlElement("det")> Public Property det As New List(Of CFeInfCFeDet)
        Public Property total As New CFeInfCFeTotal
        ''' <summary>
        ''' In contrast to det, XmlArray adds a pgto wrapper, and each payment inside it is written
        ''' as an MP element.
        ''' </summary>
        <XmlArray("pgto"), XmlArrayItem("MP")> Public Property pgto As New List(Of CFeInfCFeMP)
    End Class

    Public Class CFeInfCFeIde
        Public Property CNPJ As String
        Public Property signAC As String
        Public Property numeroCaixa As String
    End Class

    Public Class CFeInfCFeEmit
        Public Property CNPJ As String
        Public Property IE As String
        Public Property IM As String
        Public Property indRatISSQN As String
    End Class

    Public Class CFeInfCFeDest
        ''' <summary>
        ''' tipoDoc chooses whether numDoc is written as CNPJ or CPF; the enum's member names must
        ''' equal these element names. tipoDoc starts at CNPJ, the enum's first value, so a buyer
        ''' with a CPF needs tipoDoc set to CPF, or the number is written under CNPJ.
        ''' </summary>
        <XmlElement("CNPJ", GetType(String)), XmlElement("CPF", GetType(String)), XmlChoiceIdentifier("tipoDoc")>
        Public Property numDoc As String
        ''' <summary>
        ''' XmlIgnore keeps the selector itself out of the XML.
        ''' </summary>
        <XmlIgnore()> Public Property tipoDoc As TipoDocumento
        Public Property xNome As String
    End Class

    Public Class CFeInfCFeEntrega
        Public Property xLgr As String
        Public Property nro As String
        Public Property xCpl As String
        Public Property xBairro As String
        Public Property xMun As String
        Public Property UF As String
    End Class

    Public Class CFeInfCFeDet
        <XmlAttribute()> Public Property nItem As String
        Public Property prod As CFeInfCFeDetProd
        Public Property imposto As CFeInfCFeDetImposto
        Public Property infAdProd As String
    End Class

    Public Class CFeInfCFeDetProd
        Public Property cProd As String
        Public Property cEAN As String
        Public Property xProd As String
        Public Property NCM As String
        Public Property CFOP As String
        Public Property uCom As String
        Public Property qCom As String
        Public Property vUnCom As String
        Public Property indRegra As String
        Public Property vDesc As String
        Public Property vOutro As String
    End Class

    Public Class CFeInfCFeDetImposto
        Public Property vItem12741 As String
        ''' <summary>ICMS for goods, ISSQN for services.</summary>
        <XmlElement("ICMS", GetType(CFeInfCFeDetImpostoICMS)), XmlElement("ISSQN", GetType(CFeInfCFeDetImpostoISSQN))>
        Public Property Item As Object
        ''' <summary>
        ''' PIS and COFINS are created by their initializers, so they are written even when their
        ''' Item is Nothing, while PISST and COFINSST appear only when assigned.
        ''' </summary>
        Public Property PIS As New CFeInfCFeDetImpostoPIS
        Public Property PISST As CFeInfCFeDetImpostoPISST
        Public Property COFINS As New CFeInfCFeDetImpostoCOFINS
        Public Property COFINSST As CFeInfCFeDetImpostoCOFINSST
    End Class

    Public Class CFeInfCFeDetImpostoICMS
        ''' <summary>
        ''' The runtime type of IcmsNormaleST chooses which of the four element names is written. An
        ''' object of any other type makes Serialize throw an InvalidOperationException.
        ''' </summary>
        <XmlElement("ICMS00", GetType(CFeInfCFeDetImpostoICMSICMS00)), XmlElement("ICMS40", GetType(CFeInfCFeDetImpostoICMSICMS40)),
         XmlElement("ICMSSN102", GetType(CFeInfCFeDetImpostoICMSICMSSN102)), XmlElement("ICMSSN900", GetType(CFeInfCFeDetImpostoICMSICMSSN900))>
        Public Property IcmsNormaleST As Object
    End Class

    Public Class CFeInfCFeDetImpostoICMSICMS00
        Public Property Orig As String
        Public Property CST As String
        Public Property pICMS As String
    End Class

    Public Class CFeInfCFeDetImpostoICMSICMS40
        Public Property Orig As String
        Public Property CST As String
    End Class

    Public Class CFeInfCFeDetImpostoICMSICMSSN102
        Public Property Orig As String
        Public Property CSOSN As String
    End Class

    Public Class CFeInfCFeDetImpostoICMSICMSSN900
        Public Property Orig As String
        Public Property CSOSN As String
        Public Property pICMS As String
    End Class

    Public Class CFeInfCFeDetImpostoISSQN
        Public Property vDeducISSQN As String
        Public Property vAliq As String
        Public Property cMunFG As String
        Public Property cListServ As String
        Public Property cNatOp As String
        Public Property indIncFisc As String
    End Class

    Public Class CFeInfCFeDetImpostoPIS
        ''' <summary>
        ''' The type assigned to Item chooses the PIS group element; when Item is Nothing the PIS
        ''' element is written empty.
        ''' </summary>
        <XmlElement("PISAliq", GetType(CFeInfCFeDetImpostoPISPISAliq)), XmlElement("PISQtde", GetType(CFeInfCFeDetImpostoPISPISQtde)),
         XmlElement("PISNT", GetType(CFeInfCFeDetImpostoPISPISNT)), XmlElement("PISSN", GetType(CFeInfCFeDetImpostoPISPISSN)),
         XmlElement("PISOutr", GetType(CFeInfCFeDetImpostoPISPISOutr))>
        Public Property Item As Object
    End Class

    Public Class CFeInfCFeDetImpostoPISPISAliq
        Public Property CST As String
        Public Property vBC As String
        Public Property pPIS As String
    End Class

    Public Class CFeInfCFeDetImpostoPISPISQtde
        Public Property CST As String
        Public Property qBCProd As String
        Public Property vAliqProd As String
    End Class

    Public Class CFeInfCFeDetImpostoPISPISNT
        Public Property CST As String
    End Class

    Public Class CFeInfCFeDetImpostoPISPISSN
        Public Property CST As String
    End Class

    ''' <summary>
    ''' Each member name must equal an element name in PISOutr's choice list, because the serializer
    ''' pairs the two by name.
    ''' </summary>
    Public Enum TipoPisOutr
        vBC
        pPIS
        qBCProd
        vAliqProd
    End Enum

    Public Class CFeInfCFeDetImpostoPISPISOutr
        Public Property CST As String
        ''' <summary>
        ''' Items and ItemsElementName pair by position, so entry i is written under the name in
        ''' ItemsElementName(i). For example, Items {"10.00","1.65"} with names {vBC, pPIS} gives a
        ''' vBC element holding 10.00 and then a pPIS element holding 1.65.
        ''' </summary>
        <XmlElement("vBC", GetType(String)), XmlElement("pPIS", GetType(String)), XmlElement("qBCProd", GetType(String)), XmlElement("vAliqProd", GetType(String)),
         XmlChoiceIdentifier("ItemsElementName")>
        Public Property Items As String()
        <XmlIgnore()> Public Property ItemsElementName As TipoPisOutr()
    End Class

    Public Class CFeInfCFeDetImpostoPISST
        Public Property vBC As String
        Public Property pPIS As String
    End Class

    Public Class CFeInfCFeDetImpostoCOFINS
        <XmlElement("COFINSAliq", GetType(CFeInfCFeDetImpostoCOFINSCOFINSAliq)), XmlElement("COFINSQtde", GetType(CFeInfCFeDetImpostoCOFINSCOFINSQtde)),
         XmlElement("COFINSNT", GetType(CFeInfCFeDetImpostoCOFINSCOFINSNT)), XmlElement("COFINSSN", GetType(CFeInfCFeDetImpostoCOFINSCOFINSSN)),
         XmlElement("COFINSOutr", GetType(CFeInfCFeDetImpostoCOFINSCOFINSOutr))>
        Public Property Item As Object
    End Class

    Public Class CFeInfCFeDetImpostoCOFINSCOFINSAliq
        Public Property CST As String
        Public Property vBC As String
        Public Property pCOFINS As String
    End Class

    Public Class CFeInfCFeDetImpostoCOFINSCOFINSQtde
        Public Property CST As String
        Public Property qBCProd As String
        Public Property vAliqProd As String
    End Class

    Public Class CFeInfCFeDetImpostoCOFINSCOFINSNT
        Public Property CST As String
    End Class

    Public Class CFeInfCFeDetImpostoCOFINSCOFINSSN
        Public Property CST As String
    End Class

    Public Enum TipoCofinsOutr
        vBC
        pCOFINS
        qBCProd
        vAliqProd
    End Enum

    Public Class CFeInfCFeDetImpostoCOFINSCOFINSOutr
        Public Property CST As String
        ''' <summary>
        ''' Pairs by position in the same way as PISOutr, with the names taken from TipoCofinsOutr.
        ''' </summary>
        <XmlElement("vBC", GetType(String)), XmlElement("pCOFINS", GetType(String)), XmlElement("qBCProd", GetType(String)), XmlElement("vAliqProd", GetType(String)),
         XmlChoiceIdentifier("ItemsElementName")>
        Public Property Items As String()
        <XmlIgnore()> Public Property ItemsElementName As TipoCofinsOutr()
    End Class

    Public Class CFeInfCFeDetImpostoCOFINSST
        Public Property vBC As String
        Public Property pCOFINS As String
    End Class

    Public Class CFeInfCFeTotal
        ''' <summary>
        ''' A Nothing DescAcrEntr is left out, so a sale with no discount or surcharge needs no
        ''' value here.
        ''' </summary>
        Public Property DescAcrEntr As CFeInfCFeTotalDescAcrEntr
        Public Property vCFeLei12741 As String
    End Class

    ''' <summary>Discount or surcharge on the subtotal.</summary>
    Public Enum TipoDescAcreEntr
        ''' <summary>
        ''' XmlEnum maps the member to a different element name, so vAcresc is written as
        ''' vAcresSubtot and vDesc as vDescSubtot.
        ''' </summary>
        <XmlEnum("vAcresSubtot")> vAcresc
        <XmlEnum("vDescSubtot")> vDesc
    End Enum

    Public Class CFeInfCFeTotalDescAcrEntr
        ''' <summary>
        ''' Pairs by position with ItemElementName. For example, {"5.00"} with {vDesc} writes one
        ''' vDescSubtot element holding 5.00.
        ''' </summary>
        <XmlElement("vAcresSubtot", GetType(String)), XmlElement("vDescSubtot", GetType(String)), XmlChoiceIdentifier("ItemElementName")>
        Public Property TotalDescAcrEntr As String()
        <XmlIgnore()> Public Property ItemElementName As TipoDescAcreEntr()
    End Class

    Public Class CFeInfCFeMP
        Public Property cMP As String
        Public Property vMP As String
    End Class

End Namespace

Namespace nMivorio.SATCFe.CFeCanc

    ''' <summary>The cancellation of the last sale (CFeCanc) sent to the SAT device.</summary>
    <XmlRoot("CFeCanc")>
    Public Class CFeCanc
        Inherits ArquivoSAT

        ''' <summary>
        ''' Created by its initializer, so ide, emit, dest and total are written even when nothing
        ''' is set.
        ''' </summary>
        Public Property infCFe As New CFeCancInfCFe

        ''' <summary>Writes the cancellation as {chave}-can.xml and returns its path.</summary>
        Public Function Serializar(ByVal cfeCanc As CFeCanc, ByVal chave As String) As String
            ' The -can suffix keeps the cancellation file apart from the sale's K-env.xml written
            ' under the same key.
            Return Gravar(cfeCanc, chave & "-can.xml")
        End Function

        Public Sub GravarRetorno(ByVal retorno() As String, ByVal chave As String)
            ' The reply goes to K-cancelamento.txt, so it sits beside the sale's K-venda.txt
            ' without replacing it.
            GravarResposta(retorno, chave, "cancelamento")
        End Sub
    End Class

    Public Class CFeCancInfCFe
        ''' <summary>
        ''' The key of the sale being cancelled is written as an attribute of infCFe; when it is
        ''' Nothing the attribute is left out.
        ''' </summary>
        <XmlAttribute()> Public Property chCanc As String
        Public Property ide As New CFeCancInfCFeIde
        Public Property emit As New CFeCancInfCFeEmit
        Public Property dest As New CFeCancInfCFeDest
        Public Property total As New CFeCancInfCFeTotal
    End Class

    Public Class CFeCancInfCFeIde
        Public Property CNPJ As String
        Public Property signAC As String
        Public Property numeroCaixa As String
    End Class

    ''' <summary>
    ''' Has no members, so it is written as an empty emit element.
    ''' </summary>
    Public Class CFeCancInfCFeEmit
    End Class

    Public Class CFeCancInfCFeDest
        ''' <summary>
        ''' As in the sale's dest, TipoDoc starts at CNPJ, so a CPF needs TipoDoc set to CPF, and a
        ''' Nothing NumDoc writes no document element.
        ''' </summary>
        <XmlElement("CNPJ", GetType(String)), XmlElement("CPF", GetType(String)), XmlChoiceIdentifier("TipoDoc")>
        Public Property NumDoc As String
        <XmlIgnore()> Public Property TipoDoc As TipoDocumento
    End Class

    ''' <summary>
    ''' Has no members, so total is written as an empty element.
    ''' </summary>
    Public Class CFeCancInfCFeTotal
    End Class

End Namespace

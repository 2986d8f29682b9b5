' Reads SAT fiscal coupon XML files, for sales and cancellations and either a single coupon or a
' batch, into CFe_ objects. It also maps the recipient, totals and transport blocks of an
' XDocument in the NF-e namespace onto nMivorio_NFe objects. Ler_XML_CFe and
' Ler_XML_CFeCancelamento load the file with XmlDocument and walk the root's child nodes. They
' pass each coupon node to BuscarInformacaoesCupomFiscalEletronico, which builds the CFeInfCFe_
' with the Get_*CFe readers, stamps a status code and attaches the coupon key and the raw file
' bytes. The NF-e readers use LINQ to XML with namespace-qualified names and take the first match
' of each element. Most methods rethrow failures as Excessao with the method name appended;
' Ler_XML_CFe lets exceptions propagate unchanged.
Imports System.IO
Imports System.Xml
Imports System.Reflection
Imports nMivorio_NFe
Imports nMivorio.SATCFe
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Entities
Imports nMivorio.SATCFe.CFe

Partial Public Class frm_Importar_NFCeSAT
    Inherits System.Windows.Forms.Form

#Region "Nova Importação xml Cupom"

#Region "Propriedades Nota Fiscal e Duplicatas"

    ''' <summary>
    ''' Returns an empty dest when the document has no dest element. Only the first dest in document
    ''' order is used. Each field gets the text of the first matching descendant, so a missing
    ''' element leaves that field Nothing.
    ''' </summary>
    Private Function Get_Destinatario(ByVal Arquivo_XML As XDocument) As nMivorio_NFe.dest
        Dim Destinatario As New nMivorio_NFe.dest

        Try

            Dim consulta = (From xml_linq In Arquivo_XML.Descendants("{http://www.portalfiscal.inf.br/nfe}dest")
                            Select xml_linq).FirstOrDefault

            If consulta IsNot Nothing Then

                Destinatario.CNPJ = consulta.Descendants("{http://www.portalfiscal.inf.br/nfe}CNPJ").FirstOrDefault
                ' Trim turns Nothing into an empty string, so CPF is read both when CNPJ is absent
                ' and when it is blank.
                If Trim(Destinatario.CNPJ) = "" Then
                    Destinatario.CPF = consulta.Descendants("{http://www.portalfiscal.inf.br/nfe}CPF").FirstOrDefault
                End If
                Destinatario.xNome = consulta.Descendants("{http://www.portalfiscal.inf.br/nfe}xNome").FirstOrDefault
                Destinatario.IE = consulta.Descendants("{http://www.portalfiscal.inf.br/nfe}IE").FirstOrDefault

                ' The address object is created and attached only when enderDest exists. Otherwise
                ' Destinatario.enderDest keeps whatever the dest constructor gives it.
                Dim consultaEnder = _
                (From xml_linq In consulta.Descendants("{http://www.portalfiscal.inf.br/nfe}enderDest")
                Select xml_linq).FirstOrDefault

                If consultaEnder IsNot Nothing Then
                    Dim enderDest As New nMivorio_NFe.enderDest

                    enderDest.xLgr = consultaEnder.Descendants("{http://www.portalfiscal.inf.br/nfe}xLgr").FirstOrDefault
                    enderDest.nro = consultaEnder.Descendants("{http://www.portalfiscal.inf.br/nfe}nro").FirstOrDefault
                    enderDest.xCpl = consultaEnder.Descendants("{http://www.portalfiscal.inf.br/nfe}xCpl").FirstOrDefault
                    enderDest.xBairro = consultaEnder.Descendants("{http://www.portalfiscal.inf.br/nfe}xBairro").FirstOrDefault
                    enderDest.cMun = consultaEnder.Descendants("{http://www.portalfiscal.inf.br/nfe}cMun").FirstOrDefault
                    enderDest.xMun = consultaEnder.Descendants("{http://www.portalfiscal.inf.br/nfe}xMun").FirstOrDefault
                    enderDest.UF = consultaEnder.Descendants("{http://www.portalfiscal.inf.br/nfe}UF").FirstOrDefault
                    enderDest.CEP = consultaEnder.Descendants("{http://www.portalfiscal.inf.br/nfe}CEP").FirstOrDefault
                    enderDest.cPais = consultaEnder.Descendants("{http://www.portalfiscal.inf.br/nfe}cPais").FirstOrDefault
                    enderDest.xPais = consultaEnder.Descendants("{http://www.portalfiscal.inf.br/nfe}xPais").FirstOrDefault
                    enderDest.fone = consultaEnder.Descendants("{http://www.portalfiscal.inf.br/nfe}fone").FirstOrDefault

                    Destinatario.enderDest = enderDest
                End If

            End If
        Catch ex As Exception
            ' Wraps any failure, such as a malformed value conversion, in Excessao. The message
            ' gains a line naming this method, and the original exception is kept as the inner
            ' exception.
            Throw New Excessao(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, ex)
        End Try

        Return Destinatario
    End Function

    ''' <summary>
    ''' Fills ICMSTot and ISSQNtot from the first total element. If total is missing, both
    ''' sub-objects are discarded and the returned total keeps its default members.
    ''' </summary>
    Private Function Get_Total(ByVal Arquivo_XML As XDocument) As nMivorio_NFe.total
        Dim Total As New nMivorio_NFe.total

        Try

            Dim ICMSTot As New nMivorio_NFe.ICMSTot

            Dim ISSQNtot As New nMivorio_NFe.ISSQNtot

            Dim consulta = _
                (From xml_linq In Arquivo_XML.Descendants("{http://www.portalfiscal.inf.br/nfe}total") _
                Select xml_linq).FirstOrDefault

            If consulta IsNot Nothing Then

                Dim consultaICMSTot = _
                    (From xml_linq In consulta.Descendants("{http://www.portalfiscal.inf.br/nfe}ICMSTot") _
                    Select xml_linq).FirstOrDefault

                If consultaICMSTot IsNot Nothing Then
                    ' Every ICMSTot value is read from the first matching descendant under
                    ' ICMSTot, so an absent tag leaves the corresponding property Nothing.
                    ICMSTot.vBC = consultaICMSTot.Descendants("{http://www.portalfiscal.inf.br/nfe}vBC").FirstOrDefault
                    ICMSTot.vBCST = consultaICMSTot.Descendants("{http://www.portalfiscal.inf.br/nfe}vBCST").FirstOrDefault
                    ICMSTot.vCOFINS = consultaICMSTot.Descendants("{http://www.portalfiscal.inf.br/nfe}vCOFINS").FirstOrDefault
                    ICMSTot.vDesc = consultaICMSTot.Descendants("{http://www.portalfiscal.inf.br/nfe}vDesc").FirstOrDefault
                    ICMSTot.vFrete = consultaICMSTot.Descendants("{http://www.portalfiscal.inf.br/nfe}vFrete").FirstOrDefault
                    ICMSTot.vICMS = consultaICMSTot.Descendants("{http://www.portalfiscal.inf.br/nfe}vICMS").FirstOrDefault
                    ICMSTot.vICMSDeson = consultaICMSTot.Descendants("{http://www.portalfiscal.inf.br/nfe}vICMSDeson").FirstOrDefault
                    ICMSTot.vII = consultaICMSTot.Descendants("{http://www.portalfiscal.inf.br/nfe}vII").FirstOrDefault
                    ICMSTot.vIPI = consultaICMSTot.Descendants("{http://www.portalfiscal.inf.br/nfe}vIPI").FirstOrDefault
                    ICMSTot.vNF = consultaICMSTot.Descendants("{http://www.portalfiscal.inf.br/nfe}vNF").FirstOrDefault
                    ICMSTot.vOutro = consultaICMSTot.Descendants("{http://www.portalfiscal.inf.br/nfe}vOutro").FirstOrDefault
                    ICMSTot.vSeg = consultaICMSTot.Descendants("{http://www.portalfiscal.inf.br/nfe}vSeg").FirstOrDefault
                    ICMSTot.vST = consultaICMSTot.Descendants("{http://www.portalfiscal.inf.br/nfe}vST").FirstOrDefault
                    ICMSTot.vTotTrib = consultaICMSTot.Descendants("{http://www.portalfiscal.inf.br/nfe}vTotTrib").FirstOrDefault

                    ' vTotTrib is optional in the source XML. Defaulting it to zero gives callers
                    ' a number instead of Nothing when the tag is absent.
                    If ICMSTot.vTotTrib Is Nothing Then
                        ICMSTot.vTotTrib = 0
                    End If
                End If

                Dim consultaISSQNtot = _
                    (From xml_linq In consulta.Descendants("{http://www.portalfiscal.inf.br/nfe}ISSQNtot") _
                    Select xml_linq).FirstOrDefault

                ' When ISSQNtot is absent, vServ stays unset, but an empty ISSQNtot object is
                ' still attached below.
                If consultaISSQNtot IsNot Nothing Then
                    ISSQNtot.vServ = consultaISSQNtot.Descendants("{http://www.portalfiscal.inf.br/nfe}vServ").FirstOrDefault
                End If

                ' These two assignments happen only inside the total branch, so both sub-objects
                ' are attached together or not at all.
                Total.ICMSTot = ICMSTot
                Total.ISSQNtot = ISSQNtot
            End If
        Catch ex As Exception
            Throw New Excessao(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, ex)
        End Try

        Return Total
    End Function

#End Region

#Region "Método: Get_Transportador (Propriedade Nota Fiscal - Transportador)"

    ''' <summary>
    ''' Builds the transp block from the first transp element. The carrier, volume and vehicle
    ''' sections are read only when a transporta element exists.
    ''' </summary>
    Private Function Get_Transportador(ByVal Arquivo_XML As XDocument) As nMivorio_NFe.transp
        Dim transp As New nMivorio_NFe.transp

        Try
            Dim transporte As New nMivorio_NFe.transporta
            Dim veic As New nMivorio_NFe.veicTransp
            Dim vol As New nMivorio_NFe.vol

            Dim Consulta = _
                (From xml_linq In Arquivo_XML.Descendants("{http://www.portalfiscal.inf.br/nfe}transp")
                Select xml_linq).FirstOrDefault

            If Consulta IsNot Nothing Then

                Dim modFrete As String = "9"

                ' The text of modFrete is converted to the TmodFrete enum by CType. A value that
                ' does not convert raises an error that the Catch below rethrows as Excessao.
                modFrete = Consulta.Descendants("{http://www.portalfiscal.inf.br/nfe}modFrete").FirstOrDefault
                transp.modFrete = CType(modFrete, nMivorio_NFe.Tipos.TmodFrete)

                Dim Consulta1 = _
                    (From xml_linq In Consulta.Descendants("{http://www.portalfiscal.inf.br/nfe}transporta")
                    Select xml_linq).FirstOrDefault

                ' Carrier data, volumes and vehicle are all gathered inside this branch. A transp
                ' without transporta returns only modFrete.
                If Consulta1 IsNot Nothing Then
                    transporte.CNPJ = Consulta1.Descendants("{http://www.portalfiscal.inf.br/nfe}CNPJ").FirstOrDefault
                    ' The CPF fallback searches the whole transp element, not just transporta, and
                    ' stores the result in the CNPJ property.
                    If Trim(transporte.CNPJ) = "" Then
                        transporte.CNPJ = Consulta.Descendants("{http://www.portalfiscal.inf.br/nfe}CPF").FirstOrDefault
                    End If
                    transporte.xNome = Consulta1.Descendants("{http://www.portalfiscal.inf.br/nfe}xNome").FirstOrDefault
                    transporte.IE = Consulta1.Descendants("{http://www.portalfiscal.inf.br/nfe}IE").FirstOrDefault
                    transporte.xEnder = Consulta1.Descendants("{http://www.portalfiscal.inf.br/nfe}xEnder").FirstOrDefault
                    transporte.xMun = Consulta1.Descendants("{http://www.portalfiscal.inf.br/nfe}xMun").FirstOrDefault
                    transporte.UF = Consulta1.Descendants("{http://www.portalfiscal.inf.br/nfe}UF").FirstOrDefault

                    ' veicTransp and vol are searched under transp, not under transporta, so they
                    ' are found wherever they sit inside transp.
                    Dim Consulta2 = _
                        (From xml_linq In Consulta.Descendants("{http://www.portalfiscal.inf.br/nfe}veicTransp")
                        Select xml_linq).FirstOrDefault

                    If Consulta2 IsNot Nothing Then
                        veic.placa = Consulta2.Descendants("{http://www.portalfiscal.inf.br/nfe}placa").FirstOrDefault
                        veic.UF = Consulta2.Descendants("{http://www.portalfiscal.inf.br/nfe}UF").FirstOrDefault
                    End If

                    ' Only the first vol element is read. Additional volume entries in the
                    ' document are ignored.
                    Dim Consulta3 = _
                        (From xml_linq In Consulta.Descendants("{http://www.portalfiscal.inf.br/nfe}vol")
                        Select xml_linq).FirstOrDefault

                    If Consulta3 IsNot Nothing Then
                        vol.qVol = Consulta3.Descendants("{http://www.portalfiscal.inf.br/nfe}qVol").FirstOrDefault
                        vol.pesoL = Consulta3.Descendants("{http://www.portalfiscal.inf.br/nfe}pesoL").FirstOrDefault
                        vol.pesoB = Consulta3.Descendants("{http://www.portalfiscal.inf.br/nfe}pesoB").FirstOrDefault
                        vol.nVol = Consulta3.Descendants("{http://www.portalfiscal.inf.br/nfe}nVol").FirstOrDefault
                        vol.marca = Consulta3.Descendants("{http://www.portalfiscal.inf.br/nfe}marca").FirstOrDefault
                    End If

                    ' vol is attached even when no vol element was found, leaving an empty vol
                    ' object.
                    transp.vol = vol

                    transp.transporta = transporte
                End If
            End If
        Catch ex As Exception
            Throw New Excessao(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, ex)
        End Try

        Return transp
    End Function

#End Region

#Region "Método: Ler_XML_CFeCancelamento (Propriedade CFe)"

    ''' <summary>
    ''' Reads a cancellation file, either a LoteCFeCanc batch or a single coupon whose infCFe sits
    ''' directly under the root. Every coupon produced is tagged with status "7000".
    ''' </summary>
    Private Function Ler_XML_CFeCancelamento(ByVal arquivo As String) As CFe_
        Dim CFe_ As CFe_

        Try
            Dim doc As New XmlDocument()
            ' Setting XmlResolver to Nothing stops Load from fetching external DTDs or entities
            ' referenced by the file.
            doc.XmlResolver = Nothing
            doc.Load(arquivo)

            ' Only the root's direct children are inspected. The batch element or infCFe must
            ' therefore be a child of the document element.
            Dim nodes As XmlNodeList = doc.DocumentElement.ChildNodes
            CFe_ = New CFe_()
            CFe_.cupomFiscalEletronico = New List(Of CupomFiscalEletronico)


            CFe_.caminho = arquivo

            ' The OuterXml length check skips iteration for an empty document. Iteration also does
            ' nothing when no child matches either name.
            If Len(doc.OuterXml) > 0 Then
                For Each n As Object In nodes
                    ' n and Nota are typed as Object, so Name is resolved by late binding at run
                    ' time.
                    If n.Name = "LoteCFeCanc" Then
                        For Each Nota As Object In n
                            If Nota.Name = "CFeCanc" Then
                                CFe_.cupomFiscalEletronico.Add(BuscarInformacaoesCupomFiscalEletronico(Nota, arquivo, "7000"))
                            End If
                        Next
                    ElseIf n.Name = "infCFe" Then
                        ' For a single coupon, nodes.Item(0), the root's first child, is passed as
                        ' the coupon node. The extraction therefore relies on infCFe being the
                        ' first child of the root.
                        CFe_.cupomFiscalEletronico.Add(BuscarInformacaoesCupomFiscalEletronico(nodes.Item(0), arquivo, "7000"))
                    End If
                Next
            End If

            Return CFe_
        Catch ex As Exception
            Throw New Excessao(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, ex)
        End Try
    End Function

#End Region

#Region "Método: Ler_XML_CFe (Propriedade CFe)"

    ''' <summary>
    ''' Same walk as Ler_XML_CFeCancelamento, but for sale files, with LoteCFe/CFe as the batch
    ''' names and status "6000". Exceptions from Load or from the extraction propagate without the
    ''' Excessao wrapping.
    ''' </summary>
    Public Function Ler_XML_CFe(ByVal arquivo As String) As CFe_
        Dim doc As New XmlDocument()
        doc.XmlResolver = Nothing
        doc.Load(arquivo)

        Dim nodes As XmlNodeList = doc.DocumentElement.ChildNodes
        Dim CFe_ As New CFe_()
        CFe_.cupomFiscalEletronico = New List(Of CupomFiscalEletronico)


        CFe_.caminho = arquivo

        ' An empty result list, with caminho still set, is returned when nothing matches.
        If Len(doc.OuterXml) > 0 Then
            For Each n As Object In nodes
                If n.Name = "LoteCFe" Then
                    For Each Nota As Object In n
                        If Nota.Name = "CFe" Then
                            CFe_.cupomFiscalEletronico.Add(BuscarInformacaoesCupomFiscalEletronico(Nota, arquivo, "6000"))
                        End If
                    Next
                ElseIf n.Name = "infCFe" Then
                    ' As in the cancellation reader, the first child of the root is treated as the
                    ' infCFe node.
                    CFe_.cupomFiscalEletronico.Add(BuscarInformacaoesCupomFiscalEletronico(nodes.Item(0), arquivo, "6000"))
                End If
            Next
        End If

        Return CFe_
    End Function

#End Region

#Region "Método: BuscarInformacaoesCupomFiscalEletronico"

    ''' <summary>
    ''' cupomFiscalEletronico is late bound; it is an XmlNode such as a CFe, CFeCanc or infCFe
    ''' element. arquivo is the path of the file it came from. status is stored unchanged on the
    ''' result.
    ''' </summary>
    Private Function BuscarInformacaoesCupomFiscalEletronico(ByVal cupomFiscalEletronico As Object, ByVal arquivo As String, status As String) As CupomFiscalEletronico
        Dim cupomRetorno As CupomFiscalEletronico

        Try
            Dim CFeInfCFe As CFeInfCFe_ = New CFeInfCFe_

            ' The same node is passed in turn to each Get_*CFe reader, and each reader's result
            ' fills one part of CFeInfCFe.
            CFeInfCFe.ide = Get_CFe(cupomFiscalEletronico)
            CFeInfCFe.emit = Get_EmitenteCFe(cupomFiscalEletronico)

            CFeInfCFe.dest = Get_DestinatarioCFe(cupomFiscalEletronico)

            CFeInfCFe.det_ = Get_ProdutosCFe(cupomFiscalEletronico)
            CFeInfCFe.total = Get_TotalCFe(cupomFiscalEletronico)
            CFeInfCFe.MPComTroco = Get_PagamentoCFe(cupomFiscalEletronico)

            CFeInfCFe.infAdic = Get_InfAdicCFe(cupomFiscalEletronico)
            ' The status code comes from the caller: "6000" from Ler_XML_CFe and "7000" from
            ' Ler_XML_CFeCancelamento.
            CFeInfCFe.status = status

            ' The whole source file is read into a byte array. For a batch, every coupon from the
            ' same file receives its own array holding the entire batch file.
            Dim fs As New FileStream(arquivo, FileMode.Open, FileAccess.Read)
            Dim imgseg(fs.Length - 1) As Byte
            fs.Read(imgseg, 0, imgseg.Length)
            fs.Close()

            ' The key is the 44 characters after Id="CFe. That prefix is 7 characters, hence +7.
            ' Example: with Id="CFe followed by a 44-digit key at offset 100, the substring starts
            ' at 107 and returns just those 44 digits. If fewer than 44 characters remain,
            ' Substring throws and the Catch wraps the error.
            Dim chCFe As String = cupomFiscalEletronico.OuterXml.Substring(cupomFiscalEletronico.OuterXml.IndexOf("Id=""CFe") + 7, 44)

            cupomRetorno = New CupomFiscalEletronico With {.infCFe_ = CFeInfCFe,
                                                           .chCFe = chCFe,
                                                           .xml = imgseg}

            Return cupomRetorno
        Catch ex As Exception
            ' Errors from any Get_*CFe reader or from the file read surface here as Excessao
            ' naming this method.
            Throw New Excessao(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, ex)
        End Try
    End Function

#End Region

#End Region

End Class

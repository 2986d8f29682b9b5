' Turns the item entries of an NFe-namespaced fiscal XML document into a list of det objects for
' the import form. A single private function walks every det element in document order. For each
' one it fills a prod object from the item's prod block and an imposto object from its imposto
' block. For ICMS, PIS, COFINS and IPI it tries a fixed series of alternative subgroups and reads
' the tax fields from the first one that has child elements. Items are numbered by their position,
' and any failure is rethrown as an Excessao naming the method, so a caller gets either the whole
' list or an exception.
Imports nMivorio_NFe
Imports jalneMex.frm_Importar_NFCeSAT
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Utilitarios
Imports System.Xml.Linq

Partial Public Class frm_Importar_NFCeSAT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects an already loaded document. Every name below is matched in the NFe namespace, so a
    ''' document whose elements lack that namespace gives an empty list rather than an error.
    ''' Returns one det per det element found, in document order.
    ''' </summary>
    Private Function Get_Produtos(Arquivo_XML As XDocument) As List(Of det)
        ' The only result of the method. It is created before the Try, so a document with no det
        ' elements returns an empty list, not Nothing.
        Dim oProdutos As New List(Of det)
        ' The working objects are declared once here but re-created at the top of every loop pass,
        ' so each item gets its own prod, imposto and tax instances and never shares references
        ' with the item before it.
        Dim xProduto As prod
        Dim xImposto As imposto
        Dim xICMS As ICMS
        Dim xICMS_Dados As ICMS_Dados
        Dim xIPI As IPI
        Dim xIPI_Dados As IPI_Dados
        Dim xPIS As PIS
        Dim xPIS_Dados As PIS_Dados
        Dim xCOFINS As COFINS
        Dim xCOFINS_Dados As COFINS_Dados
        Dim xISSQN As ISSQN
        Dim xII As II
        Dim xDet As det

        Try
            ' The expanded name "{namespace}local" matches det elements at any depth in that
            ' namespace only. The result is a lazy query, so each later Count or index on oDet
            ' walks the document again.
            Dim oDet = From xml_linq In Arquivo_XML.Descendants("{http://www.portalfiscal.inf.br/nfe}det")
                       Select xml_linq

            ' A query expression yields an object even when nothing matches. An input with no det
            ' elements therefore passes this test, and the loop below runs zero times. The same
            ' holds for every IsNot Nothing test on a query further down.
            If oDet IsNot Nothing Then
                ' i is zero-based. oDet(i) uses Visual Basic's default indexer on a query, which
                ' takes the element at that position, so items are handled strictly in document
                ' order.
                For i As Integer = 0 To oDet.Count - 1
                    ' New instances for this item. Without them, each det added to the list would
                    ' point at the same objects, and later items would overwrite earlier ones.
                    xProduto = New prod
                    xImposto = New imposto
                    xICMS = New ICMS
                    xICMS_Dados = New ICMS_Dados
                    xIPI = New IPI
                    xIPI_Dados = New IPI_Dados
                    xPIS = New PIS
                    xPIS_Dados = New PIS_Dados
                    xCOFINS = New COFINS
                    xCOFINS_Dados = New COFINS_Dados
                    xISSQN = New ISSQN
                    xII = New II
                    xDet = New det

                    ' Searches the whole subtree of this det, so a prod element is found even when
                    ' it is nested deeper. The field reads below apply Descendants again across
                    ' that sequence.
                    Dim oProd = From xml_linq In oDet(i).Descendants("{http://www.portalfiscal.inf.br/nfe}prod")
                                Select xml_linq

                    If oProd IsNot Nothing Then
                        ' Each field takes FirstOrDefault of its tag under prod. That is the first
                        ' matching element, or Nothing when the tag is absent, so a missing
                        ' optional tag such as vDesc does not fail at the lookup. Any conversion
                        ' the property applies happens on assignment.
                        xProduto.cProd = oProd.Descendants("{http://www.portalfiscal.inf.br/nfe}cProd").FirstOrDefault
                        xProduto.cEAN = oProd.Descendants("{http://www.portalfiscal.inf.br/nfe}cEAN").FirstOrDefault
                        xProduto.xProd = oProd.Descendants("{http://www.portalfiscal.inf.br/nfe}xProd").FirstOrDefault
                        xProduto.NCM = oProd.Descendants("{http://www.portalfiscal.inf.br/nfe}NCM").FirstOrDefault
                        xProduto.CFOP = oProd.Descendants("{http://www.portalfiscal.inf.br/nfe}CFOP").FirstOrDefault
                        xProduto.uCom = oProd.Descendants("{http://www.portalfiscal.inf.br/nfe}uCom").FirstOrDefault
                        xProduto.qCom = oProd.Descendants("{http://www.portalfiscal.inf.br/nfe}qCom").FirstOrDefault
                        xProduto.vUnCom = oProd.Descendants("{http://www.portalfiscal.inf.br/nfe}vUnCom").FirstOrDefault
                        xProduto.vProd = oProd.Descendants("{http://www.portalfiscal.inf.br/nfe}vProd").FirstOrDefault
                        xProduto.vDesc = oProd.Descendants("{http://www.portalfiscal.inf.br/nfe}vDesc").FirstOrDefault

                        ' The second group of prod fields is read the same way and independently
                        ' of the first, so either group can be partly or wholly absent without
                        ' affecting the other.
                        xProduto.cEANTrib = oProd.Descendants("{http://www.portalfiscal.inf.br/nfe}cEANTrib").FirstOrDefault
                        xProduto.uTrib = oProd.Descendants("{http://www.portalfiscal.inf.br/nfe}uTrib").FirstOrDefault
                        xProduto.qTrib = oProd.Descendants("{http://www.portalfiscal.inf.br/nfe}qTrib").FirstOrDefault
                        xProduto.vUnTrib = oProd.Descendants("{http://www.portalfiscal.inf.br/nfe}vUnTrib").FirstOrDefault
                        xProduto.indTot = oProd.Descendants("{http://www.portalfiscal.inf.br/nfe}indTot").FirstOrDefault

                        ' The imposto block is searched under the same det as prod, not under prod
                        ' itself, so it is this item's tax block.
                        Dim oImposto = From xml_linq In oDet(i).Descendants("{http://www.portalfiscal.inf.br/nfe}imposto")
                                       Select xml_linq

                        If oImposto IsNot Nothing Then
                            ' Because Descendants searches at any depth, the first vTotTrib
                            ' anywhere inside the imposto block is taken.
                            xImposto.vTotTrib = oImposto.Descendants("{http://www.portalfiscal.inf.br/nfe}vTotTrib").FirstOrDefault

                            ' Matches only elements named exactly ICMS. The numbered and SN
                            ' subgroups inside it are looked up next.
                            Dim oICMS = From xml_linq In oImposto.Descendants("{http://www.portalfiscal.inf.br/nfe}ICMS")
                                        Select xml_linq

                            If oICMS IsNot Nothing Then
                                Dim oItens As IEnumerable(Of XElement)
                                ' Start of a fallback chain. oItens holds the first subgroup query
                                ' that has content. ICMS00 is tried first, and each later test
                                ' replaces oItens only while nothing usable has been found.
                                oItens = From xml_linq In oICMS.Descendants("{http://www.portalfiscal.inf.br/nfe}ICMS00")
                                         Select xml_linq

                                ' Elements.Count counts the child elements of the matched
                                ' subgroups. A subgroup that is present with children stops the
                                ' chain. For example, for an item carrying ICMS60, the ICMS00 to
                                ' ICMS51 queries each give a count of 0, ICMS60 gives a count
                                ' above 0, and every test after it is skipped.
                                If oItens.Elements.Count <= 0 Then
                                    oItens = From xml_linq In oICMS.Descendants("{http://www.portalfiscal.inf.br/nfe}ICMS10")
                                             Select xml_linq
                                End If

                                ' Each step repeats the same test, so the order of these blocks
                                ' decides which subgroup wins if more than one were present. The
                                ' earliest one listed is used.
                                If oItens.Elements.Count <= 0 Then
                                    oItens = From xml_linq In oICMS.Descendants("{http://www.portalfiscal.inf.br/nfe}ICMS20")
                                             Select xml_linq
                                End If

                                If oItens.Elements.Count <= 0 Then
                                    oItens = From xml_linq In oICMS.Descendants("{http://www.portalfiscal.inf.br/nfe}ICMS30")
                                             Select xml_linq
                                End If

                                If oItens.Elements.Count <= 0 Then
                                    oItens = From xml_linq In oICMS.Descendants("{http://www.portalfiscal.inf.br/nfe}ICMS40")
                                             Select xml_linq
                                End If

                                If oItens.Elements.Count <= 0 Then
                                    oItens = From xml_linq In oICMS.Descendants("{http://www.portalfiscal.inf.br/nfe}ICMS41")
                                             Select xml_linq
                                End If

                                If oItens.Elements.Count <= 0 Then
                                    oItens = From xml_linq In oICMS.Descendants("{http://www.portalfiscal.inf.br/nfe}ICMS50")
                                             Select xml_linq
                                End If

                                If oItens.Elements.Count <= 0 Then
                                    oItens = From xml_linq In oICMS.Descendants("{http://www.portalfiscal.inf.br/nfe}ICMS51")
                                             Select xml_linq
                                End If

                                If oItens.Elements.Count <= 0 Then
                                    oItens = From xml_linq In oICMS.Descendants("{http://www.portalfiscal.inf.br/nfe}ICMS60")
                                             Select xml_linq
                                End If

                                If oItens.Elements.Count <= 0 Then
                                    oItens = From xml_linq In oICMS.Descendants("{http://www.portalfiscal.inf.br/nfe}ICMS70")
                                             Select xml_linq
                                End If

                                If oItens.Elements.Count <= 0 Then
                                    oItens = From xml_linq In oICMS.Descendants("{http://www.portalfiscal.inf.br/nfe}ICMS90")
                                             Select xml_linq
                                End If

                                ' The SN subgroups are tried only after every numbered ICMS
                                ' subgroup has produced no child elements.
                                If oItens.Elements.Count <= 0 Then
                                    oItens = From xml_linq In oICMS.Descendants("{http://www.portalfiscal.inf.br/nfe}ICMSSN101")
                                             Select xml_linq
                                End If

                                If oItens.Elements.Count <= 0 Then
                                    oItens = From xml_linq In oICMS.Descendants("{http://www.portalfiscal.inf.br/nfe}ICMSSN102")
                                             Select xml_linq
                                End If

                                If oItens.Elements.Count <= 0 Then
                                    oItens = From xml_linq In oICMS.Descendants("{http://www.portalfiscal.inf.br/nfe}ICMSSN201")
                                             Select xml_linq
                                End If

                                If oItens.Elements.Count <= 0 Then
                                    oItens = From xml_linq In oICMS.Descendants("{http://www.portalfiscal.inf.br/nfe}ICMSSN202")
                                             Select xml_linq
                                End If

                                If oItens.Elements.Count <= 0 Then
                                    oItens = From xml_linq In oICMS.Descendants("{http://www.portalfiscal.inf.br/nfe}ICMSSN500")
                                             Select xml_linq
                                End If

                                If oItens.Elements.Count <= 0 Then
                                    oItens = From xml_linq In oICMS.Descendants("{http://www.portalfiscal.inf.br/nfe}ICMSSN900")
                                             Select xml_linq
                                End If

                                ' ICMSPart is the last alternative. If it is empty too, oItens
                                ' stays as this empty query, and every ICMS field read below
                                ' yields Nothing.
                                If oItens.Elements.Count <= 0 Then
                                    oItens = From xml_linq In oICMS.Descendants("{http://www.portalfiscal.inf.br/nfe}ICMSPart")
                                             Select xml_linq
                                End If

                                ' Repeats the enclosing condition, so the reads below run whenever
                                ' the ICMS block was looked up.
                                If oICMS IsNot Nothing Then
                                    ' Every field is read from the chosen subgroup, at any depth
                                    ' inside it, taking the first match or Nothing.
                                    xICMS_Dados.orig = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}orig").FirstOrDefault
                                    xICMS_Dados.CST = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}CST").FirstOrDefault
                                    xICMS_Dados.modBC = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}modBC").FirstOrDefault
                                    xICMS_Dados.vBC = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}vBC").FirstOrDefault
                                    xICMS_Dados.pICMS = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}pICMS").FirstOrDefault
                                    xICMS_Dados.vICMS = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}vICMS").FirstOrDefault
                                    xICMS_Dados.modBCST = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}modBCST").FirstOrDefault
                                    xICMS_Dados.pMVAST = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}pMVAST").FirstOrDefault
                                    xICMS_Dados.pRedBCST = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}pRedBCST").FirstOrDefault
                                    xICMS_Dados.vBCST = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}vBCST").FirstOrDefault
                                    xICMS_Dados.pICMSST = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}pICMSST").FirstOrDefault
                                    xICMS_Dados.vICMSST = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}vICMSST").FirstOrDefault

                                    ' These fields are assigned together with the CST-based ones
                                    ' above. For a subgroup that carries CST, they come back
                                    ' Nothing, and the reverse is true for a subgroup that carries
                                    ' CSOSN. Callers must therefore check which of the two sets is
                                    ' filled.
                                    xICMS_Dados.CSOSN = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}CSOSN").FirstOrDefault
                                    xICMS_Dados.pCredSN = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}pCredSN").FirstOrDefault
                                    xICMS_Dados.vCredICMSSN = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}vCredICMSSN").FirstOrDefault
                                End If
                            End If

                            ' Matches only elements named exactly PIS. Its subgroups are chosen
                            ' next with the same first-with-children rule used for ICMS.
                            Dim oPIS = From xml_linq In oImposto.Descendants("{http://www.portalfiscal.inf.br/nfe}PIS")
                                       Select xml_linq

                            If oPIS IsNot Nothing Then
                                Dim oItens As IEnumerable(Of XElement)
                                ' Four alternatives are tried in this order: PISAliq, PISQtde,
                                ' PISNT, PISOutr. If an item has PISNT, for example, the first two
                                ' give a count of 0, and PISNT is kept.
                                oItens = From xml_linq In oPIS.Descendants("{http://www.portalfiscal.inf.br/nfe}PISAliq")
                                         Select xml_linq

                                If oItens.Elements.Count <= 0 Then
                                    oItens = From xml_linq In oPIS.Descendants("{http://www.portalfiscal.inf.br/nfe}PISQtde")
                                             Select xml_linq
                                End If

                                If oItens.Elements.Count <= 0 Then
                                    oItens = From xml_linq In oPIS.Descendants("{http://www.portalfiscal.inf.br/nfe}PISNT")
                                             Select xml_linq
                                End If

                                If oItens.Elements.Count <= 0 Then
                                    oItens = From xml_linq In oPIS.Descendants("{http://www.portalfiscal.inf.br/nfe}PISOutr")
                                             Select xml_linq
                                End If

                                ' oItens always holds a query at this point, so the reads always
                                ' run. When no subgroup matched, they read from an empty sequence
                                ' and every PIS field is Nothing.
                                If oItens IsNot Nothing Then
                                    ' Fields that exist in only some subgroups, such as qBCProd
                                    ' versus vBC, are all assigned. Those absent from the chosen
                                    ' subgroup come back Nothing.
                                    xPIS_Dados.CST = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}CST").FirstOrDefault
                                    xPIS_Dados.pPIS = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}pPIS").FirstOrDefault
                                    xPIS_Dados.qBCProd = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}qBCProd").FirstOrDefault
                                    xPIS_Dados.vAliqProd = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}vAliqProd").FirstOrDefault
                                    xPIS_Dados.vBC = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}vBC").FirstOrDefault
                                    xPIS_Dados.vPIS = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}vPIS").FirstOrDefault
                                End If
                            End If

                            ' COFINS follows the same pattern as PIS, with its own subgroup and
                            ' field names.
                            Dim oCOFINS = From xml_linq In oImposto.Descendants("{http://www.portalfiscal.inf.br/nfe}COFINS")
                                          Select xml_linq

                            If oCOFINS IsNot Nothing Then
                                Dim oItens As IEnumerable(Of XElement)
                                ' Tried in the order COFINSAliq, COFINSQtde, COFINSNT, COFINSOutr.
                                ' The first with child elements is kept.
                                oItens = From xml_linq In oCOFINS.Descendants("{http://www.portalfiscal.inf.br/nfe}COFINSAliq")
                                         Select xml_linq

                                If oItens.Elements.Count <= 0 Then
                                    oItens = From xml_linq In oCOFINS.Descendants("{http://www.portalfiscal.inf.br/nfe}COFINSQtde")
                                             Select xml_linq
                                End If

                                If oItens.Elements.Count <= 0 Then
                                    oItens = From xml_linq In oCOFINS.Descendants("{http://www.portalfiscal.inf.br/nfe}COFINSNT")
                                             Select xml_linq
                                End If

                                If oItens.Elements.Count <= 0 Then
                                    oItens = From xml_linq In oCOFINS.Descendants("{http://www.portalfiscal.inf.br/nfe}COFINSOutr")
                                             Select xml_linq
                                End If

                                ' As with PIS, this always runs, and with no matching subgroup
                                ' every COFINS field is Nothing.
                                If oItens IsNot Nothing Then
                                    xCOFINS_Dados.CST = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}CST").FirstOrDefault
                                    xCOFINS_Dados.pCOFINS = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}pCOFINS").FirstOrDefault
                                    xCOFINS_Dados.qBCProd = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}qBCProd").FirstOrDefault
                                    xCOFINS_Dados.vAliqProd = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}vAliqProd").FirstOrDefault
                                    xCOFINS_Dados.vBC = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}vBC").FirstOrDefault
                                    xCOFINS_Dados.vCOFINS = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}vCOFINS").FirstOrDefault
                                End If
                            End If

                            ' IPI has two alternatives here: IPITrib, then IPINT.
                            Dim oIPI = From xml_linq In oImposto.Descendants("{http://www.portalfiscal.inf.br/nfe}IPI")
                                       Select xml_linq

                            If oIPI IsNot Nothing Then
                                Dim oItens As IEnumerable(Of XElement)
                                oItens = From xml_linq In oIPI.Descendants("{http://www.portalfiscal.inf.br/nfe}IPITrib")
                                         Select xml_linq

                                ' If IPITrib has no child elements, IPINT is used. If neither is
                                ' present, the reads below yield Nothing.
                                If oItens.Elements.Count <= 0 Then
                                    oItens = From xml_linq In oIPI.Descendants("{http://www.portalfiscal.inf.br/nfe}IPINT")
                                             Select xml_linq
                                End If

                                If oItens IsNot Nothing Then
                                    xIPI_Dados.CST = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}CST").FirstOrDefault
                                    xIPI_Dados.pIPI = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}pIPI").FirstOrDefault
                                    xIPI_Dados.qUnid = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}qUnid").FirstOrDefault
                                    xIPI_Dados.vBC = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}vBC").FirstOrDefault
                                    xIPI_Dados.vIPI = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}vIPI").FirstOrDefault
                                    xIPI_Dados.vUnid = oItens.Descendants("{http://www.portalfiscal.inf.br/nfe}vUnid").FirstOrDefault
                                    ' cEnq is read from the IPI group itself, not from the chosen
                                    ' subgroup, so it is found wherever it sits under IPI,
                                    ' including outside IPITrib and IPINT.
                                    xIPI_Dados.cEnq = oIPI.Descendants("{http://www.portalfiscal.inf.br/nfe}cEnq").FirstOrDefault
                                End If
                            End If

                            ' The II values are read directly from the group, with no subgroup
                            ' selection. An absent II block leaves all four fields Nothing.
                            Dim oII = From xml_linq In oImposto.Descendants("{http://www.portalfiscal.inf.br/nfe}II")
                                      Select xml_linq

                            If oII IsNot Nothing Then
                                xII.vBC = oII.Descendants("{http://www.portalfiscal.inf.br/nfe}vBC").FirstOrDefault
                                xII.vDespAdu = oII.Descendants("{http://www.portalfiscal.inf.br/nfe}vDespAdu").FirstOrDefault
                                xII.vII = oII.Descendants("{http://www.portalfiscal.inf.br/nfe}vII").FirstOrDefault
                                xII.vIOF = oII.Descendants("{http://www.portalfiscal.inf.br/nfe}vIOF").FirstOrDefault
                            End If

                            ' ISSQN is read the same way as II, with each field taken as the first
                            ' match under the group, or Nothing.
                            Dim oISSQN = From xml_linq In oImposto.Descendants("{http://www.portalfiscal.inf.br/nfe}ISSQN")
                                         Select xml_linq

                            If oISSQN IsNot Nothing Then
                                xISSQN.cListServ = oISSQN.Descendants("{http://www.portalfiscal.inf.br/nfe}cListServ").FirstOrDefault
                                xISSQN.cMunFG = oISSQN.Descendants("{http://www.portalfiscal.inf.br/nfe}cMunFG").FirstOrDefault
                                xISSQN.cSitTrib = oISSQN.Descendants("{http://www.portalfiscal.inf.br/nfe}cSitTrib").FirstOrDefault
                                xISSQN.vAliq = oISSQN.Descendants("{http://www.portalfiscal.inf.br/nfe}vAliq").FirstOrDefault
                                xISSQN.vBC = oISSQN.Descendants("{http://www.portalfiscal.inf.br/nfe}vBC").FirstOrDefault
                                xISSQN.vISSQN = oISSQN.Descendants("{http://www.portalfiscal.inf.br/nfe}vISSQN").FirstOrDefault
                            End If
                        End If

                        ' Each tax wrapper is rebuilt around its filled data object, replacing the
                        ' empty instance made at the top of the loop. This happens after the
                        ' imposto block regardless of what was found, so every det carries these
                        ' four objects.
                        xICMS = New ICMS(xICMS_Dados)
                        xIPI = New IPI(xIPI_Dados)
                        xPIS = New PIS(xPIS_Dados)
                        xCOFINS = New COFINS(xCOFINS_Dados)

                        ' The rebuilt ICMS, IPI, PIS and COFINS objects are attached to the item's
                        ' imposto, next to vTotTrib, which was set on it earlier.
                        xImposto.ICMS = xICMS
                        xImposto.IPI = xIPI
                        xImposto.PIS = xPIS
                        xImposto.COFINS = xCOFINS

                        ' The item number comes from the loop position, not from the XML. The
                        ' first det becomes "1" and the third becomes "3", so numbering always
                        ' starts at 1 with no gaps, whatever numbers the document carries.
                        xDet.nItem = CStr(i + 1)
                        xDet.prod = xProduto
                        xDet.imposto = xImposto

                        ' Items are appended in the same order as the det elements in the
                        ' document.
                        oProdutos.Add(xDet)
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any exception, whether from the XML lookups or from a conversion on assignment, is
            ' wrapped with the original message, a new line, "Natureza do Evento: " and the name
            ' of this method. The original is kept as the inner exception, and items parsed before
            ' the failure are not returned.
            Throw New Excessao(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, ex)
        End Try

        ' Reached only when no exception occurred. It returns the list, which is empty when the
        ' document had no det elements in the NFe namespace.
        Return oProdutos
    End Function

End Class

' Checks imported fiscal coupon XML files before import by confirming that each product listed in
' them exists in TBL_MATERIAIS. NFC-e files are read with LINQ to XML in the portal fiscal
' namespace, and SAT CF-e files are read by walking an XmlDocument by element name. Products are
' matched by barcode first and then by description. Each missing product adds a message to the
' TreeView, and a rejected file is passed to Copia_Arquivo_Invalido. Load or parse errors go to
' Trata_Erros and return False.
Imports System.Runtime.InteropServices.Marshal
Imports System.Security.Cryptography.X509Certificates
Imports System.Xml
Imports nMivorio.TabOrder
Imports nMivorio.Tools
Imports nMivorio.Utils
Imports System.Xml.Serialization
Imports nMivorio_NFe.NfeLeiaute400
Imports Mivorio.Empresarial.BD
Imports nMivorio_NFe
Imports nMivorio_NFe.NFeConfiguracao
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.IntegracaoTributario.NotaFiscal
Imports FirebirdSql.Data.FirebirdClient
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Entities
Imports nMivorio.SATCFe.CFe

Partial Public Class frm_Importar_NFCeSAT
    Inherits System.Windows.Forms.Form

#Region "Arquivo NFCe / SAT "

    Private Function ArquivoNFCeValido(ByVal arquivo As String) As Boolean
        ' When "Sim" is selected, the file is accepted without being loaded, so no lookups,
        ' TreeView messages or copies happen.
        If cmb_CadastraProduto.SelectedItem = "Sim" Then Return True
        ' The result starts True and only the lookup loop clears it, so every missing product in
        ' the file is reported rather than just the first.
        ArquivoNFCeValido = True

        Try
            Dim currentXDoc As XDocument

            currentXDoc = XDocument.Load(arquivo)

            Dim xNamespace = System.Xml.Linq.XNamespace.Get("http://www.portalfiscal.inf.br/nfe")

            ' DADOS PRODUTO '
            Dim listaProduto As List(Of prod) = New List(Of prod)

            ' Descendants matches det elements at any depth, but only in the NFe namespace; a file
            ' without that namespace yields no items and is accepted.
            Dim detNode = (From xml_linq In currentXDoc.Descendants(xNamespace + "det")
                           Select xml_linq)

            ' A query result is never Nothing; an empty one just runs the loop zero times.
            ' detNode(i) picks the i-th det, so i runs from 0 to Count minus one.
            If detNode IsNot Nothing Then
                For i = 0 To detNode.Count() - 1
                    Dim produtos = New prod
                    Dim itemServCollection = (From namespace_node In detNode(i).Descendants(xNamespace + "prod")
                                              Select namespace_node)
                    If itemServCollection IsNot Nothing Then

                        ' Only the first matching element inside this item's prod is used for each
                        ' field.
                        produtos.cEAN = itemServCollection.Descendants(xNamespace + "cEAN").FirstOrDefault
                        produtos.xProd = itemServCollection.Descendants(xNamespace + "xProd").FirstOrDefault
                        produtos.vDesc = itemServCollection.Descendants(xNamespace + "vDesc").FirstOrDefault
                        listaProduto.Add(produtos)
                    End If
                Next
            End If

            Dim CodigoProduto As String = String.Empty

            ' A product passes when Busca_Campo_Tabela returns a numeric code. With a barcode,
            ' CD_CODBARRA is tried and DS_MATERIAL is the fallback; without one, only DS_MATERIAL
            ' is tried. For example, an unknown barcode whose description matches an existing
            ' material still passes.
            For Each Produto As prod In listaProduto
                If Produto.cEAN <> "" Then
                    ' Single quotes are doubled so values such as O'Brien become O''Brien inside
                    ' the SQL literal.
                    If Not IsNumeric(Funcoes.Busca_Campo_Tabela(Me.Name, "CD_MATERIAL", "TBL_MATERIAIS", "CD_CODBARRA = '" & Replace(Produto.cEAN, "'", "''") & "'", "")) Then
                        If Not IsNumeric(Funcoes.Busca_Campo_Tabela(Me.Name, "CD_MATERIAL", "TBL_MATERIAIS", "DS_MATERIAL = '" & Replace(Produto.xProd, "'", "''") & "'", "")) Then
                            ' In this branch cEAN is non-empty, so the IIf always shows the
                            ' barcode; in the ElseIf branch it always shows the placeholder.
                            TreeView.Nodes.Add("O Produto " & Produto.xProd & " Cód. Barras " & IIf(Produto.cEAN <> "", Produto.cEAN, "<não encontrado>") & ", não foi encontrado no cadastro de materiais, o cupom não será importado.")
                            ArquivoNFCeValido = False
                        End If
                    End If
                ElseIf Not IsNumeric(Funcoes.Busca_Campo_Tabela(Me.Name, "CD_MATERIAL", "TBL_MATERIAIS", "DS_MATERIAL = '" & Replace(Produto.xProd, "'", "''") & "'", "")) Then
                    TreeView.Nodes.Add("O Produto " & Produto.xProd & " Cód. Barras " & IIf(Produto.cEAN <> "", Produto.cEAN, "<não encontrado>") & ", não foi encontrado no cadastro de materiais, o cupom não será importado.")
                    ArquivoNFCeValido = False
                End If
            Next

            ' The blank node after the messages separates this file's entries from those of the
            ' next file.
            If Not ArquivoNFCeValido Then
                Copia_Arquivo_Invalido(arquivo)
                TreeView.Nodes.Add("")
            End If

        Catch ex As Exception
            ' On a load or parse error the function returns False. The file is not set aside in
            ' that case.
            ArquivoNFCeValido = False
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name)
        End Try

    End Function

    ''' <summary>
    ''' Applies the same acceptance rule and lookups as ArquivoNFCeValido to SAT CF-e files, but
    ''' locates products by element names without a namespace.
    ''' </summary>
    Private Function ArquivoCFeValido(ByVal arquivo As String) As Boolean

        If cmb_CadastraProduto.SelectedItem = "Sim" Then Return True
        ArquivoCFeValido = True

        Try
            Dim xmlNFCe As XmlDocument

            xmlNFCe = New XmlDocument

            xmlNFCe.Load(arquivo)

            Dim ItemNode As XmlElement
            Dim ItemNode1 As XmlElement
            Dim ItemNode2 As XmlElement

            ' Only the root's direct children are scanned, so products are found only under the
            ' path infCFe, det, prod, each level matched by Name.
            Dim xmlItem As XmlNodeList = xmlNFCe.DocumentElement.ChildNodes

            ' DADOS PRODUTO '
            Dim listaProduto As List(Of CFeInfCFeDetProd) = New List(Of CFeInfCFeDetProd)

            If Len(xmlNFCe.OuterXml) > 0 Then
                ' Each child is cast to XmlElement, so a comment or text node at these levels
                ' raises an exception and the Catch returns False.
                For Each ItemNode In xmlItem
                    If ItemNode.Name() = "infCFe" Then
                        For Each ItemNode1 In ItemNode
                            If ItemNode1.Name() = "det" Then
                                For Each ItemNode2 In ItemNode1
                                    If ItemNode2.Name() = "prod" Then
                                        Dim ItenServ = New CFeInfCFeDetProd

                                        ' Only cEAN and xProd are read, from InnerText; a prod
                                        ' without one of them leaves that property as it was after
                                        ' construction.
                                        For Each aItem In ItemNode2
                                            If aItem.Name = "cEAN" Then
                                                ItenServ.cEAN = aItem.InnerText
                                            End If
                                            If aItem.Name = "xProd" Then
                                                ItenServ.xProd = aItem.InnerText
                                            End If
                                        Next

                                        listaProduto.Add(ItenServ)
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End If

            Dim CodigoProduto As String = String.Empty

            ' Same lookup order as the NFC-e check: barcode first, description as the fallback,
            ' and description only when there is no barcode.
            For Each Produto As CFeInfCFeDetProd In listaProduto
                If Produto.cEAN <> "" Then
                    If Not IsNumeric(Funcoes.Busca_Campo_Tabela(Me.Name, "CD_MATERIAL", "TBL_MATERIAIS", "CD_CODBARRA = '" & Replace(Produto.cEAN, "'", "''") & "'", "")) Then
                        If Not IsNumeric(Funcoes.Busca_Campo_Tabela(Me.Name, "CD_MATERIAL", "TBL_MATERIAIS", "DS_MATERIAL = '" & Replace(Produto.xProd, "'", "''") & "'", "")) Then
                            TreeView.Nodes.Add("O Produto " & Produto.xProd & " Cód. Barras " & IIf(Produto.cEAN <> "", Produto.cEAN, "<não encontrado>") & ", não foi encontrado no cadastro de materiais, o cupom não será importado.")
                            ArquivoCFeValido = False
                        End If
                    End If
                ElseIf Not IsNumeric(Funcoes.Busca_Campo_Tabela(Me.Name, "CD_MATERIAL", "TBL_MATERIAIS", "DS_MATERIAL = '" & Replace(Produto.xProd, "'", "''") & "'", "")) Then
                    TreeView.Nodes.Add("O Produto " & Produto.xProd & " Cód. Barras " & IIf(Produto.cEAN <> "", Produto.cEAN, "<não encontrado>") & ", não foi encontrado no cadastro de materiais, o cupom não será importado.")
                    ArquivoCFeValido = False
                End If
            Next

            If Not ArquivoCFeValido Then
                Copia_Arquivo_Invalido(arquivo)
                TreeView.Nodes.Add("")
            End If

        Catch ex As Exception
            ' On a load or parse error the function returns False. The file is not set aside in
            ' that case.
            ArquivoCFeValido = False
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name)
        End Try

    End Function



#End Region

End Class

' Builds an issuer record from the NFe-namespace XML of an imported fiscal document, for use by
' the rest of the import form. Get_Emitente finds the first emit element, copies the text of its
' child elements into an emit object, and nests an enderEmit object built the same way from the
' address block.
Imports Microsoft.VisualBasic
Imports System
Imports System.Math
Imports System.Xml.Linq
Imports System.Reflection

Imports ADODB

Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Imports FirebirdSql.Data.FirebirdClient

Imports nMivorio.TabOrder

Imports nMivorio.Utils
Imports nMivorio.Utils.Extensoes.Exception
Imports nMivorio.Utils.Extensoes.FirebirdClient
Imports nMivorio.Utils.Extensoes.String
Imports nMivorio.Importador

Imports nMivorio_NFe
Imports nMivorio_NFe.Protocolo
Imports nMivorio.SATCFe

Imports nMivorio.Tools

Imports Mivorio
Imports Mivorio.Constantes
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Persistencia
Imports Mivorio.Empresarial.Persistencia.Entity_Framework.Repositorios
Imports Mivorio.Extensoes
Imports Mivorio.IntegracaoContabil
Imports Mivorio.Utilitarios


Partial Public Class frm_Importar_NFCeSAT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The result is never Nothing: a fresh emit is always returned, left with default fields when
    ''' the document has no emit element.
    ''' </summary>
    Private Function Get_Emitente(Arquivo_XML As XDocument) As emit

        Dim objEmitente As New emit

        Try

            ' Descendants searches at any depth for the fully qualified NFe name, so an element
            ' without that namespace is not matched; FirstOrDefault keeps only the first issuer
            ' found.
            Dim XMLEmitente = (From xml_linq In Arquivo_XML.Descendants("{http://www.portalfiscal.inf.br/nfe}emit")).FirstOrDefault
            If XMLEmitente IsNot Nothing Then
                ' CStr on an XElement uses its string conversion, which gives the element's text
                ' value, or Nothing when FirstOrDefault found no element; a missing xFant, for
                ' example, leaves xFant as Nothing rather than raising.
                objEmitente.CNPJ = CStr(XMLEmitente.Descendants("{http://www.portalfiscal.inf.br/nfe}CNPJ").FirstOrDefault)
                objEmitente.xNome = CStr(XMLEmitente.Descendants("{http://www.portalfiscal.inf.br/nfe}xNome").FirstOrDefault)
                objEmitente.xFant = CStr(XMLEmitente.Descendants("{http://www.portalfiscal.inf.br/nfe}xFant").FirstOrDefault)
                objEmitente.IEST = CStr(XMLEmitente.Descendants("{http://www.portalfiscal.inf.br/nfe}IEST").FirstOrDefault)
                objEmitente.IE = CStr(XMLEmitente.Descendants("{http://www.portalfiscal.inf.br/nfe}IE").FirstOrDefault)
                objEmitente.IM = CStr(XMLEmitente.Descendants("{http://www.portalfiscal.inf.br/nfe}IM").FirstOrDefault)
                objEmitente.CNAE = CStr(XMLEmitente.Descendants("{http://www.portalfiscal.inf.br/nfe}CNAE").FirstOrDefault)
                objEmitente.CRT = CStr(XMLEmitente.Descendants("{http://www.portalfiscal.inf.br/nfe}CRT").FirstOrDefault)

                ' enderEmit is searched only inside the chosen emit element, so an address block
                ' elsewhere in the document is ignored.
                Dim XMLEndereco = (From xml_linq In XMLEmitente.Descendants("{http://www.portalfiscal.inf.br/nfe}enderEmit")).FirstOrDefault
                If XMLEndereco IsNot Nothing Then

                    Dim objEnderemit As New enderEmit

                    objEnderemit.xLgr = CStr(XMLEndereco.Descendants("{http://www.portalfiscal.inf.br/nfe}xLgr").FirstOrDefault)
                    objEnderemit.nro = CStr(XMLEndereco.Descendants("{http://www.portalfiscal.inf.br/nfe}nro").FirstOrDefault)
                    objEnderemit.xCpl = CStr(XMLEndereco.Descendants("{http://www.portalfiscal.inf.br/nfe}xCpl").FirstOrDefault)
                    objEnderemit.xBairro = CStr(XMLEndereco.Descendants("{http://www.portalfiscal.inf.br/nfe}xBairro").FirstOrDefault)
                    objEnderemit.cMun = CStr(XMLEndereco.Descendants("{http://www.portalfiscal.inf.br/nfe}cMun").FirstOrDefault)
                    objEnderemit.xMun = CStr(XMLEndereco.Descendants("{http://www.portalfiscal.inf.br/nfe}xMun").FirstOrDefault)
                    objEnderemit.UF = CStr(XMLEndereco.Descendants("{http://www.portalfiscal.inf.br/nfe}UF").FirstOrDefault)
                    objEnderemit.CEP = CStr(XMLEndereco.Descendants("{http://www.portalfiscal.inf.br/nfe}CEP").FirstOrDefault)
                    objEnderemit.cPais = CStr(XMLEndereco.Descendants("{http://www.portalfiscal.inf.br/nfe}cPais").FirstOrDefault)
                    objEnderemit.xPais = CStr(XMLEndereco.Descendants("{http://www.portalfiscal.inf.br/nfe}xPais").FirstOrDefault)

                    ' Assigned only when enderEmit exists, so callers can see a Nothing address on
                    ' an issuer that was found.
                    objEmitente.enderEmit = objEnderemit

                End If

            End If

        Catch ex As Exception
            ' Any failure is rethrown as Excessao carrying the original message, the current
            ' method's name obtained through reflection, and the original exception as the inner
            ' one.
            Throw New Excessao(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, ex)
        End Try

        Return objEmitente

    End Function

End Class

Imports System.IO
Imports System.Text
Imports System.Web.Services
Imports System.Xml
Imports System.Security.Cryptography
Imports ADODB

Partial Public Class Mivorio_Tributario

    ''' <summary>
    ''' Builds inventario.xml for one material, then sends its root element to the web service.
    ''' </summary>
    Public Sub Inventario(Cod_Material As Integer, Cod_Empresa As String, Cod_Filial As String, Cod_Filial_Mivorio As String, X_Exportacao_Unica As Boolean)
        Dim xmlw As New System.Xml.XmlTextWriter(My.Application.Info.DirectoryPath & "\WsMivorio\inventario.xml", System.Text.Encoding.UTF8)
        Dim R_Retorno As String = ""

        Try
            Dim oXMLDoc As System.Xml.XmlDocument = New System.Xml.XmlDocument()
            Dim Rst_Itens_Produto As New ADODB.Recordset
            Dim Rst_Material_Movimento As New ADODB.Recordset
            Dim SQL As String
            frm_Principal.st_Status.Text = "Aguarde... Gerando."
            Call Application.DoEvents()

            xmlw.WriteStartDocument()
            xmlw.WriteStartElement("MIVORIOEMPRESARIAL")
            xmlw.WriteAttributeString("ID", "INTEGRACAO")
            xmlw.WriteAttributeString("VERSAO", "1.0")

            With Rst_Itens_Produto
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Only the current user's rows with positive stock and positive average cost are
                ' exported.
                SQL = "SELECT CD_EMPRESA, " &
                               "CD_FILIAL, " &
                               "CD_MATERIAL, " &
                               "NR_ESTOQUE_POSICAO, " &
                               "VL_CUSTO_MEDIO_POSICAO " &
                      "FROM DBO.TMP_INVENTARIO " &
                      "WHERE CD_MATERIAL = " & Cod_Material & " AND " &
                      "CD_USUARIO = " & Codigo_Usuario & " AND " &
                               "NR_ESTOQUE_POSICAO > 0 AND " &
                               "VL_CUSTO_MEDIO_POSICAO > 0"

                .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                SQL = String.Empty

                ' With no rows, the method returns before any web service call.
                If .RecordCount = 0 Then
                    MsgBox("Nenhuma Material Encontrado. Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Critical, My.Application.Info.Title)
                    .Close()
                    xmlw.Close()
                    Exit Sub
                Else
                    Loading_Inicia()
                End If

                If .RecordCount > 0 Then
                    frm_Principal.st_Status.Text = "Aguarde... Gerando."
                    Call Application.DoEvents()

                    While Not .EOF
                        xmlw.WriteStartElement("INVENTARIO")

                        xmlw.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                        xmlw.WriteElementString("CODIGOFILIAL", Cod_Filial_Mivorio)
                        xmlw.WriteElementString("CODIGOPRODUTO", .Fields("CD_MATERIAL").Value)
                        ' Format follows the current culture, so a comma decimal separator is
                        ' replaced with a dot. For example, 12.5 formatted as "12,50000" is sent
                        ' as "12.50000".
                        xmlw.WriteElementString("ESTOQUEDISPONIVEL", Replace(Format(CDbl(.Fields("NR_ESTOQUE_POSICAO").Value), "0.00000"), ",", "."))
                        xmlw.WriteElementString("VALORUNITARIO", Replace(Format(CDbl(.Fields("VL_CUSTO_MEDIO_POSICAO").Value), "0.00000"), ",", "."))

                        xmlw.WriteEndElement()
                        Application.DoEvents()
                        .MoveNext()
                    End While
                End If
                .Close()
            End With

            xmlw.WriteEndElement()
            ' Closing the writer flushes the file and releases it before it is read back.
            xmlw.Close()

            Dim resultadoXML As String = ""
            Dim objReader As StreamReader

            objReader = File.OpenText(My.Application.Info.DirectoryPath & "\WsMivorio\inventario.xml")

            resultadoXML = objReader.ReadToEnd

            objReader.Close()

            'CARREGA O XML
            oXMLDoc.LoadXml(resultadoXML)

            Dim oXMLNode As XmlNode = CType(oXMLDoc.DocumentElement, XmlNode)

            Dim vs As New nMivorioTributario.ValidationSoapHeader
            vs.DevToken = CodTkWs

            Dim objws As New nMivorioTributario.Integracao_Mivorio_Tributario

            objws.ValidationSoapHeaderValue = vs
            objws.Url = Ds_Endereco_WebService

            frm_Principal.st_Status.Text = "Aguarde... Web Service."
            Call Application.DoEvents()
            R_Retorno = objws.Lancamento_Inventario(oXMLNode)

            ' The upload counts as accepted only when the reply starts with "OK". Any other reply
            ' goes to the error handler along with the full response text.
            If Mid(R_Retorno, 1, 2) = "OK" Then
                ' The confirmation box appears only for a single export, so batch runs are not
                ' interrupted.
                If X_Exportacao_Unica Then
                    ' Appends up to 20 characters of the reply, starting at position 20.
                    MsgBox("Dados do WebService Validados com Sucesso." & Mid(R_Retorno, 20, 20), vbInformation, My.Application.Info.Title)
                End If
            Else
                Call Procedures.Trata_Erros("Falha no WebService de Pessoa Conta Ctb.!" & vbNewLine & R_Retorno, "", Nothing)
            End If

            frm_Principal.st_Status.Text = "Pronto."
            Call Application.DoEvents()
            Call Procedures.Loading_Fim()
        Catch Ex As Exception
            Try
                ' The writer is closed so the file is not left open. Failures while closing are
                ' ignored so the original error is the one reported.
                xmlw.Close()
                xmlw = Nothing
            Catch Exx As Exception

            End Try
            Call Procedures.Trata_Erros(Ex.Message &
                                        vbCrLf &
                                        "Natureza do Evento: " &
                                        System.Reflection.MethodBase.GetCurrentMethod().Name &
                                        vbCrLf & "Retorno WebService: " & R_Retorno, "", Nothing)
        End Try
    End Sub


End Class

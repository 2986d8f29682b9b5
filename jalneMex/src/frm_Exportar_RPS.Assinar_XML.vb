' Signs NFS-e RPS XML files with an X.509 certificate from the current user's personal store, and
' holds a few helpers for the export form. Busca_Nome_X509 lets the user pick a certificate, warns
' about its expiry and returns its subject name. The two signing methods resolve a certificate
' name through Busca_X509 and check that a certificate with that subject is in the store, then
' sign with its private key and rewrite the file. Assinar_XML puts one enveloped signature on the
' document root, while Assinar_Elementos_XML signs each matching element separately. The tags and
' Id attribute they reference depend on the shared values Ds_Software_NFSE and Cod_Rais_Municipio,
' so those must be set before signing.
Imports System.Security.Cryptography.Xml
Imports System.Data.OleDb
Imports System.IO
Imports System
Imports System.Xml
Imports System.Text
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports Mivorio.Empresarial

Partial Public Class frm_Exportar_RPS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows a selection dialog over the user's personal certificates and returns the chosen
    ''' certificate's subject name, an empty string if the dialog is cancelled, or the exception
    ''' message if anything throws. The status text is set before the dialog and reset to "Pronto."
    ''' after it, with DoEvents so the label repaints while the UI thread is blocked.
    ''' </summary>
    Public Function Busca_Nome_X509() As String

        Dim objCertificado As New X509Certificate2

        Try

            st_Status.Text = "Aguarde... Buscando Certificado Digital."
            Application.DoEvents()
            Call Loading_Fim()

            ' Instancia a classe X509Store indicando que desejamos
            'usar o repositório pessoal do usuário
            Dim objStore As New X509Store("MY", StoreLocation.CurrentUser)

            'Abre o armazenamento apenas para leitura
            objStore.Open(OpenFlags.OpenExistingOnly)

            ' Instancia a classe X509Certificate2Collection com
            'os certificado encontrados
            Dim objCertCollection As New X509Certificate2Collection

            ' The collection is copied out before Close, so the later Find calls work on
            ' certificates already read from the store.
            objCertCollection = objStore.Certificates
            objStore.Close()

            ' Filtra os certificados validos e os coloca em
            'objCertValidCollection
            Dim objCertValidCollection As New X509Certificate2Collection

            objCertValidCollection = objCertCollection.Find(X509FindType.FindByTimeValid, Date.Now, False)

            'Pega  o certificado
            Dim ObjCertTo As New X509Certificate2Collection

            ' The dialog lists the certificates from the store whose key usage includes
            ' DigitalSignature. SingleSelection means the result holds either zero or one
            ' certificate.
            ObjCertTo = X509Certificate2UI.SelectFromCollection(objCertCollection.Find(X509FindType.FindByKeyUsage, X509KeyUsageFlags.DigitalSignature, False), "Certificado(s) Digital(is) disponível(is)", "Selecione o Certificado Digital para uso no aplicativo", X509SelectionFlag.SingleSelection)
            st_Status.Text = "Pronto."
            Application.DoEvents()
            ' Zero items means the user cancelled or there was nothing to choose.
            If ObjCertTo.Count = 0 Then
                objCertificado.Reset()
                Return ""
            Else
                objCertificado = ObjCertTo(0)
                ' Today's date comes from Busca_DataHora_Servidor rather than the local clock.
                ' Both dates are formatted as dd/MM/yyyy strings and then parsed back with CDate,
                ' so only whole days count.
                Dim Ds_Data_Hoje As String = Format(Busca_DataHora_Servidor(1), "dd/MM/yyyy")
                Dim Ds_Data_Validade_Certificado As String = Format(objCertificado.NotAfter.Day, "00") & "/" & Format(objCertificado.NotAfter.Month, "00") & "/" & Format(objCertificado.NotAfter.Year, "0000")

                ' Day difference from today to NotAfter: zero or less is expired, 1 to 29 is a
                ' "less than 30 days" warning, exactly 30 is a "30 days" warning, and anything
                ' above 30 shows no message. For example, today 10/03/2024 and NotAfter 25/03/2024
                ' give 15, which takes the second branch.
                If DateDiff(DateInterval.Day, CDate(Ds_Data_Hoje), CDate(Ds_Data_Validade_Certificado)) <= 0 Then
                    'Validade do certificado expirada.
                    MsgBox("O Certificado Digital Atual Encontra-se Vencido!" & vbNewLine & _
                           "A Licença do Certificado Digital deve ser Renovada com o Agente Autorizado." & vbNewLine & _
                           "Data Validade do Certificado: " & (Ds_Data_Validade_Certificado & vbNewLine & _
                           "Data Atual: " & Ds_Data_Hoje), MsgBoxStyle.Exclamation, My.Application.Info.Title)
                ElseIf DateDiff(DateInterval.Day, CDate(Ds_Data_Hoje), CDate(Ds_Data_Validade_Certificado)) < 30 Then
                    'Certificado a Vencer
                    MsgBox("A Validade do Certificado Digital Expira em Menos de 30 Dias!" & vbNewLine & _
                           "Renove a Licença do Certificado Digital com o Agente Autorizado." & vbNewLine & _
                           "Data Validade do Certificado: " & (Ds_Data_Validade_Certificado & vbNewLine & _
                           "Data Atual: " & Ds_Data_Hoje), MsgBoxStyle.Exclamation, My.Application.Info.Title)
                ElseIf DateDiff(DateInterval.Day, CDate(Ds_Data_Hoje), CDate(Ds_Data_Validade_Certificado)) = 30 Then
                    MsgBox("A Validade do Certificado Digital Expira em 30 Dias!" & vbNewLine & _
                           "Renove a Licença do Certificado Digital com o Agente Autorizado." & vbNewLine & _
                           "Data Validade do Certificado: " & (Ds_Data_Validade_Certificado & vbNewLine & _
                           "Data Atual: " & Ds_Data_Hoje), MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If
                ' The subject name is returned in every branch, including the expired one; the
                ' messages only warn.
                Return objCertificado.SubjectName.Name
            End If


        Catch ex As Exception

            Return ex.Message

        End Try

    End Function
    ''' <summary>
    ''' Signs a whole RPS batch file with one enveloped signature appended to the root element,
    ''' overwrites Ds_Arquivo with the result and returns the signed XML. Any failure returns an
    ''' empty string, either after a message box or after reporting through Trata_Erros.
    ''' </summary>
    Public Function Assinar_XML(ByVal Nr_Documento As String, _
                                ByVal Ds_Arquivo As String, _
                                ByVal Ds_Nome_Certificado As String, _
                                ByVal Diretorio As String, _
                                ByVal AttributeName As String, _
                                ByVal Cd_Referencia As Integer,
                                Nr_CNPJ As String) As String

        Try

            Dim objCertificado As New X509Certificate2
            Dim VersaoDocumento As String = ""
            Dim objFileStreamReadXML As StreamReader
            Dim Ds_Conteudo_XML As String = ""
            Dim ElementName As String = ""

            If Not File.Exists(Ds_Arquivo) Then

                MsgBox("Arquivo XML de Envio a ser Assinado " & _
                        "[rps_" & Nr_Documento & "_.xml não existe.]", _
                        MsgBoxStyle.Critical, My.Application.Info.Title)
                Return ""

            End If

            'Carrega arquivo XML 
            objFileStreamReadXML = File.OpenText(Ds_Arquivo)

            ' The whole file is read into memory and the reader is closed before anything else
            ' happens, so the same path can be recreated below.
            Ds_Conteudo_XML = objFileStreamReadXML.ReadToEnd()

            objFileStreamReadXML.Close()

            ' Only the "PRÓPRIO DO MUNICÍPIO" software sets these tags, chosen by municipality
            ' code. For any other software, ElementName and VersaoDocumento stay empty.
            Select Case Ds_Software_NFSE

                Case "PRÓPRIO DO MUNICÍPIO"

                    Select Case Cod_Rais_Municipio

                        Case "4115200" 'Maringa-PR
                            ElementName = "EnviarLoteRpsSincronoEnvio"
                            VersaoDocumento = "LoteRps"

                        Case "3136702" 'Juiz de Fora-MG
                            ElementName = "EnviarLoteRpsEnvio"
                            VersaoDocumento = "LoteRps"

                        Case "4300406" '- GARIBALDI - RS
                            ElementName = "EnviarLoteRpsEnvio"
                            VersaoDocumento = "LoteRps"

                        Case Else
                            ElementName = "GerarNfseEnvio"
                            VersaoDocumento = "Rps"

                    End Select

            End Select

            ' For "PRÓPRIO DO MUNICÍPIO" the AttributeName argument is overwritten; the letter
            ' case ("Id" or "id") must match the attribute in the XML exactly. For other software,
            ' the caller's value is kept.
            Select Case Ds_Software_NFSE

                Case "PRÓPRIO DO MUNICÍPIO"

                    Select Case Cod_Rais_Municipio

                        Case "4115200" '- Maringá-Pr
                            AttributeName = "Id"

                        Case "3136702" '- Juiz de Fora
                            AttributeName = "Id"

                        Case "4300406" '- GARIBALDI - RS
                            AttributeName = "id"

                        Case Else
                            AttributeName = "id"

                    End Select

                Case Else


            End Select


            ' The subject from Busca_X509's result is used to look the certificate up again in the
            ' current user's store. If no certificate has that exact distinguished name, nothing
            ' is signed.
            objCertificado = Busca_X509(Ds_Nome_Certificado)

            Dim issuer As String = ""

            If Not (IsDBNull(objCertificado)) Then


                issuer = objCertificado.Subject.ToString()

                Dim SelectedCerts As New X509Certificate2


                Dim store As New X509Store("MY", StoreLocation.CurrentUser)

                store.Open(OpenFlags.OpenExistingOnly)

                Dim scollection As X509Certificate2Collection = New X509Certificate2Collection(store.Certificates)
                store.Close()

                Dim fcollection As X509Certificate2Collection = New X509Certificate2Collection(scollection.Find(X509FindType.FindBySubjectDistinguishedName, issuer, False))

                If fcollection.Count = 0 Then
                    MsgBox("Problemas no certificado digital", MsgBoxStyle.Critical, My.Application.Info.Title)
                    Return ""
                End If

                ''''''''''''''''''''''''''''''''''''''''
                'Aqui o certificado já foi selecionado
                ''''''''''''''''''''''''''''''''''''''''

                Dim XMLDoc As New XmlDocument
                Dim Key As New RSACryptoServiceProvider
                Dim KeyInfo As New KeyInfo

                XMLDoc.LoadXml(Ds_Conteudo_XML)


                ' The signature uses the certificate's private key. KeyInfo embeds the certificate
                ' itself, so the receiver can verify the signature without a separate lookup.
                Key = objCertificado.PrivateKey

                KeyInfo.AddClause(New KeyInfoX509Data(objCertificado))

                Dim signedXml As New SignedXml(XMLDoc)

                signedXml.SigningKey = Key
                signedXml.KeyInfo = KeyInfo

                Dim XMLParentElement As XmlElement
                Dim XMLChildElement As XmlElement
                Dim XMLChildAttribute As String

                Dim uri As String = ""

                ' Each ElementName element takes the last VersaoDocumento element beneath it. If
                ' several parents match, only the last one's Id ends up in uri, and with no
                ' matches uri stays empty. If the attribute is missing, GetNamedItem yields
                ' Nothing, and the resulting exception ends in the outer Catch.
                For Each XMLParentElement In XMLDoc.GetElementsByTagName(ElementName)

                    XMLChildElement = XMLParentElement.GetElementsByTagName(VersaoDocumento)(XMLParentElement.GetElementsByTagName(VersaoDocumento).Count - 1)

                    XMLChildAttribute = XMLChildElement.Attributes.GetNamedItem(AttributeName).Value

                    uri = "#" & XMLChildAttribute

                Next

                Try

                    Dim Reference As New Reference

                    Reference.Uri = uri

                    ' The enveloped transform leaves the signature out of its own digest. It is
                    ' required because the signature is then appended inside the signed document.
                    ' C14N without comments normalises the referenced content before hashing.
                    Reference.AddTransform(New XmlDsigEnvelopedSignatureTransform())
                    Reference.AddTransform(New XmlDsigC14NTransform(False))
                    signedXml.AddReference(Reference)
                    signedXml.ComputeSignature()
                    Dim xmlDigitalSignature As XmlElement = signedXml.GetXml()

                    ' ImportNode is required because GetXml returns an element owned by a
                    ' different document.
                    XMLDoc.DocumentElement.AppendChild(XMLDoc.ImportNode(xmlDigitalSignature, True))
                Catch ex As Exception
                    Throw
                End Try

                If File.Exists(Variaveis.Ds_Nome_Arquivo) Then
                    File.Delete(Ds_Arquivo)
                End If

                'Cria, escreve e fecha
                Dim objStreamWriter As StreamWriter
                'componente "arquivo.xml"
                objStreamWriter = File.CreateText(Ds_Arquivo)
                ' CreateText truncates or creates Ds_Arquivo, so the file ends up holding only the
                ' signed XML, on one line.
                objStreamWriter.WriteLine(XMLDoc.OuterXml)
                objStreamWriter.Close()

                st_Status.Text = "Pronto."

                Return XMLDoc.OuterXml

            Else

                Return ""

            End If

        Catch ex As Exception

            ' Errors are reported with the current method's name and turned into an empty result,
            ' so callers must treat "" as failure.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
            Return ""

        End Try
    End Function

    ''' <summary>
    ''' Signs each ParentElementName element's last ElementName descendant separately and appends
    ''' each signature to that parent, so several signatures can live in one file. Cd_Referencia
    ''' picks which kind of file is read: 0 gives the send message and 1 the cancellation message.
    ''' The result is written to a path built from Diretorio, Nr_CNPJ and Nr_Documento, not to
    ''' Ds_Arquivo.
    ''' </summary>
    Public Function Assinar_Elementos_XML(ByVal Nr_Documento As String, ByVal Ds_Arquivo As String, ByVal Ds_Nome_Certificado As String, ByVal Diretorio As String, ByVal ParentElementName As String, ByVal ElementName As String, ByVal AttributeName As String, ByVal Cd_Referencia As Integer, Nr_CNPJ As String) As String
        Dim objCertificado As New X509Certificate2
        Dim Ds_Conteudo_XML As String = ""

        Try

            If Cd_Referencia = 0 Then

                If Not File.Exists(Ds_Arquivo) Then

                    MsgBox("Arquivo XML de Envio a ser Assinado " & _
                            "[rps_" & Nr_Documento & "_.xml não existe.]", _
                            MsgBoxStyle.Critical, My.Application.Info.Title)
                    Return ""

                End If

                Dim objFileStreamReadXML As StreamReader = File.OpenText(Ds_Arquivo)

                Ds_Conteudo_XML = objFileStreamReadXML.ReadToEnd()
                objFileStreamReadXML.Close()
            End If

            ' Any Cd_Referencia other than 0 or 1 leaves Ds_Conteudo_XML empty. LoadXml then
            ' throws, and the method returns "" through the Catch.
            If Cd_Referencia = 1 Then
                If Not File.Exists(Ds_Arquivo) Then

                    MsgBox("Arquivo XML de Cancelamento a ser Assinado " & _
                            "[rps_" & Nr_Documento & "_.xml não existe.]", _
                            MsgBoxStyle.Critical, My.Application.Info.Title)
                    Return ""

                End If

                Dim objFileStreamReadXML As StreamReader = File.OpenText(Ds_Arquivo)

                Ds_Conteudo_XML = objFileStreamReadXML.ReadToEnd()
                objFileStreamReadXML.Close()
            End If


            ' Maps the NFS-e software to the letter case of the Id attribute it uses. For unlisted
            ' software, the AttributeName argument stays as the caller passed it.
            Select Case Ds_Software_NFSE

                Case "FLY-NOTA"
                    AttributeName = "Id"

                Case "WEBISS"
                    AttributeName = "Id"

                Case "DUETO"
                    AttributeName = "id"

                Case "BOA-NOTA"
                    AttributeName = "id"

                Case "ISSINTEL"
                    AttributeName = "id"

                Case "GINFES"
                    AttributeName = "Id"
                Case "ISSNET"
                    If Cd_Referencia = 0 Then
                        AttributeName = "id"
                    Else
                        AttributeName = "id"
                    End If
                Case "NOTACONTROL"
                    AttributeName = "id"
                Case "DSFNET"
                    AttributeName = "id"

                Case "PUBLICA"
                    AttributeName = "id"

                Case "EQUIPLANO"
                    AttributeName = "id"

                Case "GOVBR"
                    AttributeName = "id"
                Case "FINTELISS"
                    AttributeName = "id"
                Case "AGILI"
                    AttributeName = "id"

                Case "PRÓPRIO DO MUNICÍPIO"

                    Select Case Cod_Rais_Municipio

                        Case "4115200" '- MARINGA - PR
                            AttributeName = "id"

                        Case "4108304" '- FOZ DO IGUACU - PR
                            AttributeName = "id"

                        Case "4318705" '-----------SAO LEOPOLDO - RS
                            AttributeName = "id"
                        Case "2927408" '-----------SALVADOR - BA
                            AttributeName = "id"
                        Case "3136702" '-----------Juiz de Fora - MG
                            AttributeName = "Id"
                        Case "4300406" '- GARIBALDI - RS
                            AttributeName = "id"

                        Case Else
                            AttributeName = "id"

                    End Select

                Case Else


            End Select

            objCertificado = Busca_X509(Ds_Nome_Certificado)

            Dim issuer As String = ""

            If Not (IsDBNull(objCertificado)) Then


                issuer = objCertificado.Subject.ToString()

                Dim SelectedCerts As New X509Certificate2


                Dim store As New X509Store("MY", StoreLocation.CurrentUser)

                store.Open(OpenFlags.OpenExistingOnly)

                Dim scollection As X509Certificate2Collection = New X509Certificate2Collection(store.Certificates)
                store.Close()

                ' The certificate must be found in the store by exact subject distinguished name
                ' before signing; otherwise the method stops with a message and returns "".
                Dim fcollection As X509Certificate2Collection = New X509Certificate2Collection(scollection.Find(X509FindType.FindBySubjectDistinguishedName, issuer, False))

                If fcollection.Count = 0 Then
                    MsgBox("Problemas no certificado digital", MsgBoxStyle.Critical, My.Application.Info.Title)
                    Return ""
                End If

                ''''''''''''''''''''''''''''''''''''''''
                'Aqui o certificado já foi selecionado
                ''''''''''''''''''''''''''''''''''''''''

                Dim XMLDoc As New XmlDocument

                ' Parsing starts at character 39 of the file content, so the first 38 characters
                ' never reach the parser and are not written back out below.
                XMLDoc.LoadXml(Mid(Ds_Conteudo_XML, 39, Len(Ds_Conteudo_XML)))

                Dim XMLParentElement As XmlElement
                Dim XMLChildElement As XmlElement
                Dim XMLChildAttribute As String

                Dim KeyInfo As New KeyInfo
                Dim Key As RSACryptoServiceProvider

                ' One key and one KeyInfo are shared by every signature made in the loop.
                Key = objCertificado.PrivateKey

                KeyInfo.AddClause(New KeyInfoX509Data(objCertificado))

                For Each XMLParentElement In XMLDoc.GetElementsByTagName(ParentElementName)

                    ' A new SignedXml is built per element, so each reference and signature covers
                    ' only that element's Id. Reusing one instance would pile up references.
                    XMLChildElement = XMLParentElement.GetElementsByTagName(ElementName)(XMLParentElement.GetElementsByTagName(ElementName).Count - 1)

                    XMLChildAttribute = XMLChildElement.Attributes.GetNamedItem(AttributeName).Value

                    Dim signedXml As New SignedXml(XMLChildElement)

                    signedXml.SigningKey = Key
                    signedXml.KeyInfo = KeyInfo

                    Dim uri As String = "#" & XMLChildAttribute
                    Dim Reference As New Reference

                    Reference.Uri = uri
                    Reference.AddTransform(New XmlDsigEnvelopedSignatureTransform())
                    Reference.AddTransform(New XmlDsigC14NTransform(False))
                    signedXml.AddReference(Reference)
                    signedXml.ComputeSignature()
                    Dim xmlDigitalSignature As XmlElement = signedXml.GetXml()

                    ' The signature is appended to the parent as a sibling of the signed element,
                    ' not inside it.
                    XMLParentElement.AppendChild(XMLDoc.ImportNode(xmlDigitalSignature, True))

                Next

                ' The output path is rebuilt the same way here and in the two lines below. If it
                ' changes, all three must change together.
                If File.Exists(My.Application.Info.DirectoryPath & "\NFSE\" & Diretorio & "\" & "rps_" & Nr_CNPJ & "_" & Nr_Documento & "_.xml") Then
                    File.Delete(My.Application.Info.DirectoryPath & "\NFSE\" & Diretorio & "\" & "rps_" & Nr_CNPJ & "_" & Nr_Documento & "_.xml")
                End If

                'Cria, escreve e fecha
                Dim objStreamWriter As StreamWriter
                'componente "arquivo.xml"
                objStreamWriter = File.CreateText(My.Application.Info.DirectoryPath & "\NFSE\" & Diretorio & "\" & "rps_" & Nr_CNPJ & "_" & Nr_Documento & "_.xml")
                objStreamWriter.WriteLine(XMLDoc.OuterXml)
                objStreamWriter.Close()

                ' Returns the XML as parsed and signed, so it also lacks the first 38 characters
                ' of the original content.
                Return XMLDoc.OuterXml

            Else
                Return ""
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
            Return ""

        End Try


    End Function

    ''' <summary>
    ''' Returns NR_AMBIENTE for the current Codigo_Filial and Codigo_Empresa from the NFS-e
    ''' configuration table. If no row exists, it shows a message and returns "2", which that
    ''' message labels as the homologation environment.
    ''' </summary>
    Function Ambiente_NFSE() As String
        Try

            st_Status.Text = "Aguarde... Consultando Ambiente NFS-e."
            Application.DoEvents()

            Dim Rs As New ADODB.RecordsetClass
            Dim Ds_Sql As String = ""

            With Rs

                .ActiveConnection = CnBanco
                ' A client-side cursor is what makes RecordCount hold the real row count used in
                ' the check below.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Ds_Sql = "SELECT NR_AMBIENTE FROM DBO.TBL_NFSE_CONFIGURACOES WHERE CD_FILIAL = " & Codigo_Filial & _
                         " AND CD_EMPRESA = " & Codigo_Empresa

                .Open(Ds_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                Ds_Sql = String.Empty

                If .RecordCount <= 0 Then
                    .Close()
                    'Controle de Ambiente não parametrizado.
                    MsgBox("Ambiente NFSE não está Configurado para a Filial Atual." & Chr(13) & _
                           "[ AMBIENTE DE HOMOLOGAÇÃO ]", _
                           MsgBoxStyle.Critical, My.Application.Info.Title)
                    Return "2"
                End If

                ' When several rows match, only the first one's value is used.
                Dim Ds_Ambiente As String = .Fields("NR_AMBIENTE").Value
                .Close()
                Return Ds_Ambiente

            End With

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds a service description: it drops the first character, splits the rest on "|", breaks
    ''' each item with SplitByLength using TamanhoLinha - 1, and joins the pieces with "|".
    ''' TotalLinhas caps the number of pieces (0 means no cap), and TamanhoDiscriminacaoServicos
    ''' caps the final length (0 means none). An empty input makes Substring(1) throw, and nothing
    ''' here catches it.
    ''' </summary>
    Private Function ObterDiscriminacaoServicos(DiscriminacaoServicos As String, _
                                                TamanhoLinha As Integer, _
                                                TotalLinhas As Integer, _
                                                TamanhoDiscriminacaoServicos As Integer) As String

        Dim strDiscriminacaoServicos As New System.Text.StringBuilder()
        Dim itens As String() = DiscriminacaoServicos.Substring(1).Split("|"c)
        Dim contador As Integer = 0

        For Each item As String In itens
            ' Each piece is counted as one line against TotalLinhas.
            Dim intervalos As String() = SplitByLength(item, TamanhoLinha - 1)
            For Each intervalo As String In intervalos
                If TotalLinhas = 0 OrElse contador < TotalLinhas Then
                    strDiscriminacaoServicos.Append(String.Format("|{0}", intervalo))
                    contador += 1
                Else
                    ' The first piece beyond TotalLinhas ends the whole method, so later items are
                    ' dropped. With TotalLinhas = 2 and pieces "a", "b", "c", the builder holds
                    ' "|a|b" and the method returns "a|b".
                    Return Mid(strDiscriminacaoServicos.ToString, 2, IIf(TamanhoDiscriminacaoServicos > 0, TamanhoDiscriminacaoServicos, strDiscriminacaoServicos.ToString.Length - 1))
                End If
            Next
        Next

        ' Mid from position 2 removes the leading "|". For builder "|abc|de" with no length cap,
        ' the length is 7 - 1 = 6 and the result is "abc|de". With a cap of 4, the result is
        ' "abc|".
        Return Mid(strDiscriminacaoServicos.ToString, 2, IIf(TamanhoDiscriminacaoServicos > 0, TamanhoDiscriminacaoServicos, strDiscriminacaoServicos.ToString.Length - 1))
    End Function

End Class

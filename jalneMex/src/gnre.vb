' Builds GNRE request XML files from database records, checks them against XSD schemas, and sends
' them to the GNRE web services, then shows the service's reply to the user. Each of the three
' operations runs in two steps. First an XML_ method reads the row for Cod_Lancamento, writes a
' request file under the application's GNRE folder and validates it. Then the matching WS_ method
' reads that file back, picks a signing certificate from the current user's store, optionally
' routes through the system proxy, and posts the root element. Replies pass through
' Ler_XML_RetornoWS, schema errors collect in shared fields filled by ValidationHandler, and the
' public fields carry state between the two steps.
Imports ADODB
Imports System.Xml
Imports System.Xml.Schema

Public Class gnre
    ''' <summary>
    ''' Key of the record being processed: it filters the database query in every XML_ method and is
    ''' embedded in the guide and lot file names, so it must be set before any of them run.
    ''' </summary>
    Public Cod_Lancamento As String = ""
    ''' <summary>
    ''' Filled by XML_GNRE from the NR_DOCUMENTO column after the file is written. It forms the
    ''' second part of the guide file name that ValidaXml and WS_Enviar rebuild.
    ''' </summary>
    Public Nr_Documento As String = ""
    ''' <summary>
    ''' The methods that choose a certificate take a parameter of the same name, which shadows this
    ''' field inside them.
    ''' </summary>
    Public Ds_Nome_Certificado As String = ""
    ''' <summary>
    ''' Receives the validation failure text instead of a message box when ValidaXml is called with
    ''' a nonzero Nr_Tela_GNRE.
    ''' </summary>
    Public Erros As String
    Public Nr_Erros As Integer

    ''' <summary>
    ''' Opens the database connection, then makes sure every working folder under GNRE exists. Any
    ''' failure is passed to Trata_Erros instead of being thrown, so the object is still
    ''' constructed.
    ''' </summary>
    Sub New(ByVal _Conexao As Conexao)
        Try
            _Conexao.Conectar(True)

            ' CreateDirectory also creates the parent GNRE folder, so the first missing subfolder
            ' brings it into being. The Schemas folder read by the XML_ methods is not created
            ' here, so its .xsd files must already be in place.
            If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\GNRE\Assinadas") Then
                System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\GNRE\Assinadas")
            End If
            If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\GNRE\Canceladas") Then
                System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\GNRE\Canceladas")
            End If
            If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\GNRE\Distribuicao") Then
                System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\GNRE\Distribuicao")
            End If
            If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\GNRE\Enviadas") Then
                System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\GNRE\Enviadas")
            End If
            If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\GNRE\Geradas") Then
                System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\GNRE\Geradas")
            End If
            If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\GNRE\Inutilizadas") Then
                System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\GNRE\Inutilizadas")
            End If
            If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\GNRE\Lotes") Then
                System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\GNRE\Lotes")
            End If
            If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\GNRE\Validacao") Then
                System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\GNRE\Validacao")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
               "Natureza do Evento: " & _
               System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Shared, so every instance and every call use the same counters. ValidaXml clears them at its
    ''' start, so each run reports only its own errors, and two validations running at once would
    ''' mix their results.
    ''' </summary>
    Private Shared ErrorsCount As Integer = 0
    Private Shared ErrorMessage As String = ""

    ''' <summary>
    ''' Invoked once per schema problem while the validating reader advances. Each call appends one
    ''' line, for example "Linha: 12    Posição: 5  -  &lt;message&gt;", ends it with a carriage
    ''' return and raises the count by one.
    ''' </summary>
    Public Shared Sub ValidationHandler(ByVal sender As Object, ByVal args As System.Xml.Schema.ValidationEventArgs)
        ErrorMessage = ErrorMessage & "Linha: " & args.Exception.LineNumber & "    Posição: " & args.Exception.LinePosition & "  -  " & args.Message & Chr(13)
        ErrorsCount = ErrorsCount + 1
    End Sub

    ''' <summary>
    ''' Returns True when the XML file has no schema errors against the given XSD. With Nr_Tela_GNRE
    ''' at 0 failures are shown in a message box; any other value stores the same text in Erros
    ''' without showing it. Read or parse failures show a message box and return False.
    ''' </summary>
    Public Function ValidaXml(ByVal arquivoXml As String, ByVal arquivoSchema As String, Optional ByVal Nr_Tela_GNRE As Long = 0) As Boolean
        Try
            Dim xsdReader As XmlTextReader = Nothing

            ' Clears the shared counters left by any earlier validation before ValidationHandler
            ' is attached.
            ErrorMessage = ""
            ErrorsCount = 0

            ' The whole file is read into a string because the XmlValidatingReader constructor
            ' below parses the text it is given rather than a file path.
            Dim objReader As System.IO.StreamReader = System.IO.File.OpenText(arquivoXml)
            Dim xml_Verif As String = objReader.ReadToEnd()
            objReader.Close()

            xsdReader = New XmlTextReader(arquivoSchema)

            Dim xsc As XmlSchemaCollection = New XmlSchemaCollection()
            ' The schema is registered under the GNRE namespace, the same one the XML_ methods
            ' write as the default namespace, so their root elements are matched against it.
            xsc.Add("http://www.gnre.pe.gov.br", xsdReader)
            xsdReader.Close()

            ' Passing Nothing as the parser context leaves the reader with no predeclared
            ' namespaces or base URI beyond what the document itself declares.
            Dim textReader As XmlValidatingReader = New XmlValidatingReader(xml_Verif, XmlNodeType.Document, Nothing)
            textReader.Schemas.Add(xsc)

            textReader.ValidationType = ValidationType.Schema
            AddHandler textReader.ValidationEventHandler, New ValidationEventHandler(AddressOf ValidationHandler)

            ' Reading to the end is what drives validation. Each schema error raises
            ' ValidationHandler instead of throwing, so the loop finishes and the errors are
            ' counted afterwards.
            While textReader.Read()
            End While

            textReader.Close()

            ' With errors present the result is False, whichever way the text is reported.
            If ErrorsCount > 0 Then
                Select Case Nr_Tela_GNRE
                    Case 0
                        MsgBox("FALHA NA VALIDAÇÃO DA GNRE" & vbCr & vbCr & vbCr & "TOTAL DE ERROS: " & ErrorsCount & vbCr & ErrorMessage, MsgBoxStyle.Critical, My.Application.Info.Title)
                    Case Else
                        Erros = "FALHA NA VALIDAÇÃO DA GNRE" & vbCr & vbCr & vbCr & "TOTAL DE ERROS: " & ErrorsCount & vbCr & ErrorMessage
                End Select
                Return False
            End If

            Return True
        Catch ex As Exception
            MsgBox("FALHA NA VALIDAÇÃO DA GNRE" & vbNewLine & _
                   "Descrição da Falha: " & ex.Message, MsgBoxStyle.Critical, My.Application.Info.Title)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns a certificate from the current user's personal store. Only certificates valid now
    ''' with digital-signature key usage are candidates. A single space as the name opens a
    ''' selection dialog; any other value must match a subject distinguished name. When nothing is
    ''' chosen or found, an empty certificate is returned rather than Nothing.
    ''' </summary>
    Public Function Busca_X509(ByVal Ds_Nome_Certificado As String) As System.Security.Cryptography.X509Certificates.X509Certificate2

        Dim oX509 As New System.Security.Cryptography.X509Certificates.X509Certificate2

        Try
            st_Status.Text = "Aguarde... Buscando Arquivo Digital X509."
            Application.DoEvents()

            ' OpenExistingOnly makes Open throw if the store does not exist, which lands in the
            ' Catch and returns the still-empty certificate.
            Dim oStore As New System.Security.Cryptography.X509Certificates.X509Store("MY", System.Security.Cryptography.X509Certificates.StoreLocation.CurrentUser)
            oStore.Open(System.Security.Cryptography.X509Certificates.OpenFlags.OpenExistingOnly)
            Dim oX509Col As New System.Security.Cryptography.X509Certificates.X509Certificate2Collection(oStore.Certificates)
            Dim oX509ColSel As New System.Security.Cryptography.X509Certificates.X509Certificate2Collection()
            ' The candidates are the store certificates valid now that allow digital signature.
            oX509ColSel = oX509Col.Find(System.Security.Cryptography.X509Certificates.X509FindType.FindByTimeValid, DateTime.Now, False)
            oX509ColSel = oX509ColSel.Find(System.Security.Cryptography.X509Certificates.X509FindType.FindByKeyUsage, Security.Cryptography.X509Certificates.X509KeyUsageFlags.DigitalSignature, False)

            ' A single space, not an empty string, is the value that selects the dialog path. An
            ' empty string falls to the name search and finds nothing.
            If Ds_Nome_Certificado = " " Then
                Dim oX509Sel As New System.Security.Cryptography.X509Certificates.X509Certificate2Collection(System.Security.Cryptography.X509Certificates.X509Certificate2UI.SelectFromCollection(oX509ColSel, "Certificado(s) Digital(is) disponível(is)", "Selecione o Certificado Digital para uso no aplicativo", System.Security.Cryptography.X509Certificates.X509SelectionFlag.SingleSelection))
                If oX509Sel.Count = 0 Then
                    ' Reset clears the certificate object, so callers receive an empty certificate
                    ' rather than an exception.
                    oX509.Reset()
                Else
                    oX509 = oX509Sel.Item(0)
                End If
            Else
                ' When several certificates share the subject name, the first one in the
                ' collection is used.
                Dim oX509CNPJCer As New System.Security.Cryptography.X509Certificates.X509Certificate2Collection(oX509ColSel.Find(System.Security.Cryptography.X509Certificates.X509FindType.FindBySubjectDistinguishedName, Ds_Nome_Certificado, False))
                If oX509CNPJCer.Count = 0 Then
                    oX509.Reset()
                Else
                    oX509 = oX509CNPJCer.Item(0)
                End If
            End If
            oStore.Close()

            Busca_X509 = oX509

        Catch ex As Exception
            ' On any exception the caller gets whatever oX509 held at that moment, usually the
            ' empty certificate created above.
            Busca_X509 = oX509
        End Try
    End Function

    ''' <summary>
    ''' Lets the user pick a certificate and returns its subject name, warning first when it has
    ''' expired or expires within 30 days. It returns an empty string when the dialog is cancelled
    ''' and the exception message when something fails, so callers cannot tell an error from a name
    ''' by type.
    ''' </summary>
    Public Function Busca_Nome_X509() As String

        Dim oX509 As New System.Security.Cryptography.X509Certificates.X509Certificate2

        Try
            st_Status.Text = "Aguarde... Buscando Certificado Digital."
            Application.DoEvents()

            Dim oStore As New System.Security.Cryptography.X509Certificates.X509Store("MY", System.Security.Cryptography.X509Certificates.StoreLocation.CurrentUser)
            oStore.Open(System.Security.Cryptography.X509Certificates.OpenFlags.OpenExistingOnly)
            Dim oX509Col As New System.Security.Cryptography.X509Certificates.X509Certificate2Collection()
            ' The store is closed right after its collection is copied; the certificates stay
            ' usable after Close.
            oX509Col = oStore.Certificates
            oStore.Close()
            Dim oX509ColSel As New System.Security.Cryptography.X509Certificates.X509Certificate2Collection()
            oX509ColSel = oX509Col.Find(System.Security.Cryptography.X509Certificates.X509FindType.FindByTimeValid, DateTime.Now, False)

            Dim oX509Sel As New System.Security.Cryptography.X509Certificates.X509Certificate2Collection()
            ' The dialog is fed from the full store collection filtered by key usage only.
            ' Certificates outside their validity period can therefore be chosen and are then
            ' reported by the date checks below.
            oX509Sel = System.Security.Cryptography.X509Certificates.X509Certificate2UI.SelectFromCollection(oX509Col.Find(System.Security.Cryptography.X509Certificates.X509FindType.FindByKeyUsage, Security.Cryptography.X509Certificates.X509KeyUsageFlags.DigitalSignature, False), "Certificado(s) Digital(is) disponível(is)", "Selecione o Certificado Digital para uso no aplicativo", System.Security.Cryptography.X509Certificates.X509SelectionFlag.SingleSelection)
            st_Status.Text = "Pronto."
            Application.DoEvents()

            If oX509Sel.Count = 0 Then
                oX509.Reset()
                Return ""
            Else
                oX509 = oX509Sel.Item(0)

                ' Both dates are turned into dd/MM/yyyy strings and parsed back with CDate under
                ' the current culture, so the comparison assumes a day-first date format. Time of
                ' day is dropped from both sides.
                Dim Dt_Dia As String = Format(Busca_DataHora_Servidor(1), "dd/MM/yyyy")
                Dim Dt_Certificado As String = Format(CDbl(oX509.NotAfter.Day), "00") & "/" & Format(CDbl(oX509.NotAfter.Month), "00") & "/" & Format(CDbl(oX509.NotAfter.Year), "0000")

                ' Days from today to expiry decide the warning. Today 10/05 and expiry 25/05 gives
                ' 15, which falls in the under-30 branch. Expiry today or earlier gives 0 or less,
                ' the expired message, and more than 30 days shows nothing.
                If DateDiff(DateInterval.Day, CDate(Dt_Dia), CDate(Dt_Certificado)) <= 0 Then
                    MsgBox("O Certificado Digital Atual Encontra-se Vencido!" & vbNewLine & "A Licença do Certificado Digital deve ser Renovada com o Agente Autorizado." & vbNewLine & _
                           "Data Validade do Certificado: " & Dt_Certificado & vbNewLine & "Data Atual: " & Dt_Dia, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                ElseIf DateDiff(DateInterval.Day, CDate(Dt_Dia), CDate(Dt_Certificado)) < 30 Then
                    MsgBox("A Validade do Certificado Digital Expira em Menos de 30 Dias!" & vbNewLine & "Renove a Licença do Certificado Digital com o Agente Autorizado." & vbNewLine & _
                       "Data Validade do Certificado: " & Dt_Certificado & vbNewLine & "Data Atual: " & Dt_Dia, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                ElseIf DateDiff(DateInterval.Day, CDate(Dt_Dia), CDate(Dt_Certificado)) = 30 Then
                    MsgBox("A Validade do Certificado Digital Expira em 30 Dias!" & vbNewLine & "Renove a Licença do Certificado Digital com o Agente Autorizado." & vbNewLine & _
                       "Data Validade do Certificado: " & Dt_Certificado & vbNewLine & "Data Atual: " & Dt_Dia, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If

                ' The returned text is the subject distinguished name, the form that the name
                ' search in Busca_X509 and the WS_ methods expects.
                Busca_Nome_X509 = oX509.SubjectName.Name
            End If

        Catch ex As Exception
            Busca_Nome_X509 = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Sends the guide file that XML_GNRE wrote for Cod_Lancamento and the given document number to
    ''' the lot reception service, and shows the reply through Ler_XML_RetornoWS. The Nr_Documento
    ''' parameter shadows the field, so the file name uses the argument while Cod_Lancamento comes
    ''' from the field.
    ''' </summary>
    Public Sub WS_Enviar(ByVal Ds_Nome_Certificado As String, ByVal Nr_Documento As String, Optional ByVal Nr_Tela_GNRE As Long = 0)
        Dim oX509 As New System.Security.Cryptography.X509Certificates.X509Certificate2
        Dim oArq As System.IO.StreamWriter
        Dim Ds_Resposta_WS As String = ""

        Dim url As String = "https://www.gnre.pe.gov.br/gnreWS/services/GnreLoteRecepcao?WSDL"
        Dim WSGnre As New gnre_Recepcao.GnreLoteRecepcao

        Dim cabec As New gnre_Recepcao.gnreCabecMsg

        ' The file name pattern GNRE_<Cod_Lancamento>_<Nr_Documento>_.xml must stay identical to
        ' the one XML_GNRE writes, or the send stops here.
        If Not System.IO.File.Exists(My.Application.Info.DirectoryPath & "\GNRE\Geradas\GNRE_" & Cod_Lancamento & "_" & Nr_Documento & "_" & ".xml") Then
            MsgBox("Arquivo [ XML Assinado ] para Envio da GNRE não existe.", MsgBoxStyle.Critical, My.Application.Info.Title)
            Exit Sub
        Else
            st_Status.Text = "Aguarde... Verificando XML Assinado."
            Application.DoEvents()

            Dim objReader As System.IO.StreamReader = System.IO.File.OpenText(My.Application.Info.DirectoryPath & "\GNRE\Geradas\GNRE_" & Cod_Lancamento & "_" & Nr_Documento & "_" & ".xml")
            Ds_Resposta_WS = objReader.ReadToEnd()
            objReader.Close()
        End If

        st_Status.Text = "Aguarde... Gerando Arquivo Lote."
        Application.DoEvents()

        ' Any earlier lot file for the same record is removed so the copy below starts empty.
        If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\GNRE\Lotes\GNRE_lote_" & Cod_Lancamento & "_" & Nr_Documento & "_" & ".xml") Then
            System.IO.File.Delete(My.Application.Info.DirectoryPath & "\GNRE\Lotes\GNRE_lote_" & Cod_Lancamento & "_" & Nr_Documento & "_" & ".xml")
        End If

        ' The guide XML is copied unchanged into the Lotes folder and then read back from there.
        ' That copy is the content that gets sent.
        oArq = New System.IO.StreamWriter(My.Application.Info.DirectoryPath & "\GNRE\Lotes\GNRE_lote_" & Cod_Lancamento & "_" & Nr_Documento & "_" & ".xml")
        oArq.Write(Ds_Resposta_WS)
        oArq.Close()

        If Not System.IO.File.Exists(My.Application.Info.DirectoryPath & "\GNRE\Lotes\GNRE_lote_" & Cod_Lancamento & "_" & Nr_Documento & "_" & ".xml") Then
            MsgBox("Arquivo [ XML Assinado ] para Envio da GNRE não existe.", MsgBoxStyle.Critical, My.Application.Info.Title)
            Exit Sub
        Else
            st_Status.Text = "Aguarde... Carregando Dados do Lote XML."
            Application.DoEvents()

            Dim objReader As System.IO.StreamReader = System.IO.File.OpenText(My.Application.Info.DirectoryPath & "\GNRE\Lotes\GNRE_lote_" & Cod_Lancamento & "_" & Nr_Documento & "_" & ".xml")
            Ds_Resposta_WS = objReader.ReadToEnd()
            objReader.Close()
        End If

        ' An empty lot file stops the send before any network or certificate work.
        If Len(Ds_Resposta_WS) <= 0 Then
            MsgBox("Arquivo [ XML de Dados ] para Envio da GNRE sem Informação.", MsgBoxStyle.Critical, My.Application.Info.Title)
            Exit Sub
        End If

        If url = "" Then
            MsgBox("URL GNRE Não Disponível para Envio!", MsgBoxStyle.Critical, My.Application.Info.Title)
            Exit Sub
        End If

        Try
        ' The proxy settings come from the current user's Internet Settings registry key.
        ' ProxyEnable equal to 1 switches the request to go through that proxy.
        Dim rkRegistro As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Internet Settings")

        If rkRegistro.GetValue("ProxyEnable") = 1 Then
            ' ProxyServer is expected as host:port, so "host:8080" yields host "host" and port
            ' 8080. A value without a port leaves VarProxy with one element, and the index below
            ' throws into the Catch.
            Dim VarProxy() As String = Split(rkRegistro.GetValue("ProxyServer"), ":")
            Dim Ds_Proxy As String = VarProxy(0)
            Dim Nr_Proxy As Integer = VarProxy(1)

            ' The proxy user and password are read from the dialog's text boxes after it closes,
            ' whatever button the user pressed.
            frm_Senha_Proxy.ShowDialog()

            Dim Credenciais As New System.Net.NetworkCredential(frm_Senha_Proxy.txt_Usuario.Text, frm_Senha_Proxy.txt_Senha.Text, "")
            Dim Meu_Proxy As New System.Net.WebProxy(Ds_Proxy, Nr_Proxy)
            Meu_Proxy.Credentials = Credenciais

            WSGnre.Proxy = Meu_Proxy
        End If

            st_Status.Text = "Aguarde... WebService de Envio GNRE."
            Application.DoEvents()

            Dim oStore As New System.Security.Cryptography.X509Certificates.X509Store("MY", System.Security.Cryptography.X509Certificates.StoreLocation.CurrentUser)
            oStore.Open(System.Security.Cryptography.X509Certificates.OpenFlags.OpenExistingOnly)
            Dim oX509Col As New System.Security.Cryptography.X509Certificates.X509Certificate2Collection(oStore.Certificates)
            Dim oX509ColSel As New System.Security.Cryptography.X509Certificates.X509Certificate2Collection()
            oX509ColSel = oX509Col.Find(System.Security.Cryptography.X509Certificates.X509FindType.FindByTimeValid, DateTime.Now, False)
            oX509ColSel = oX509ColSel.Find(System.Security.Cryptography.X509Certificates.X509FindType.FindByKeyUsage, Security.Cryptography.X509Certificates.X509KeyUsageFlags.DigitalSignature, False)

            ' Same selection rules as Busca_X509: a single space opens the dialog, any other value
            ' is matched against subject distinguished names among the valid signing certificates.
            If Ds_Nome_Certificado = " " Then
                Dim oX509Sel As New System.Security.Cryptography.X509Certificates.X509Certificate2Collection(System.Security.Cryptography.X509Certificates.X509Certificate2UI.SelectFromCollection(oX509ColSel, "Certificado(s) Digital(is) disponível(is)", "Selecione o Certificado Digital para uso no aplicativo", System.Security.Cryptography.X509Certificates.X509SelectionFlag.SingleSelection))
                If oX509Sel.Count = 0 Then
                    MsgBox("Nenhum Certificado Selecionado.", MsgBoxStyle.Critical, My.Application.Info.Title)
                    oX509.Reset()
                Else
                    oX509 = oX509Sel.Item(0)

                    Dim MyXML = New Xml.XmlDocument
                    Dim node As Xml.XmlNode

                    ' The lot text is parsed so that its root element can be passed as the request
                    ' body. Malformed XML throws into the Catch.
                    MyXML.LoadXml(Ds_Resposta_WS)

                    node = MyXML.DocumentElement

                    ' Every request carries a header with data version 1.00, set on the generated
                    ' service proxy before the call.
                    cabec.versaoDados = "1.00"
                    WSGnre.gnreCabecMsgValue = cabec

                    ' The chosen certificate is attached as a client certificate for the HTTPS
                    ' connection to the service.
                    WSGnre.ClientCertificates.Add(oX509)
                    WSGnre.Url = url

                    ' Only the inner XML of the returned node is kept. It may hold several sibling
                    ' elements, which Ler_XML_RetornoWS wraps in a single root.
                    Dim sResposta As String = WSGnre.processar(node).InnerXml

                    Ler_XML_RetornoWS(sResposta, "Envio", Nr_Tela_GNRE)
                End If
            Else
                Dim oX509CNPJCer As New System.Security.Cryptography.X509Certificates.X509Certificate2Collection(oX509ColSel.Find(System.Security.Cryptography.X509Certificates.X509FindType.FindBySubjectDistinguishedName, Ds_Nome_Certificado, False))
                If oX509CNPJCer.Count = 0 Then
                    MsgBox("Nenhum certificado válido foi encontrado com o Ds_Nome_Certificado informado: " + Ds_Nome_Certificado + " Atenção", MsgBoxStyle.Critical, My.Application.Info.Title)
                    oX509.Reset()
                Else
                    oX509 = oX509CNPJCer.Item(0)

                    Dim MyXML = New Xml.XmlDocument
                    Dim node As Xml.XmlNode

                    MyXML.LoadXml(Ds_Resposta_WS)

                    node = MyXML.DocumentElement

                    cabec.versaoDados = "1.00"
                    WSGnre.gnreCabecMsgValue = cabec

                    WSGnre.ClientCertificates.Add(oX509)
                    WSGnre.Url = url

                    Dim sResposta As String = WSGnre.processar(node).InnerXml

                    Ler_XML_RetornoWS(sResposta, "Envio", Nr_Tela_GNRE)
                End If
            End If
            st_Status.Text = "Pronto."

            oStore.Close()

        Catch ex As Exception
            ' Closing the writer is wrapped in its own Try so a failure there cannot hide the
            ' original error passed to Trata_Erros.
            Try
                oArq.Close()
            Catch
            End Try
            Trata_Erros(ex.Message & vbNewLine & _
                  "Natureza do Evento: " & _
                  System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same steps as WS_Enviar but reads the query request written by XML_Consulta from
    ''' a fixed file name and calls the result service's consultar operation. The Nr_Documento
    ''' argument plays no part here.
    ''' </summary>
    Public Sub WS_Consulta(ByVal Ds_Nome_Certificado As String, ByVal Nr_Documento As String, Optional ByVal Nr_Tela_GNRE As Long = 0)
        Dim oX509 As New System.Security.Cryptography.X509Certificates.X509Certificate2
        Dim oArq As System.IO.StreamWriter
        Dim Ds_Resposta_WS As String = ""

        Dim url As String = "https://www.gnre.pe.gov.br/gnreWS/services/GnreResultadoLote?WSDL"
        Dim WSGnre As New gnre_Consulta.GnreResultadoLote

        Dim cabec As New gnre_Consulta.gnreCabecMsg

        ' The request file has one fixed name, so each XML_Consulta run overwrites the previous
        ' one and this method always sends the most recent.
        If Not System.IO.File.Exists(My.Application.Info.DirectoryPath & "\GNRE\Consulta.xml") Then
            MsgBox("Arquivo [ XML Assinado ] para Envio da GNRE não existe.", MsgBoxStyle.Critical, My.Application.Info.Title)
            Exit Sub
        Else
            st_Status.Text = "Aguarde... Carregando Dados do Lote XML."
            Application.DoEvents()

            Dim objReader As System.IO.StreamReader = System.IO.File.OpenText(My.Application.Info.DirectoryPath & "\GNRE\Consulta.xml")
            Ds_Resposta_WS = objReader.ReadToEnd()
            objReader.Close()
        End If

        If Len(Ds_Resposta_WS) <= 0 Then
            MsgBox("Arquivo [ XML de Dados ] para Envio da GNRE sem Informação.", MsgBoxStyle.Critical, My.Application.Info.Title)
            Exit Sub
        End If

        If url = "" Then
            MsgBox("URL GNRE Não Disponível para Envio!", MsgBoxStyle.Critical, My.Application.Info.Title)
            Exit Sub
        End If

        Try
        Dim rkRegistro As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Internet Settings")

        ' Proxy handling matches WS_Enviar: host:port from the registry and credentials typed into
        ' frm_Senha_Proxy.
        If rkRegistro.GetValue("ProxyEnable") = 1 Then
            Dim VarProxy() As String = Split(rkRegistro.GetValue("ProxyServer"), ":")
            Dim Ds_Proxy As String = VarProxy(0)
            Dim Nr_Proxy As Integer = VarProxy(1)

            frm_Senha_Proxy.ShowDialog()

            Dim Credenciais As New System.Net.NetworkCredential(frm_Senha_Proxy.txt_Usuario.Text, frm_Senha_Proxy.txt_Senha.Text, "")
            Dim Meu_Proxy As New System.Net.WebProxy(Ds_Proxy, Nr_Proxy)
            Meu_Proxy.Credentials = Credenciais

            WSGnre.Proxy = Meu_Proxy
        End If

            st_Status.Text = "Aguarde... WebService de Envio GNRE."
            Application.DoEvents()

            Dim oStore As New System.Security.Cryptography.X509Certificates.X509Store("MY", System.Security.Cryptography.X509Certificates.StoreLocation.CurrentUser)
            oStore.Open(System.Security.Cryptography.X509Certificates.OpenFlags.OpenExistingOnly)
            Dim oX509Col As New System.Security.Cryptography.X509Certificates.X509Certificate2Collection(oStore.Certificates)
            Dim oX509ColSel As New System.Security.Cryptography.X509Certificates.X509Certificate2Collection()
            oX509ColSel = oX509Col.Find(System.Security.Cryptography.X509Certificates.X509FindType.FindByTimeValid, DateTime.Now, False)
            oX509ColSel = oX509ColSel.Find(System.Security.Cryptography.X509Certificates.X509FindType.FindByKeyUsage, Security.Cryptography.X509Certificates.X509KeyUsageFlags.DigitalSignature, False)

            ' Certificate choice follows the same single-space rule as WS_Enviar.
            If Ds_Nome_Certificado = " " Then
                Dim oX509Sel As New System.Security.Cryptography.X509Certificates.X509Certificate2Collection(System.Security.Cryptography.X509Certificates.X509Certificate2UI.SelectFromCollection(oX509ColSel, "Certificado(s) Digital(is) disponível(is)", "Selecione o Certificado Digital para uso no aplicativo", System.Security.Cryptography.X509Certificates.X509SelectionFlag.SingleSelection))
                If oX509Sel.Count = 0 Then
                    MsgBox("Nenhum Certificado Selecionado.", MsgBoxStyle.Critical, My.Application.Info.Title)
                    oX509.Reset()
                Else
                    oX509 = oX509Sel.Item(0)

                    Dim MyXML = New Xml.XmlDocument
                    Dim node As Xml.XmlNode

                    MyXML.LoadXml(Ds_Resposta_WS)

                    node = MyXML.DocumentElement

                    cabec.versaoDados = "1.00"
                    WSGnre.gnreCabecMsgValue = cabec

                    WSGnre.ClientCertificates.Add(oX509)
                    WSGnre.Url = url

                    ' The result service takes the same header version and client certificate as
                    ' the send, then its reply goes to the shared reply reader.
                    Dim sResposta As String = WSGnre.consultar(node).InnerXml

                    Ler_XML_RetornoWS(sResposta, "Envio", Nr_Tela_GNRE)
                End If
            Else
                Dim oX509CNPJCer As New System.Security.Cryptography.X509Certificates.X509Certificate2Collection(oX509ColSel.Find(System.Security.Cryptography.X509Certificates.X509FindType.FindBySubjectDistinguishedName, Ds_Nome_Certificado, False))
                If oX509CNPJCer.Count = 0 Then
                    MsgBox("Nenhum certificado válido foi encontrado com o Ds_Nome_Certificado informado: " + Ds_Nome_Certificado + " Atenção", MsgBoxStyle.Critical, My.Application.Info.Title)
                    oX509.Reset()
                Else
                    oX509 = oX509CNPJCer.Item(0)

                    Dim MyXML = New Xml.XmlDocument
                    Dim node As Xml.XmlNode

                    MyXML.LoadXml(Ds_Resposta_WS)

                    node = MyXML.DocumentElement

                    cabec.versaoDados = "1.00"
                    WSGnre.gnreCabecMsgValue = cabec

                    WSGnre.ClientCertificates.Add(oX509)
                    WSGnre.Url = url

                    Dim sResposta As String = WSGnre.consultar(node).InnerXml

                    Ler_XML_RetornoWS(sResposta, "Envio", Nr_Tela_GNRE)
                End If
            End If
            st_Status.Text = "Pronto."

            oStore.Close()

        Catch ex As Exception
            Try
                oArq.Close()
            Catch
            End Try
            Trata_Erros(ex.Message & vbNewLine & _
                    "Natureza do Evento: " & _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Sends the UF configuration request written by XML_Configura_UF, following the same file,
    ''' proxy, certificate and reply steps as WS_Consulta, through the configuration service's proxy
    ''' class.
    ''' </summary>
    Public Sub WS_Configura_UF(ByVal Ds_Nome_Certificado As String, ByVal Nr_Documento As String, Optional ByVal Nr_Tela_GNRE As Long = 0)
        Dim oX509 As New System.Security.Cryptography.X509Certificates.X509Certificate2
        Dim oArq As System.IO.StreamWriter
        Dim Ds_Resposta_WS As String = ""

        Dim url As String = "https://www.gnre.pe.gov.br/gnreWS/services/GnreConfigUF?WSDL"
        Dim WSGnre As New gnre_Configura_UF.GnreConfigUF

        Dim cabec As New gnre_Configura_UF.gnreCabecMsg

        ' The request file name matches the one XML_Configura_UF writes. It is overwritten on each
        ' run.
        If Not System.IO.File.Exists(My.Application.Info.DirectoryPath & "\GNRE\ConfiguraUF.xml") Then
            MsgBox("Arquivo [ XML Assinado ] para Envio da GNRE não existe.", MsgBoxStyle.Critical, My.Application.Info.Title)
            Exit Sub
        Else
            st_Status.Text = "Aguarde... Carregando Dados do Lote XML."
            Application.DoEvents()

            Dim objReader As System.IO.StreamReader = System.IO.File.OpenText(My.Application.Info.DirectoryPath & "\GNRE\ConfiguraUF.xml")
            Ds_Resposta_WS = objReader.ReadToEnd()
            objReader.Close()
        End If

        If Len(Ds_Resposta_WS) <= 0 Then
            MsgBox("Arquivo [ XML de Dados ] para Envio da GNRE sem Informação.", MsgBoxStyle.Critical, My.Application.Info.Title)
            Exit Sub
        End If

        If url = "" Then
            MsgBox("URL GNRE Não Disponível para Envio!", MsgBoxStyle.Critical, My.Application.Info.Title)
            Exit Sub
        End If

        Try
        Dim rkRegistro As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Internet Settings")

        If rkRegistro.GetValue("ProxyEnable") = 1 Then
            Dim VarProxy() As String = Split(rkRegistro.GetValue("ProxyServer"), ":")
            Dim Ds_Proxy As String = VarProxy(0)
            Dim Nr_Proxy As Integer = VarProxy(1)

            frm_Senha_Proxy.ShowDialog()

            Dim Credenciais As New System.Net.NetworkCredential(frm_Senha_Proxy.txt_Usuario.Text, frm_Senha_Proxy.txt_Senha.Text, "")
            Dim Meu_Proxy As New System.Net.WebProxy(Ds_Proxy, Nr_Proxy)
            Meu_Proxy.Credentials = Credenciais

            WSGnre.Proxy = Meu_Proxy
        End If

            st_Status.Text = "Aguarde... WebService de Envio GNRE."
            Application.DoEvents()

            Dim oStore As New System.Security.Cryptography.X509Certificates.X509Store("MY", System.Security.Cryptography.X509Certificates.StoreLocation.CurrentUser)
            oStore.Open(System.Security.Cryptography.X509Certificates.OpenFlags.OpenExistingOnly)
            Dim oX509Col As New System.Security.Cryptography.X509Certificates.X509Certificate2Collection(oStore.Certificates)
            Dim oX509ColSel As New System.Security.Cryptography.X509Certificates.X509Certificate2Collection()
            oX509ColSel = oX509Col.Find(System.Security.Cryptography.X509Certificates.X509FindType.FindByTimeValid, DateTime.Now, False)
            oX509ColSel = oX509ColSel.Find(System.Security.Cryptography.X509Certificates.X509FindType.FindByKeyUsage, Security.Cryptography.X509Certificates.X509KeyUsageFlags.DigitalSignature, False)

            ' Certificate choice follows the same single-space rule as the other WS_ methods.
            If Ds_Nome_Certificado = " " Then
                Dim oX509Sel As New System.Security.Cryptography.X509Certificates.X509Certificate2Collection(System.Security.Cryptography.X509Certificates.X509Certificate2UI.SelectFromCollection(oX509ColSel, "Certificado(s) Digital(is) disponível(is)", "Selecione o Certificado Digital para uso no aplicativo", System.Security.Cryptography.X509Certificates.X509SelectionFlag.SingleSelection))
                If oX509Sel.Count = 0 Then
                    MsgBox("Nenhum Certificado Selecionado.", MsgBoxStyle.Critical, My.Application.Info.Title)
                    oX509.Reset()
                Else
                    oX509 = oX509Sel.Item(0)

                    Dim MyXML = New Xml.XmlDocument
                    Dim node As Xml.XmlNode

                    MyXML.LoadXml(Ds_Resposta_WS)

                    node = MyXML.DocumentElement

                    cabec.versaoDados = "1.00"
                    WSGnre.gnreCabecMsgValue = cabec

                    WSGnre.ClientCertificates.Add(oX509)
                    WSGnre.Url = url

                    ' The reply's inner XML goes through Ler_XML_RetornoWS like the other
                    ' services.
                    Dim sResposta As String = WSGnre.consultar(node).InnerXml

                    Ler_XML_RetornoWS(sResposta, "Envio", Nr_Tela_GNRE)
                End If
            Else
                Dim oX509CNPJCer As New System.Security.Cryptography.X509Certificates.X509Certificate2Collection(oX509ColSel.Find(System.Security.Cryptography.X509Certificates.X509FindType.FindBySubjectDistinguishedName, Ds_Nome_Certificado, False))
                If oX509CNPJCer.Count = 0 Then
                    MsgBox("Nenhum certificado válido foi encontrado com o Ds_Nome_Certificado informado: " + Ds_Nome_Certificado + " Atenção", MsgBoxStyle.Critical, My.Application.Info.Title)
                    oX509.Reset()
                Else
                    oX509 = oX509CNPJCer.Item(0)

                    Dim MyXML = New Xml.XmlDocument
                    Dim node As Xml.XmlNode

                    MyXML.LoadXml(Ds_Resposta_WS)

                    node = MyXML.DocumentElement

                    cabec.versaoDados = "1.00"
                    WSGnre.gnreCabecMsgValue = cabec

                    WSGnre.ClientCertificates.Add(oX509)
                    WSGnre.Url = url

                    Dim sResposta As String = WSGnre.consultar(node).InnerXml

                    Ler_XML_RetornoWS(sResposta, "Envio", Nr_Tela_GNRE)
                End If
            End If
            st_Status.Text = "Pronto."

            oStore.Close()

        Catch ex As Exception
            Try
                oArq.Close()
            Catch
            End Try
            Trata_Erros(ex.Message & vbNewLine & _
            "Natureza do Evento: " & _
            System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Turns a service reply into message text and shows it. Every codigo element adds "Código: n -
    ''' " and every descricao element adds its text and a carriage return, so a reply with code 100
    ''' and description X shows "Código: 100 - X". Nothing is returned to the caller; errors go to
    ''' Trata_Erros.
    ''' </summary>
    Function Ler_XML_RetornoWS(ByVal Ds_Resposta_WS As String, ByVal Ds_Servico As String, Optional ByVal Nr_Tela_GNRE As Long = 0) As String
        Try
            Dim Ds_Resposta As String = ""

            ' Removing the ns1 prefix, and the ":ns1" that follows xmlns in its declaration, lets
            ' the elements be found below by the plain names codigo and descricao.
            Ds_Resposta_WS = Replace(Ds_Resposta_WS, "ns1:", "")
            Ds_Resposta_WS = Replace(Ds_Resposta_WS, ":ns1", "")

            Dim oArq As System.IO.StreamWriter
            ' The reply is wrapped in a Retorno element so that several sibling elements form one
            ' well-formed document. Each call overwrites the same file.
            oArq = System.IO.File.CreateText(My.Application.Info.DirectoryPath & "\GNRE\Retorno_WS.xml")
            oArq.Write("<Retorno>")
            oArq.Write(Ds_Resposta_WS)
            oArq.Write("</Retorno>")
            oArq.Close()

            System.Threading.Thread.Sleep(200)

            Dim reader As New XmlTextReader(My.Application.Info.DirectoryPath & "\GNRE\Retorno_WS.xml")
            ' With no resolver set, the reader does not fetch external DTDs or entities named in
            ' the reply.
            reader.XmlResolver = Nothing
            Dim Ds_Informacao As String = ""
            Dim Nr_Codigo As Long = 0

            Try
            ' ReadElementString moves the reader past the element it reads, so the loop handles
            ' codigo and descricao wherever they appear, in document order.
            While reader.Read()
                st_Status.Text = "Aguarde... Lendo Retorno de Envio da GNRE."
                Application.DoEvents()

                If reader.Name = "codigo" Then
                    ' The element text is converted to Long. A non-numeric code throws; the
                    ' Finally still closes the reader and the outer Catch reports the error.
                    Nr_Codigo = reader.ReadElementString("codigo")
                    ' The text added before "Código:" is the most recent description read so far,
                    ' which is empty for the first code.
                    Ds_Resposta = Ds_Resposta & Ds_Informacao & "Código: " & Nr_Codigo & " - "
                End If
                If reader.Name = "descricao" Then
                    Ds_Informacao = reader.ReadElementString("descricao")
                    Ds_Resposta = Ds_Resposta & Ds_Informacao & vbCr
                End If
            End While
            Finally
            reader.Close()
            End Try

            ' Only the last code read picks the icon: 100 or less shows an information box,
            ' anything higher an exclamation box. A reply with no codigo leaves 0 and shows
            ' information.
            If Nr_Codigo <= 100 Then
                MsgBox(Ds_Resposta, MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                MsgBox(Ds_Resposta, MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
            "Natureza do Evento: " & _
            System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' Writes the guide lot XML for the record whose CD_GNRE equals Cod_Lancamento, then validates
    ''' it against the lot schema. Only the current row of the result is used. It also sets
    ''' Nr_Documento, which WS_Enviar's file name relies on.
    ''' </summary>
    Sub XML_GNRE()
        Dim xmlWriter As XmlTextWriter

        Try
            Dim Rst As New Recordset
            Dim SQL As String = ""

            With Rst
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' Doubling any single quote keeps the value inside the quoted SQL literal.
                SQL = "SELECT * FROM DBO.SEL_FINANCEIRO_TITULOS_ARECEBER_GNRE WHERE CD_GNRE = '" & Replace(Cod_Lancamento, "'", "''") & "'"
                .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                SQL = String.Empty

                ' A client-side cursor is what makes RecordCount return the row count here. With
                ' no rows no file is written, yet validation below still runs on the path built
                ' from the current field values.
                If .RecordCount > 0 Then
                    Dim CNPJ As String = ""
                    Dim IE As String = ""

                    ' UTF-8 encoding is passed so the XML declaration and the bytes on disk agree.
                    xmlWriter = New XmlTextWriter(My.Application.Info.DirectoryPath & "\GNRE\Geradas\GNRE_" & Cod_Lancamento & "_" & .Fields("NR_DOCUMENTO").Value.ToString & "_" & ".xml", System.Text.Encoding.UTF8)
                    xmlWriter.WriteStartDocument()
                    xmlWriter.WriteStartElement("TLote_GNRE")
                    ' Writing xmlns as an attribute makes the GNRE namespace the default for every
                    ' element, which is what ValidaXml's schema is registered under.
                    xmlWriter.WriteAttributeString("xmlns", "http://www.gnre.pe.gov.br")
                    xmlWriter.WriteStartElement("guias")

                    ' The amount is converted with CDbl and then to text under the current
                    ' culture, and any comma becomes a dot, so 1234,5 is written as 1234.5. Dates
                    ' are written as yyyy-MM-dd, and the municipality codes take characters 3 to 7
                    ' of the RAIS code, so "xx12345" gives 12345.
                    xmlWriter.WriteStartElement("TDadosGNRE")

                    'UF FAVORECIDA
                    xmlWriter.WriteElementString("c01_UfFavorecida", .Fields("DS_UF_FILIAL").Value)
                    'RECEITA
                    xmlWriter.WriteElementString("c02_receita", "")
                    'DETALHAMENTO RECEITA
                    xmlWriter.WriteElementString("c25_detalhamentoReceita", "")
                    'PRODUTO
                    xmlWriter.WriteElementString("c26_produto", "")

                    ' Dots, dashes and slashes are stripped from the document number. With 14 or
                    ' more digits it is treated as a CNPJ, so "11.222.333/0001-44" gives type 1
                    ' and a CNPJ element. Fewer digits, such as an 11-digit CPF, give type 2 and a
                    ' CPF element.
                    CNPJ = Replace(.Fields("NR_CPFCNPJ_FILIAL").Value, ".", "")
                    CNPJ = Replace(CNPJ, "-", "")
                    CNPJ = Replace(CNPJ, "/", "")
                    IE = Replace(.Fields("NR_IE_FILIAL").Value, ".", "")
                    IE = Replace(IE, "-", "")
                    IE = Replace(IE, "/", "")

                    'TIPO IDENTIFICACAO EMITENTE
                    If Len(CNPJ) >= 14 Then
                        xmlWriter.WriteElementString("c27_tipoIdentificacaoEmitente", "1")
                    Else
                        xmlWriter.WriteElementString("c27_tipoIdentificacaoEmitente", "2")
                    End If

                    'CNPJ EMISSOR
                    xmlWriter.WriteStartElement("c03_idContribuinteEmitente")
                    If Len(CNPJ) >= 14 Then
                        xmlWriter.WriteElementString("CNPJ", CNPJ)
                    Else
                        xmlWriter.WriteElementString("CPF", CNPJ)
                    End If
                    xmlWriter.WriteEndElement()

                    'TIPO DOCUMENTO DE ORIGEM 1 - NF | 2 - CT | 3 - Declaracao Importacao | 10 - Outros
                    xmlWriter.WriteElementString("c28_tipoDocOrigem", "10")
                    'NO DCTO RELACIONADO AO RECOLHIMENTO
                    xmlWriter.WriteElementString("c04_docOrigem", .Fields("NR_DOCUMENTO").Value)
                    'VALOR DO PRINCIPAL
                    xmlWriter.WriteElementString("c06_valorPrincipal", Replace(CDbl(.Fields("VL_TITULO").Value), ",", "."))
                    'VALOR DO TOTAL
                    xmlWriter.WriteElementString("c10_valorTotal", Replace(CDbl(.Fields("VL_TITULO").Value), ",", "."))
                    'DATA DE VENCIMENTO
                    xmlWriter.WriteElementString("c14_dataVencimento", Format(CDate(.Fields("DT_VENCIMENTO").Value), "yyyy-MM-dd"))
                    'NOME EMITENTE
                    xmlWriter.WriteElementString("c16_razaoSocialEmitente", .Fields("DS_FILIAL").Value)
                    'INSCRICAO ESTADUAL EMITENTE
                    If IsNumeric(IE) Then
                        ' The state registration is written only if what remains after stripping
                        ' is numeric. A value such as "ISENTO" leaves the element out entirely.
                        xmlWriter.WriteElementString("c17_inscricaoEstadualEmitente", IE)
                    End If
                    'ENDERECO DO EMITENTE
                    xmlWriter.WriteElementString("c18_enderecoEmitente", .Fields("DS_ENDERECO_FILIAL").Value)
                    'MUNICIPIO DO EMITENTE
                    xmlWriter.WriteElementString("c19_municipioEmitente", Mid(.Fields("CD_RAIS_FILIAL").Value, 3, 5))
                    'UF ESTADO DO EMITENTE
                    xmlWriter.WriteElementString("c20_ufEnderecoEmitente", .Fields("DS_UF_FILIAL").Value)

                    ' The recipient's identifiers are cleaned and classified by the same 14-digit
                    ' rule as the issuer's, reusing the same two variables.
                    CNPJ = Replace(.Fields("NR_CPFCNPJ_CLIENTE").Value, ".", "")
                    CNPJ = Replace(CNPJ, "-", "")
                    CNPJ = Replace(CNPJ, "/", "")
                    IE = Replace(.Fields("NR_IE_CLIENTE").Value, ".", "")
                    IE = Replace(IE, "-", "")
                    IE = Replace(IE, "/", "")

                    'TIPO IDENTIFICACAO RECEBEDOR
                    If Len(CNPJ) >= 14 Then
                        xmlWriter.WriteElementString("c34_tipoIdentificacaoDestinatario", "1")
                    Else
                        xmlWriter.WriteElementString("c34_tipoIdentificacaoDestinatario", "2")
                    End If

                    'CNPJ RECEBEDOR
                    xmlWriter.WriteStartElement("c35_idContribuinteDestinatario")
                    If Len(CNPJ) >= 14 Then
                        xmlWriter.WriteElementString("CNPJ", CNPJ)
                    Else
                        xmlWriter.WriteElementString("CPF", CNPJ)
                    End If
                    xmlWriter.WriteEndElement()

                    'INSCRICAO ESTADUAL DESTINATARIO 
                    If IsNumeric(IE) Then
                        ' As for the issuer, a non-numeric recipient registration omits the
                        ' element.
                        xmlWriter.WriteElementString("c36_inscricaoEstadualDestinatario", IE)
                    End If
                    'NOME DESTINATARIO
                    xmlWriter.WriteElementString("c37_razaoSocialDestinatario", .Fields("DS_CLIENTE").Value)
                    'MUNICIPIO DO DESTINATARIO
                    xmlWriter.WriteElementString("c38_municipioDestinatario", Mid(.Fields("CD_RAIS_CLIENTE").Value, 3, 5))

                    'DATA DO PAGAMENTO
                    xmlWriter.WriteElementString("c33_dataPagamento", Format(CDate(.Fields("DT_VENCIMENTO").Value), "yyyy-MM-dd"))

                    'REFERENCIA DO RECOLHIMENTO
                    xmlWriter.WriteStartElement("c05_referencia")
                    'PERIODO - 1 - MENSAL | 2 - DECENDIAL | 3 - QUINZENAL | 0 - UNICO
                    xmlWriter.WriteElementString("periodo", "")
                    'MES REFERENCIA
                    xmlWriter.WriteElementString("mes", Format(CDbl(Month(CDate(.Fields("DT_EMISSAO").Value))), "00"))
                    'ANO REFERENCIA
                    xmlWriter.WriteElementString("ano", Format(CDbl(Year(CDate(.Fields("DT_EMISSAO").Value))), "0000"))
                    'PARCELA REFERENCIA
                    xmlWriter.WriteElementString("parcela", .Fields("NR_PARCELA").Value)
                    ' Closes c05_referencia, whose month and year come from the emission date
                    ' padded to two and four digits, so May 2023 becomes 05 and 2023.
                    xmlWriter.WriteEndElement()

                    'IDENTIFICADOR da GNRE
                    xmlWriter.WriteElementString("c42_identificadorGuia", Format(CDbl(.Fields("CD_LANCAMENTO").Value), "000000") & Format(CDbl(.Fields("NR_PARCELA").Value), "00"))

                    ' The guide identifier written just before is CD_LANCAMENTO padded to six
                    ' digits followed by the installment padded to two, so 123 and 2 give
                    ' 00012302. Larger values make the identifier longer.
                    xmlWriter.WriteEndElement()

                    xmlWriter.WriteEndElement()
                    xmlWriter.WriteEndElement()

                    ' Close flushes and releases the file, so it must run before ValidaXml opens
                    ' the same path.
                    xmlWriter.Close()

                    ' Nr_Documento is set only after the file exists, and the validation path
                    ' below is rebuilt from it.
                    Nr_Documento = .Fields("NR_DOCUMENTO").Value
                End If
            End With
            Rst.Close()
            Rst = Nothing

            ' Called with the default Nr_Tela_GNRE of 0, so validation failures appear as a
            ' message box rather than in Erros.
            ValidaXml(My.Application.Info.DirectoryPath & "\GNRE\Geradas\GNRE_" & Cod_Lancamento & "_" & Nr_Documento & "_" & ".xml", My.Application.Info.DirectoryPath & "\GNRE\Schemas\lote_gnre_v1.00.xsd")

        Catch ex As Exception
            ' If the failure came before the writer was created, Close throws on Nothing and the
            ' empty Catch absorbs it.
            Try
                xmlWriter.Close()
                xmlWriter = Nothing
            Catch
            End Try
            Trata_Erros(ex.Message & vbNewLine & _
               "Natureza do Evento: " & _
               System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the lot query request to a fixed file name and validates it against the query schema.
    ''' The database row only decides whether the file is written; none of its columns are used.
    ''' WS_Consulta sends this file.
    ''' </summary>
    Sub XML_Consulta()
        Dim xmlWriter As XmlTextWriter

        Try
            Dim Rst As New Recordset
            Dim SQL As String = ""

            With Rst
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                SQL = "SELECT * FROM DBO.SEL_FINANCEIRO_TITULOS_ARECEBER_GNRE WHERE CD_GNRE = '" & Replace(Cod_Lancamento, "'", "''") & "'"
                .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                SQL = String.Empty

                ' Without a matching row, any earlier request file is left untouched and is the
                ' one that gets validated below.
                If .RecordCount > 0 Then
                    xmlWriter = New XmlTextWriter(My.Application.Info.DirectoryPath & "\GNRE\Consulta.xml", System.Text.Encoding.UTF8)
                    xmlWriter.WriteStartDocument()
                    xmlWriter.WriteStartElement("TConsLote_GNRE")
                    xmlWriter.WriteAttributeString("xmlns", "http://www.gnre.pe.gov.br")

                    ' Both elements are written with the fixed values shown, whatever the record.
                    xmlWriter.WriteElementString("ambiente", "1")
                    xmlWriter.WriteElementString("numeroRecibo", "0123456789")

                    xmlWriter.WriteEndElement()

                    xmlWriter.Close()
                End If
            End With
            Rst.Close()

            ' Runs even when no row was found, in which case it checks the existing file or fails
            ' if there is none.
            ValidaXml(My.Application.Info.DirectoryPath & "\GNRE\Consulta.xml", My.Application.Info.DirectoryPath & "\GNRE\Schemas\lote_gnre_consulta_v1.00.xsd")

        Catch ex As Exception
            Try
                xmlWriter.Close()
                xmlWriter = Nothing
            Catch
            End Try
            Trata_Erros(ex.Message & vbNewLine & _
               "Natureza do Evento: " & _
               System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the UF configuration query to a fixed file name and validates it against its schema.
    ''' As in XML_Consulta, the row only gates writing the file. WS_Configura_UF sends the result.
    ''' </summary>
    Sub XML_Configura_UF()
        Dim xmlWriter As XmlTextWriter

        Try
            Dim Rst As New Recordset
            Dim SQL As String = ""

            With Rst
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                SQL = "SELECT * FROM DBO.SEL_FINANCEIRO_TITULOS_ARECEBER_GNRE WHERE CD_GNRE = '" & Replace(Cod_Lancamento, "'", "''") & "'"
                .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                SQL = String.Empty

                If .RecordCount > 0 Then
                    xmlWriter = New XmlTextWriter(My.Application.Info.DirectoryPath & "\GNRE\ConfiguraUF.xml", System.Text.Encoding.UTF8)
                    xmlWriter.WriteStartDocument()
                    xmlWriter.WriteStartElement("TConsultaConfigUf")
                    xmlWriter.WriteAttributeString("xmlns", "http://www.gnre.pe.gov.br")

                    xmlWriter.WriteElementString("ambiente", "1")
                    ' The state code comes from the text shown in frm_Principal's st_UF, not from
                    ' the database row.
                    xmlWriter.WriteElementString("uf", frm_Principal.st_UF.Text)
                    xmlWriter.WriteElementString("receita", "Nao")

                    xmlWriter.WriteEndElement()

                    xmlWriter.Close()
                End If
            End With
            Rst.Close()

            ' Validation uses the configuration schema and reports failures in a message box.
            ValidaXml(My.Application.Info.DirectoryPath & "\GNRE\ConfiguraUF.xml", My.Application.Info.DirectoryPath & "\GNRE\Schemas\consulta_config_uf_v1.00.xsd")

        Catch ex As Exception
            Try
                xmlWriter.Close()
                xmlWriter = Nothing
            Catch
            End Try
            Trata_Erros(ex.Message & vbNewLine & _
               "Natureza do Evento: " & _
               System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

End Class

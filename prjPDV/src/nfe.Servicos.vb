Imports System.IO
Imports System.Net
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml
Imports System.Xml

''' <summary>
''' The NF-e engine of the program (class nfe), second half: access key, certificate, signing,
''' schema validation, the event XMLs (cancelamento, carta de correção, inutilização), the
''' requests to the SEFAZ web services and the storage of the XML files. The SEFAZ services are
''' outside servers: a request goes to the URL the branch configured (TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE)
''' with the certificate the caller names; nothing is sent where none is configured.
''' Tipo (Nr_Origem) of the callers: 0 outras notas, 1 notas de faturamento, 3/4 arquivos XML, 5 NFC-e.
''' </summary>
Partial Public Class nfe

    Private Shared ReadOnly Codigos_UF As New Dictionary(Of String, String) From {
        {"RO", "11"}, {"AC", "12"}, {"AM", "13"}, {"RR", "14"}, {"PA", "15"}, {"AP", "16"}, {"TO", "17"},
        {"MA", "21"}, {"PI", "22"}, {"CE", "23"}, {"RN", "24"}, {"PB", "25"}, {"PE", "26"}, {"AL", "27"}, {"SE", "28"}, {"BA", "29"},
        {"MG", "31"}, {"ES", "32"}, {"RJ", "33"}, {"SP", "35"}, {"PR", "41"}, {"SC", "42"}, {"RS", "43"},
        {"MS", "50"}, {"MT", "51"}, {"GO", "52"}, {"DF", "53"}}

    Private Const NS_NFE As String = "http://www.portalfiscal.inf.br/nfe"

    Private ReadOnly Property Pasta As String
        Get
            Return My.Application.Info.DirectoryPath
        End Get
    End Property

    ''' <summary>IBGE code of a state (UF): "SP" gives "35".</summary>
    Public Function UF_N(ByVal UF As String) As String
        Dim Codigo As String = ""
        Codigos_UF.TryGetValue(UCase(Trim(UF & "")), Codigo)
        Return Codigo
    End Function

    ''' <summary>
    ''' The 44-digit access key: cUF, AAMM, CNPJ, modelo, série, número, tpEmis, cNF and the check digit
    ''' (module 11). cNF and cDV come back through their arguments.
    ''' </summary>
    Public Function ChaveAcesso_NFE_3_10(ByVal cUF As String, ByVal Ano As String, ByVal Mes As String, ByVal CNPJ As String, ByVal Modelo As String, ByVal Serie As String, ByVal Numero As String, ByVal Tipo_Emissao As String, ByRef cNF As String, ByRef cDV As String, ByVal Codigo As Long) As String
        If Trim(cNF) = "" Then cNF = Format(Codigo Mod 100000000, "00000000")
        Dim Digitos As Func(Of String, String) = Function(s) New String((s & "").Where(AddressOf Char.IsDigit).ToArray())
        Dim Chave As String = Digitos(cUF).PadLeft(2, "0"c) & Digitos(Ano).PadLeft(2, "0"c) & Digitos(Mes).PadLeft(2, "0"c) &
                              Digitos(CNPJ).PadLeft(14, "0"c) & Digitos(Modelo).PadLeft(2, "0"c) & Digitos(Serie).PadLeft(3, "0"c) &
                              Digitos(Numero).PadLeft(9, "0"c) & Digitos(Tipo_Emissao).PadLeft(1, "0"c) & Digitos(cNF).PadLeft(8, "0"c)
        cDV = Digito_Modulo11(Chave)
        Return Chave & cDV
    End Function

    Private Shared Function Digito_Modulo11(ByVal Numero As String) As String
        Dim Soma As Integer = 0, Peso As Integer = 2
        For i As Integer = Numero.Length - 1 To 0 Step -1
            Soma += Val(Numero(i)) * Peso
            Peso = If(Peso = 9, 2, Peso + 1)
        Next
        Dim Resto As Integer = Soma Mod 11
        Return If(Resto < 2, "0", CStr(11 - Resto))
    End Function

    '***** Certificado Digital *****

    ''' <summary>The certificate of the current user's store whose subject holds Nome (or the only valid one).</summary>
    Private Shared Function Certificado(ByVal Nome As String) As X509Certificate2
        Dim Loja As New X509Store(StoreName.My, StoreLocation.CurrentUser)
        Loja.Open(OpenFlags.ReadOnly)
        Try
            For Each Cert As X509Certificate2 In Loja.Certificates
                If Cert.HasPrivateKey AndAlso (Trim(Nome & "") = "" OrElse Cert.Subject = Nome OrElse Cert.Subject.Contains(Nome)) Then Return Cert
            Next
        Finally
            Loja.Close()
        End Try
        Throw New Exception("Certificado Digital não Encontrado: " & Nome)
    End Function

    ''' <summary>Subject of the valid certificate with a private key in the user's store; "" and a message when there is none.</summary>
    Public Function Busca_Nome_X509() As String
        Try
            Dim Loja As New X509Store(StoreName.My, StoreLocation.CurrentUser)
            Loja.Open(OpenFlags.ReadOnly)
            Dim Validos = Loja.Certificates.Find(X509FindType.FindByTimeValid, Now, False)
            Loja.Close()
            For Each Cert As X509Certificate2 In Validos
                If Cert.HasPrivateKey Then Return Cert.Subject
            Next
            MsgBox("Nenhum Certificado Digital Válido Encontrado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' The NFC-e certificate into Ds_Nome_Certificado; False when there is none. A sale keeps the one
    ''' named, or takes the first valid one; with Escolher (the menu Selecionar Certificado Digital)
    ''' the user chooses among the valid ones with a private key in the user's store, as the SAT's
    ''' certificate is chosen (CertificadosSAT): the chosen one goes to Ds_Nome_Certificado and
    ''' Certificado_Digital, and cancelled, the one named before stays.
    ''' </summary>
    Public Function Get_Certificado_NFCe(Optional ByVal Escolher As Boolean = False) As Boolean
        If Not Escolher Then
            If Trim(Ds_Nome_Certificado) = "" Then Ds_Nome_Certificado = Busca_Nome_X509()
            Return Trim(Ds_Nome_Certificado) <> ""
        End If
        Dim Loja As New X509Store(StoreName.My, StoreLocation.CurrentUser)
        Loja.Open(OpenFlags.ReadOnly)
        Dim Validos As New X509Certificate2Collection
        For Each Cert As X509Certificate2 In Loja.Certificates.Find(X509FindType.FindByTimeValid, Now, False)
            If Cert.HasPrivateKey Then Validos.Add(Cert)
        Next
        Loja.Close()
        If Validos.Count = 0 Then
            MsgBox("Nenhum Certificado Digital Válido Encontrado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Return False
        End If
        Dim Escolhidos = Certificados.X509Certificate2UI.SelectFromCollection(Validos, "CERTIFICADO(S) DISPONÍVEL(IS)", "SELECIONE UM CERTIFICADO", X509SelectionFlag.SingleSelection)
        If Escolhidos.Count > 0 Then
            Certificado_Digital = Escolhidos(0)
            Ds_Nome_Certificado = Escolhidos(0).Subject
        End If
        Return Trim(Ds_Nome_Certificado) <> ""
    End Function

    '***** Arquivos *****

    ''' <summary>The unsigned XML file Assinar reads for a kind (0 NF-e, 1/5 cancelamento, 4 CC-e) and name.</summary>
    Private Function Arquivo_Origem(ByVal Nome As String, ByVal Tipo As String) As String
        Select Case Tipo
            Case "1", "5" : Return Pasta & "\NFe\Canceladas\" & Nome & "-ped-can.xml"
            Case "4" : Return Pasta & "\CCe\ID110110" & Nome & ".xml"
            Case Else : Return Pasta & "\NFe\" & Nome & "-nfe.xml"
        End Select
    End Function

    Private Function Arquivo_Assinado(ByVal Nome As String, ByVal Tipo As String, ByVal Destino As String) As String
        Select Case Tipo
            Case "1", "5" : Return Pasta & "\NFe\Canceladas\" & Nome & "-ped-can.xml"
            Case "4" : Return Pasta & "\CCe\" & Destino & "\ID110110" & Nome & ".xml"
            Case Else : Return Pasta & "\NFe\" & Destino & "\" & Nome & "-nfe_sign.xml"
        End Select
    End Function

    ''' <summary>Saves the XML with its declaration, which the files' readers (Gera_XML_Cancelamento_Distribuicao) cut off.</summary>
    Private Shared Sub Salvar(ByVal Documento As XmlDocument, ByVal Caminho As String)
        Directory.CreateDirectory(Path.GetDirectoryName(Caminho))
        If Not TypeOf Documento.FirstChild Is XmlDeclaration Then Documento.InsertBefore(Documento.CreateXmlDeclaration("1.0", "UTF-8", Nothing), Documento.FirstChild)
        Documento.Save(Caminho)
    End Sub

    '***** Assinatura e Validação *****

    ''' <summary>
    ''' Signs the XML of Nome (enveloped, C14N, on the element that holds the Id: infNFe, infEvento,
    ''' infCanc, infInut) with the named certificate and saves it into the folder Destino.
    ''' Returns the signed file, or "" after showing the error.
    ''' </summary>
    Public Function Assinar(ByVal Nome As String, ByVal Tipo As String, ByVal Nome_Certificado As String, ByVal Destino As String) As String
        Try
            Dim Documento As New XmlDocument With {.PreserveWhitespace = True}
            Documento.Load(Arquivo_Origem(Nome, Tipo))
            Assinar_Documento(Documento, Certificado(Nome_Certificado))
            Dim Saida As String = Arquivo_Assinado(Nome, Tipo, Destino)
            Salvar(Documento, Saida)
            Return Saida
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            Return ""
        End Try
    End Function

    Private Shared Sub Assinar_Documento(ByVal Documento As XmlDocument, ByVal Cert As X509Certificate2)
        For Each Nome As String In {"infNFe", "infEvento", "infCanc", "infInut"}
            Dim Lista As XmlNodeList = Documento.GetElementsByTagName(Nome)
            For Each No As XmlElement In Lista
                ' The NF-e's signature schema fixes RSA-SHA1 and a SHA1 digest.
                Dim Assinatura As New SignedXml(Documento) With {.SigningKey = Cert.PrivateKey}
                Assinatura.SignedInfo.SignatureMethod = SignedXml.XmlDsigRSASHA1Url
                Dim Referencia As New Reference("#" & No.GetAttribute("Id")) With {.DigestMethod = SignedXml.XmlDsigSHA1Url}
                Referencia.AddTransform(New XmlDsigEnvelopedSignatureTransform())
                Referencia.AddTransform(New XmlDsigC14NTransform())
                Assinatura.AddReference(Referencia)
                Dim Info As New KeyInfo()
                Info.AddClause(New KeyInfoX509Data(Cert))
                Assinatura.KeyInfo = Info
                Assinatura.ComputeSignature()
                No.ParentNode.AppendChild(Documento.ImportNode(Assinatura.GetXml(), True))
            Next
            If Lista.Count > 0 Then Exit For
        Next
    End Sub

    ''' <summary>Schema file of an NF-e document kind ("nfe" → NFe\Schemas\nfe_v&lt;versão&gt;.xsd).</summary>
    Public Function GetSchemaNFe(ByVal Tipo As String) As String
        Dim Versao As String = Strings.Right(frm_Principal.st_Versao_NFE.Text, 4)
        Return Pasta & "\NFe\Schemas\" & Tipo & "_v" & Versao & ".xsd"
    End Function

    ''' <summary>Validates a file against a schema (and the schemas it includes from its folder); False with the message on the first error.</summary>
    Public Function ValidaXml(ByVal Arquivo As String, ByVal Schema As String) As Boolean
        Try
            Dim Config As New XmlReaderSettings With {.ValidationType = ValidationType.Schema}
            Config.Schemas.Add(NS_NFE, Schema)
            Using Leitor As XmlReader = XmlReader.Create(Arquivo, Config)
                While Leitor.Read()
                End While
            End Using
            Return True
        Catch ex As Exception
            MsgBox("Erro na Validação do Arquivo XML:" & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Return False
        End Try
    End Function

    '***** Gravação e Leitura dos Arquivos no Banco (TBL_ARMAZENAMENTO_ARQUIVOS, por chave de acesso) *****

    Private Shared Sub Gravar_Arquivo(ByVal Chave As String, ByVal Caminho As String, ByVal Campo As String)
        If Not File.Exists(Caminho) Then Exit Sub
        Dim Rs As New ADODB.Recordset
        Rs.Open(Comando("SELECT * FROM DBO.TBL_ARMAZENAMENTO_ARQUIVOS WHERE (NR_CHAVE_ACESSO = ?)", Chave), , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
        If Rs.EOF Then
            Rs.AddNew()
            Rs.Fields("NR_CHAVE_ACESSO").Value = Chave
        End If
        Rs.Fields(Campo).Value = File.ReadAllBytes(Caminho)
        Rs.Fields("DT_ATUALIZACAO").Value = Now
        Rs.Update()
        Rs.Close()
    End Sub

    Private Shared Function Ler_Arquivo(ByVal Chave As String, ByVal Campo As String, ByVal Caminho As String) As Boolean
        Dim Rs As New ADODB.Recordset
        Rs.Open(Comando("SELECT " & Campo & " FROM DBO.TBL_ARMAZENAMENTO_ARQUIVOS WHERE (NR_CHAVE_ACESSO = ?)", Chave))
        Dim Achou As Boolean = Not Rs.EOF AndAlso Not IsDBNull(Rs.Fields(Campo).Value)
        If Achou Then
            Directory.CreateDirectory(Path.GetDirectoryName(Caminho))
            File.WriteAllBytes(Caminho, Rs.Fields(Campo).Value)
        End If
        Rs.Close()
        Return Achou
    End Function

    ''' <summary>Stores the XML file of the document (key Chave) in the database; a correction letter's (Tipo 4 a note's, 5 an other note's) on the letter's row Codigo, where its e-mail reads it.</summary>
    Public Sub Grava_XML_DataBase(ByVal Codigo As Long, ByVal Chave As String, ByVal Caminho As String, ByVal Tipo As Integer)
        Try
            If Tipo = 4 OrElse Tipo = 5 Then
                Dim Rs As New ADODB.Recordset
                Rs.Open(Comando("SELECT CD_ID, IM_XML FROM DBO." & If(Tipo = 4, "TBL_NOTAS_FATURAMENTO", "TBL_NOTAS_EMITIDAS") & "_CARTA_CORRECAO WHERE (CD_ID = ?)", Codigo), , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                If Not Rs.EOF AndAlso File.Exists(Caminho) Then Rs.Fields("IM_XML").Value = File.ReadAllBytes(Caminho) : Rs.Update()
                Rs.Close() : Exit Sub
            End If
            Gravar_Arquivo(Chave, Caminho, "IM_XML")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>Stores the cancellation XML of the document (key Chave) in the database.</summary>
    Public Sub Grava_XML_Cancelamento_Database(ByVal Codigo As Long, ByVal Chave As String, ByVal Caminho As String, Optional ByVal Tipo As Integer = 0)
        Try
            Gravar_Arquivo(Chave, Caminho, "IM_XML_CANCELAMENTO")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the stored XML of the key into Diretorio\Arquivos\&lt;chave&gt;-nfe_sign.xml (the application
    ''' folder when Diretorio is empty), where the DANFE reads it; Visualizar opens it.
    ''' </summary>
    Public Sub Abrir_XML(ByVal Codigo As Long, ByVal Chave As String, ByVal Tipo As Integer, ByVal Visualizar As Boolean, ByVal Diretorio As String)
        Try
            Dim Caminho As String = If(Trim(Diretorio) = "", Pasta, Diretorio) & "\Arquivos\" & Chave & "-nfe_sign.xml"
            ' The files' management windows (Tipo 3 NFC-e, 4 SAT) hand their selection's row (CD_ID), which holds the receipt's XML.
            If Tipo = 3 OrElse Tipo = 4 Then
                Dim Rs As New ADODB.Recordset
                Rs.Open(Comando("SELECT IM_XML FROM DBO." & If(Tipo = 3, "TMP_NFE_DISTRIBUICAO", "TMP_SAT_DISTRIBUICAO") & " WHERE CD_ID = ?", Codigo))
                If Not Rs.EOF AndAlso Trim(Rs.Fields("IM_XML").Value & "") <> "" Then
                    Directory.CreateDirectory(Path.GetDirectoryName(Caminho))
                    File.WriteAllText(Caminho, Rs.Fields("IM_XML").Value)
                    Rs.Close()
                    If Visualizar Then Process.Start(Caminho)
                    Exit Sub
                End If
                Rs.Close()
            End If
            If Ler_Arquivo(Chave, "IM_XML", Caminho) AndAlso Visualizar Then Process.Start(Caminho)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>Writes the stored cancellation XML of the key into NFe\Canceladas\&lt;chave&gt;-ped-can.xml.</summary>
    Public Sub Abrir_XML_Cancelamento(ByVal Codigo As Long, ByVal Chave As String, ByVal Tipo As Integer, ByVal Visualizar As Boolean)
        Try
            Dim Caminho As String = Pasta & "\NFe\Canceladas\" & Chave & "-ped-can.xml"
            If Ler_Arquivo(Chave, "IM_XML_CANCELAMENTO", Caminho) AndAlso Visualizar Then Process.Start(Caminho)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>The stored XML of the NFC-e of sale Cod_Pdv (key from TBL_PDV).</summary>
    Public Sub Abrir_XML_NFCe(ByVal Cod_Pdv As Long, ByVal Tipo As Integer, ByVal Visualizar As Boolean)
        Dim Chave As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CHAVE_NFE", "TBL_PDV", "CD_PDV = " & Cod_Pdv, "", "", False) & ""
        Abrir_XML(Cod_Pdv, Chave, 5, Visualizar, "")
    End Sub

    '***** Imagens do DANFE *****

    ''' <summary>Code 128 barcode of the 44-digit NF-e key.</summary>
    Public Sub Gera_Codigo_BarraNFE(ByVal Chave As String, ByVal Caminho As String)
        Gera_Codigo_Barra_SAT(Chave, Caminho)
    End Sub

    ''' <summary>QR code of an authorised NFC-e: the query text with its key.</summary>
    Public Sub GerarQrCodeNormal(ByVal Chave As String, ByVal Caminho As String)
        Try
            Gravar_Imagem(ZXing.BarcodeFormat.QR_CODE, Chave, 300, 300, Caminho)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' QR code of an NFC-e in contingency: a sale marked so (NR_TIPO_NFE 9) with no key yet is issued offline now (XML_NFCe, its
    ''' key, signed XML and QR code kept on the sale, the DANFE being printed taking the key); then
    ''' the key stored for the sale, or its code.
    ''' </summary>
    Public Sub GerarQrCodeContingencia(ByVal Cod_Pdv As Long, ByVal Caminho As String)
        Dim Chave As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CHAVE_NFE", "TBL_PDV", "CD_PDV = " & Cod_Pdv, "", "", False) & ""
        If Trim(Chave) = "" AndAlso Val(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_TIPO_NFE", "TBL_PDV", "CD_PDV = " & Cod_Pdv, "", "", False) & "") = 9 Then
            XML_NFCe(New nMivorio_NFe.nMivorio_NFe, Cod_Pdv, True, NR_TOKEN, NR_TOKEN_CSC, 0, False)
            Chave = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CHAVE_NFE", "TBL_PDV", "CD_PDV = " & Cod_Pdv, "", "", False) & ""
            If Trim(Chave) <> "" Then Comando("UPDATE DBO.TMP_NFE_DANFE SET NR_CHAVE_NFE = ? WHERE CD_LANCAMENTO = ? AND CD_USUARIO = ?", Chave, Cod_Pdv, CLng(Val(Codigo_Usuario))).Execute()
        End If
        GerarQrCodeNormal(If(Trim(Chave) = "", CStr(Cod_Pdv), Chave), Caminho)
    End Sub

    '***** XML dos Eventos *****

    ''' <summary>Table, key and status-text column of the document kind.</summary>
    Private Function Documento_Origem(ByVal Tipo As Integer) As String()
        Select Case Tipo
            Case 1 : Return {"TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO", "DS_STATUS_NFE_RETORNO"}
            Case 5 : Return {"TBL_PDV", "CD_PDV", "DS_STATUS_RETORNO_NFE"}
            Case Else : Return {"TBL_NOTAS_EMITIDAS", "CD_NOTA", "DS_STATUS_NFE_RETORNO"}
        End Select
    End Function

    Private Function Campo_Documento(ByVal Tipo As Integer, ByVal Campo As String, ByVal Chave As String) As String
        Dim Origem() As String = Documento_Origem(Tipo)
        Return Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Campo, Origem(0), "NR_CHAVE_NFE = '" & Replace(Chave, "'", "''") & "'", "", "", False) & ""
    End Function

    Private Shared Function Ambiente() As String
        Return If(Trim(Busca_Campo_Tabela("Ambiente", "", "NR_AMBIENTE_NFE", "TBL_NFE_CONFIGURACOES", "CD_EMPRESA = " & Codigo_Empresa, "", "", False) & "") = "1", "1", "2")
    End Function

    ''' <summary>The envEvento of one event of the key (110111 cancelamento, 110110 carta de correção).</summary>
    Private Function XML_Evento(ByVal Chave As String, ByVal Tipo_Evento As String, ByVal Sequencia As Integer, ByVal Detalhe As String, ByVal Caminho As String) As XmlDocument
        Dim Id As String = "ID" & Tipo_Evento & Chave & Format(Sequencia, "00")
        Dim CNPJ As String = Mid(Chave, 7, 14)
        Dim Texto As String = "<envEvento xmlns=""" & NS_NFE & """ versao=""1.00""><idLote>1</idLote><evento versao=""1.00""><infEvento Id=""" & Id & """>" &
            "<cOrgao>" & Mid(Chave, 1, 2) & "</cOrgao><tpAmb>" & Ambiente() & "</tpAmb><CNPJ>" & CNPJ & "</CNPJ><chNFe>" & Chave & "</chNFe>" &
            "<dhEvento>" & Now.ToString("yyyy-MM-ddTHH:mm:sszzz") & "</dhEvento><tpEvento>" & Tipo_Evento & "</tpEvento><nSeqEvento>" & Sequencia & "</nSeqEvento>" &
            "<verEvento>1.00</verEvento><detEvento versao=""1.00"">" & Detalhe & "</detEvento></infEvento></evento></envEvento>"
        Dim Documento As New XmlDocument With {.PreserveWhitespace = True}
        Documento.LoadXml(Texto)
        Salvar(Documento, Caminho)
        Return Documento
    End Function

    Private Shared Function Texto_Xml(ByVal Valor As String) As String
        Return System.Security.SecurityElement.Escape(Trim(Valor & ""))
    End Function

    ''' <summary>The cancellation event of the key with the authorisation protocol and the reason stored for the document.</summary>
    Public Sub XML_Cancelamento_Evento(ByVal Codigo As Long, ByVal Chave As String, ByVal Tipo As Integer)
        Try
            Dim Protocolo As String = Campo_Documento(Tipo, "NR_PROTOCOLO_NFE", Chave)
            Dim Motivo As String = Campo_Documento(Tipo, "DS_MOTIVO_CANCELAMENTO", Chave)
            If Trim(Motivo).Length < 15 Then Motivo = "Cancelamento do documento fiscal a pedido do emitente"
            XML_Evento(Chave, "110111", 1, "<descEvento>Cancelamento</descEvento><nProt>" & Texto_Xml(Protocolo) & "</nProt><xJust>" & Texto_Xml(Motivo) & "</xJust>",
                       Pasta & "\NFe\Canceladas\" & Chave & "-ped-can.xml")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>The cancellation request of the key as the older layout (cancNFe) asked it.</summary>
    Public Sub XML_Cancelamento(ByVal Chave As String, ByVal Tipo As Integer)
        Try
            Dim Protocolo As String = Campo_Documento(Tipo, "NR_PROTOCOLO_NFE", Chave)
            Dim Motivo As String = Campo_Documento(Tipo, "DS_MOTIVO_CANCELAMENTO", Chave)
            Dim Documento As New XmlDocument With {.PreserveWhitespace = True}
            Documento.LoadXml("<cancNFe xmlns=""" & NS_NFE & """ versao=""2.00""><infCanc Id=""ID" & Chave & """><tpAmb>" & Ambiente() & "</tpAmb><xServ>CANCELAR</xServ>" &
                              "<chNFe>" & Chave & "</chNFe><nProt>" & Texto_Xml(Protocolo) & "</nProt><xJust>" & Texto_Xml(Motivo) & "</xJust></infCanc></cancNFe>")
            Salvar(Documento, Pasta & "\NFe\Canceladas\" & Chave & "-ped-can.xml")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    Public Sub XML_Cancelamento_2(ByVal Chave As String, ByVal Tipo As Integer)
        XML_Cancelamento(Chave, Tipo)
    End Sub

    ''' <summary>
    ''' The correction letter Item of a note: Chave is the event's name as the windows give it, the
    ''' note's 44-digit key followed by the item as two digits (the event's sequence).
    ''' </summary>
    Private Sub XML_Carta_Correcao(ByVal Tabela As String, ByVal Lancamento As String, ByVal Chave As String, ByVal Item As String)
        Try
            ' The correction the window saved, by its note's key (CD_NOTA for other notes) and CD_ITEM.
            Dim Correcao As String = Busca_Campo_Tabela("XML_Carta_Correcao", "", "DS_CORRECAO", Tabela, If(Tabela = "TBL_NOTAS_EMITIDAS_CARTA_CORRECAO", "CD_NOTA", "CD_LANCAMENTO") & " = " & Val(Lancamento) & " AND CD_ITEM = " & Val(Item), "", "", False) & ""
            XML_Evento(Strings.Left(Chave, 44), "110110", Math.Max(1, CInt(Val(Item))),
                       "<descEvento>Carta de Correcao</descEvento><xCorrecao>" & Texto_Xml(Correcao) & "</xCorrecao><xCondUso>A Carta de Correcao e disciplinada pelo paragrafo 1o-A do art. 7o do Convenio S/N, de 15 de dezembro de 1970 e pode ser utilizada para regularizacao de erro ocorrido na emissao de documento fiscal, desde que o erro nao esteja relacionado com: I - as variaveis que determinam o valor do imposto tais como: base de calculo, aliquota, diferenca de preco, quantidade, valor da operacao ou da prestacao; II - a correcao de dados cadastrais que implique mudanca do remetente ou do destinatario; III - a data de emissao ou de saida.</xCondUso>",
                       Pasta & "\CCe\ID110110" & Chave & ".xml")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    Public Sub XML_Carta_Correcao_Faturamento(ByVal Lancamento As String, ByVal Chave As String, ByVal Item As String)
        XML_Carta_Correcao("TBL_NOTAS_FATURAMENTO_CARTA_CORRECAO", Lancamento, Chave, Item)
    End Sub

    Public Sub XML_Carta_Correcao_Outras_Notas(ByVal Lancamento As String, ByVal Chave As String, ByVal Item As String)
        XML_Carta_Correcao("TBL_NOTAS_EMITIDAS_CARTA_CORRECAO", Lancamento, Chave, Item)
    End Sub

    '***** Web Services da SEFAZ *****

    ''' <summary>URL of a SEFAZ service configured for the branch or its whole company (the row whose URL names the service, else the branch's URL).</summary>
    Public Function WS_Endereco(ByVal Servico As String) As String
        Dim Filtro As String = "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Val(Codigo_Filial)
        Dim Url As String = Busca_Campo_Tabela("WS_Endereco", "", "DS_URL", "TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE", "CD_EMPRESA = " & Codigo_Empresa & " AND COALESCE(CD_FILIAL, " & Val(Codigo_Filial) & ") = " & Val(Codigo_Filial) & " AND DS_URL LIKE '%" & Replace(Servico, "'", "''") & "%'", "", "", False) & ""
        If Trim(Url) = "" Then Url = Busca_Campo_Tabela("WS_Endereco", "", "DS_URL", "TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE", Filtro, "", "", False) & ""
        Return Trim(Url)
    End Function

    ''' <summary>URL of the service in contingency (SCAN/SVC, tpEmis 3, 6 or 7): the configured row that names both.</summary>
    Public Function WS_Endereco_SCAN(ByVal Tipo_Emissao As String, ByVal Servico As String) As String
        Dim Contingencia As String = If(Tipo_Emissao = "6", "SVC-AN", If(Tipo_Emissao = "7", "SVC-RS", "SCAN"))
        Dim Url As String = Busca_Campo_Tabela("WS_Endereco_SCAN", "", "DS_URL", "TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE", "CD_EMPRESA = " & Codigo_Empresa & " AND DS_URL LIKE '%" & Contingencia & "%' AND DS_URL LIKE '%" & Replace(Servico, "'", "''") & "%'", "", "", False) & ""
        Return If(Trim(Url) = "", WS_Endereco(Servico), Trim(Url))
    End Function

    ''' <summary>
    ''' Posts the message inside a SOAP 1.2 envelope to the service with the client certificate and
    ''' returns the body of the answer; saves it beside the request (NFe\Retorno\&lt;nome&gt;-&lt;servico&gt;.xml).
    ''' </summary>
    Private Function Enviar(ByVal Nome_Certificado As String, ByVal Url As String, ByVal Servico As String, ByVal Mensagem As String, ByVal Nome As String) As XmlDocument
        If Trim(Url) = "" Then Throw New Exception("Endereço do Web Service " & Servico & " não Configurado.")
        Dim Envelope As String = "<?xml version=""1.0"" encoding=""utf-8""?><soap12:Envelope xmlns:soap12=""http://www.w3.org/2003/05/soap-envelope""><soap12:Body>" &
                                 "<nfeDadosMsg xmlns=""http://www.portalfiscal.inf.br/nfe/wsdl/" & Servico & """>" & Mensagem & "</nfeDadosMsg></soap12:Body></soap12:Envelope>"
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Dim Pedido As HttpWebRequest = CType(WebRequest.Create(Url), HttpWebRequest)
        Pedido.Method = "POST"
        Pedido.ContentType = "application/soap+xml; charset=utf-8"
        Pedido.ClientCertificates.Add(Certificado(Nome_Certificado))
        Dim Bytes() As Byte = Text.Encoding.UTF8.GetBytes(Envelope)
        Using Corpo As Stream = Pedido.GetRequestStream()
            Corpo.Write(Bytes, 0, Bytes.Length)
        End Using
        Dim Resposta As New XmlDocument
        Using Retorno As WebResponse = Pedido.GetResponse(), Leitor As New StreamReader(Retorno.GetResponseStream())
            Resposta.LoadXml(Leitor.ReadToEnd())
        End Using
        Dim Resultado As New XmlDocument
        Dim No As XmlNode = Resposta.GetElementsByTagName("nfeResultMsg").Cast(Of XmlNode).FirstOrDefault()
        Resultado.LoadXml(If(No Is Nothing, Resposta.OuterXml, No.InnerXml))
        Salvar(Resultado, Pasta & "\NFe\Retorno\" & Nome & "-" & Servico & ".xml")
        Return Resultado
    End Function

    Private Shared Function Valor(ByVal Documento As XmlDocument, ByVal Tag As String) As String
        Dim Lista As XmlNodeList = Documento.GetElementsByTagName(Tag)
        Return If(Lista.Count = 0, "", Lista(Lista.Count - 1).InnerText)
    End Function

    Private Shared Function Corpo_Sem_Declaracao(ByVal Caminho As String) As String
        Dim Documento As New XmlDocument With {.PreserveWhitespace = True}
        Documento.Load(Caminho)
        Return Documento.DocumentElement.OuterXml
    End Function

    ''' <summary>Writes the answer's status (cStat : xMotivo), protocol and date into the document row of the key.</summary>
    Private Sub Atualizar_Status(ByVal Chave As String, ByVal Tipo As Integer, ByVal Resultado As XmlDocument, ByVal Campo_Protocolo As String)
        Dim Origem() As String = Documento_Origem(Tipo)
        Dim Comando As New ADODB.Command With {.ActiveConnection = CnBanco,
            .CommandText = "UPDATE DBO." & Origem(0) & " SET CD_STATUS_NFE_RETORNO = ?, " & Origem(2) & " = ?" &
                           If(Valor(Resultado, "nProt") = "", "", ", " & Campo_Protocolo & " = ?") & " WHERE NR_CHAVE_NFE = ?"}
        Comando.Parameters.Append(Comando.CreateParameter("cStat", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 10, Valor(Resultado, "cStat")))
        Comando.Parameters.Append(Comando.CreateParameter("xMotivo", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Valor(Resultado, "xMotivo")))
        If Valor(Resultado, "nProt") <> "" Then Comando.Parameters.Append(Comando.CreateParameter("nProt", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 20, Valor(Resultado, "nProt")))
        Comando.Parameters.Append(Comando.CreateParameter("chave", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 44, Chave))
        Comando.Execute()
        frm_Principal.st_Status.Text = Valor(Resultado, "cStat") & " - " & Valor(Resultado, "xMotivo")
    End Sub

    ''' <summary>An authorisation (protNFe with its protocol) kept on the note of the key: its time, application version, digest and environment, which the note's distribution file (nfeProc) carries.</summary>
    Private Sub Guardar_Protocolo(ByVal Chave As String, ByVal Tipo As Integer, ByVal Resultado As XmlDocument)
        If Valor(Resultado, "nProt") = "" OrElse Resultado.GetElementsByTagName("protNFe").Count = 0 Then Exit Sub
        Comando("UPDATE DBO." & Documento_Origem(Tipo)(0) & " SET DT_PROTOCOLO_NFE = ?, DS_VERSAO_NFE = ?, DS_DIGEST_VALUE_NFE = ?, NR_AMBIENTE_NFE = ? WHERE NR_CHAVE_NFE = ?",
                If(Valor(Resultado, "dhRecbto") = "", DBNull.Value, CObj(Valor(Resultado, "dhRecbto"))), Valor(Resultado, "verAplic"), Valor(Resultado, "digVal"), CLng(Val(Valor(Resultado, "tpAmb"))), Chave).Execute()
    End Sub

    Private Sub Executar(ByVal Acao As Action)
        Try
            Acao()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: Web Service NF-e", "", Nothing)
        End Try
    End Sub

    ''' <summary>Sends the signed NF-e of the key (NFe\Assinadas) in a lot (NFeAutorizacao4) and keeps the receipt number.</summary>
    Public Sub WsEnviarNfe(ByVal Nome_Certificado As String, ByVal Url As String, ByVal Chave As String, ByVal Tipo As Integer)
        Executar(Sub()
                     Dim Lote As String = "<enviNFe xmlns=""" & NS_NFE & """ versao=""4.00""><idLote>" & Now.ToString("yyMMddHHmmss") & "</idLote><indSinc>0</indSinc>" &
                                          Corpo_Sem_Declaracao(Pasta & "\NFe\Assinadas\" & Chave & "-nfe_sign.xml") & "</enviNFe>"
                     Dim Resultado As XmlDocument = Enviar(Nome_Certificado, Url, "NFeAutorizacao4", Lote, Chave)
                     Atualizar_Status(Chave, Tipo, Resultado, "NR_PROTOCOLO_NFE")
                     If Valor(Resultado, "nRec") <> "" Then Comando("UPDATE DBO." & Documento_Origem(Tipo)(0) & " SET NR_RECIBO_NFE = ? WHERE NR_CHAVE_NFE = ?", Valor(Resultado, "nRec"), Chave).Execute()
                 End Sub)
    End Sub

    ''' <summary>Asks the result of the lot sent for the key (NFeRetAutorizacao4) and stores the status and protocol.</summary>
    Public Sub WsRetornoEnvioNfe(ByVal Nome_Certificado As String, ByVal Url As String, ByVal Chave As String, ByVal Tipo As Integer, Optional ByVal Recepcao_Eventos As Object = Nothing)
        Executar(Sub()
                     Dim Recibo As String = Campo_Documento(Tipo, "NR_RECIBO_NFE", Chave)
                     Dim Resultado As XmlDocument = Enviar(Nome_Certificado, Url, "NFeRetAutorizacao4",
                         "<consReciNFe xmlns=""" & NS_NFE & """ versao=""4.00""><tpAmb>" & Ambiente() & "</tpAmb><nRec>" & Texto_Xml(Recibo) & "</nRec></consReciNFe>", Chave)
                     Atualizar_Status(Chave, Tipo, Resultado, "NR_PROTOCOLO_NFE")
                     Guardar_Protocolo(Chave, Tipo, Resultado)
                 End Sub)
    End Sub

    ''' <summary>Asks the situation of the key (NFeConsultaProtocolo4) and stores it.</summary>
    Public Sub WsConsultaRetornoEnvioNfe(ByVal Nome_Certificado As String, ByVal Url As String, ByVal Chave As String, ByVal Tipo As Integer, Optional ByVal Recepcao_Eventos As Object = Nothing)
        Executar(Sub()
                     Dim Resultado As XmlDocument = Enviar(Nome_Certificado, Url, "NFeConsultaProtocolo4",
                         "<consSitNFe xmlns=""" & NS_NFE & """ versao=""4.00""><tpAmb>" & Ambiente() & "</tpAmb><xServ>CONSULTAR</xServ><chNFe>" & Chave & "</chNFe></consSitNFe>", Chave)
                     Atualizar_Status(Chave, Tipo, Resultado, "NR_PROTOCOLO_NFE")
                 End Sub)
    End Sub

    Public Sub WS_Consulta_Rapida(ByVal Nome_Certificado As String, ByVal Url As String, ByVal Chave As String, ByVal Tipo As Integer)
        WsConsultaRetornoEnvioNfe(Nome_Certificado, Url, Chave, Tipo)
    End Sub

    Private Sub Enviar_Evento(ByVal Nome_Certificado As String, ByVal Url As String, ByVal Chave As String, ByVal Tipo As Integer, ByVal Caminho As String, ByVal Campo_Protocolo As String)
        Executar(Sub()
                     Dim Resultado As XmlDocument = Enviar(Nome_Certificado, Url, "NFeRecepcaoEvento4", Corpo_Sem_Declaracao(Caminho), Chave)
                     Atualizar_Status(Chave, Tipo, Resultado, Campo_Protocolo)
                 End Sub)
    End Sub

    ''' <summary>Sends the signed cancellation event of the key (NFe\Canceladas).</summary>
    Public Sub WS_Cancelamento_NFE_Evento(ByVal Nome_Certificado As String, ByVal Url As String, ByVal Chave As String, ByVal Tipo As Integer)
        Enviar_Evento(Nome_Certificado, Url, Chave, Tipo, Pasta & "\NFe\Canceladas\" & Chave & "-ped-can.xml", "NR_PROTOCOLO_NFE_CANCELAMENTO")
    End Sub

    Public Sub WS_Cancelamento_NFE(ByVal Nome_Certificado As String, ByVal Url As String, ByVal Chave As String, ByVal Tipo As Integer)
        Enviar_Evento(Nome_Certificado, Url, Chave, Tipo, Pasta & "\NFe\Canceladas\" & Chave & "-ped-can.xml", "NR_PROTOCOLO_NFE_CANCELAMENTO")
    End Sub

    Public Sub WS_Cancelamento_NFE_2(ByVal Nome_Certificado As String, ByVal Url As String, ByVal Chave As String, ByVal Tipo As Integer)
        WS_Cancelamento_NFE(Nome_Certificado, Url, Chave, Tipo)
    End Sub

    ''' <summary>
    ''' Sends the signed correction letter Chave (the note's key and the item, CCe\Assinadas); the
    ''' answer goes to the letter's row (status, text, protocol, environment, version, time registered) and its protocol to the note.
    ''' </summary>
    Public Sub WS_EnviarCCE(ByVal Nome_Certificado As String, ByVal Url As String, ByVal Chave As String, ByVal Tipo As Integer)
        Executar(Sub()
                     Dim Resultado As XmlDocument = Enviar(Nome_Certificado, Url, "NFeRecepcaoEvento4", Corpo_Sem_Declaracao(Pasta & "\CCe\Assinadas\ID110110" & Chave & ".xml"), Chave)
                     Dim Origem() As String = Documento_Origem(Tipo), Nota As String = Strings.Left(Chave, 44)
                     Comando("UPDATE DBO." & Origem(0) & "_CARTA_CORRECAO SET CD_STATUS_RETORNO_CCE = ?, DS_STATUS_RETORNO_CCE = ?, NR_PROTOCOLO_CCE = ?, NR_AMBIENTE_CCE = ?, DS_VERSAO_CCE = ?, DT_PROTOCOLO_CCE = ? WHERE CD_ITEM = ? AND " & Origem(1) & " = (SELECT " & Origem(1) & " FROM DBO." & Origem(0) & " WHERE NR_CHAVE_NFE = ?)",
                             Valor(Resultado, "cStat"), Valor(Resultado, "xMotivo"), Valor(Resultado, "nProt"), Valor(Resultado, "tpAmb"), Valor(Resultado, "verAplic"),
                             If(Valor(Resultado, "dhRegEvento") = "", DBNull.Value, CObj(Valor(Resultado, "dhRegEvento"))), CLng(Val(Mid(Chave, 45))), Nota).Execute()
                     If Valor(Resultado, "nProt") <> "" Then Comando("UPDATE DBO." & Origem(0) & " SET NR_PROTOCOLO_CCE = ? WHERE NR_CHAVE_NFE = ?", Valor(Resultado, "nProt"), Nota).Execute()
                     frm_Principal.st_Status.Text = Valor(Resultado, "cStat") & " - " & Valor(Resultado, "xMotivo")
                 End Sub)
    End Sub

    '***** NFC-e *****

    ''' <summary>
    ''' Voids the NFC-e number range of TBL_NFCE_INUTILIZADAS row Codigo: builds inutNFe, signs it with
    ''' the NFC-e certificate, sends it (NFeInutilizacao4) and leaves the answer in Servico.Util.Validacoes.
    ''' </summary>
    Public Sub XML_NFCe_Inutilizacao(ByVal Servico As nMivorio_NFe.nMivorio_NFe, ByVal Codigo As Long)
        Try
            Dim Rs As New ADODB.Recordset
            Rs.Open(Comando("SELECT DS_JUSTIFICATIVA, DS_MODELO, DS_SERIE, NR_ANO, NR_INICIAL, NR_FINAL FROM DBO.TBL_NFCE_INUTILIZADAS WHERE (CD_INUTILIZACAO = ?)", Codigo))
            If Rs.EOF Then Rs.Close() : Exit Sub
            Dim CNPJ As String = New String((Busca_Campo_Tabela("XML_NFCe_Inutilizacao", "", "NR_CNPJCPF", "TBL_EMPRESAS", "CD_EMPRESA = " & Codigo_Empresa, "", "", False) & "").Where(AddressOf Char.IsDigit).ToArray())
            Dim cUF As String = UF_N(frm_Principal.st_UF.Text)
            Dim Ano As String = Strings.Right(Rs.Fields("NR_ANO").Value & "", 2)
            Dim Modelo As String = If(Trim(Rs.Fields("DS_MODELO").Value & "") = "", "65", Trim(Rs.Fields("DS_MODELO").Value & ""))
            Dim Serie As String = CStr(Val(Rs.Fields("DS_SERIE").Value & ""))
            Dim Inicial As String = CStr(Val(Rs.Fields("NR_INICIAL").Value & "")), Final As String = CStr(Val(Rs.Fields("NR_FINAL").Value & ""))
            Dim Id As String = "ID" & cUF & Ano & CNPJ.PadLeft(14, "0"c) & Modelo & Serie.PadLeft(3, "0"c) & Inicial.PadLeft(9, "0"c) & Final.PadLeft(9, "0"c)
            Dim Documento As New XmlDocument With {.PreserveWhitespace = True}
            Documento.LoadXml("<inutNFe xmlns=""" & NS_NFE & """ versao=""4.00""><infInut Id=""" & Id & """><tpAmb>" & Ambiente() & "</tpAmb><xServ>INUTILIZAR</xServ>" &
                              "<cUF>" & cUF & "</cUF><ano>" & Ano & "</ano><CNPJ>" & CNPJ & "</CNPJ><mod>" & Modelo & "</mod><serie>" & Serie & "</serie>" &
                              "<nNFIni>" & Inicial & "</nNFIni><nNFFin>" & Final & "</nNFFin><xJust>" & Texto_Xml(Rs.Fields("DS_JUSTIFICATIVA").Value & "") & "</xJust></infInut></inutNFe>")
            Rs.Close()
            If Not Get_Certificado_NFCe() Then Exit Sub
            Assinar_Documento(Documento, Certificado(Ds_Nome_Certificado))
            Salvar(Documento, Pasta & "\NFe\Inutilizadas\" & Id & "-ped-inu.xml")
            Dim Resultado As XmlDocument = Enviar(Ds_Nome_Certificado, WS_Endereco("NfeInutilizacao"), "NFeInutilizacao4", Documento.DocumentElement.OuterXml, Id)
            With Servico.Util.Validacoes
                .Retorno_Protocolo.cStat = Valor(Resultado, "cStat")
                .Retorno_Protocolo.Mensagem_Retorno = Valor(Resultado, "xMotivo")
                .Sucesso_Solicitacao = .Retorno_Protocolo.cStat = "102"
            End With
            If Servico.Util.Validacoes.Sucesso_Solicitacao Then
                Comando("UPDATE DBO.TBL_NFCE_INUTILIZADAS SET NR_PROTOCOLO = ? WHERE (CD_INUTILIZACAO = ?)", Valor(Resultado, "nProt"), Codigo).Execute()
            End If
            MsgBox(Valor(Resultado, "cStat") & " - " & Valor(Resultado, "xMotivo"), MsgBoxStyle.Information, My.Application.Info.Title)
        Catch ex As Exception
            Servico.Util.Validacoes.Sucesso_Solicitacao = False
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>A command on CnBanco for Sql with its "?" marks taken, in order, from Valores.</summary>
    Private Shared Function Comando(ByVal Sql As String, ByVal ParamArray Valores() As Object) As ADODB.Command
        Dim Cmd As New ADODB.Command With {.ActiveConnection = CnBanco, .CommandText = Sql}
        For Each Valor As Object In Valores
            Cmd.Parameters.Append(Cmd.CreateParameter("", If(TypeOf Valor Is String, ADODB.DataTypeEnum.adVarChar, ADODB.DataTypeEnum.adBigInt), ADODB.ParameterDirectionEnum.adParamInput, 255, Valor))
        Next
        Return Cmd
    End Function

    Private Shared Function Digitos(ByVal Valor As Object) As String
        Return New String(CStr(Valor & "").Where(AddressOf Char.IsDigit).ToArray())
    End Function

    ' A field's value as the program reads it (Valor_Campo): the number itself, not its text, whose
    ' decimal comma Val would stop at.
    Private Shared Function Valor_Campo(ByVal Valor As Object) As Decimal
        If Valor Is Nothing OrElse IsDBNull(Valor) OrElse Trim(Valor & "") = "" Then Return 0
        Return CDec(Valor)
    End Function

    Private Shared Function Decimal_Xml(ByVal Valor As Object, ByVal Casas As Integer) As String
        Return Valor_Campo(Valor).ToString("F" & Casas, Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Shared Function CNPJ_Emitente() As String
        Return Digitos(Busca_Campo_Tabela("CNPJ_Emitente", "", "NR_CPFCNPJ", "SEL_EMPRESAS_FILIAIS", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False))
    End Function

    ''' <summary>The address group (enderEmit, enderDest) of an entity, in layout 4.00's order, from its row and its city.</summary>
    Private Shared Function Endereco(ByVal Grupo As String, ByVal Entidade As Long) As String
        Dim Rs As New ADODB.Recordset
        Rs.Open(Comando("SELECT E.DS_ENDERECO, E.NR_NUMERO, E.DS_COMPLEMENTO, E.DS_BAIRRO, C.CD_RAIS, C.DS_CIDADE, C.DS_UF, E.NR_CEP FROM DBO.TBL_ENTIDADES E LEFT JOIN DBO.TBL_ENDERECO_CIDADES C ON C.CD_CIDADE = E.CD_CIDADE WHERE E.CD_ENTIDADE = ?", Entidade))
        Dim Campo As Func(Of String, String) = Function(Nome) Texto_Xml(Rs.Fields(Nome).Value & "")
        Dim Texto As String = If(Rs.EOF, "", "<" & Grupo & "><xLgr>" & Campo("DS_ENDERECO") & "</xLgr><nro>" & If(Campo("NR_NUMERO") = "", "SN", Campo("NR_NUMERO")) & "</nro>" &
            If(Campo("DS_COMPLEMENTO") = "", "", "<xCpl>" & Campo("DS_COMPLEMENTO") & "</xCpl>") & "<xBairro>" & Campo("DS_BAIRRO") & "</xBairro><cMun>" & Digitos(Campo("CD_RAIS")) & "</cMun><xMun>" & Campo("DS_CIDADE") & "</xMun>" &
            "<UF>" & Campo("DS_UF") & "</UF>" & If(Digitos(Campo("NR_CEP")) = "", "", "<CEP>" & Digitos(Campo("NR_CEP")) & "</CEP>") & "</" & Grupo & ">")
        Rs.Close()
        Return Texto
    End Function

    ''' <summary>The series a document's series code (CD_SERIE_NF) stands for (NR_SERIE_DANFE, as the note windows build the key from it; else DS_SERIE), which the key and the XML carry.</summary>
    Private Shared Function Serie_Documento(ByVal Codigo As Object) As String
        Dim Filtro As String = "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Val(Codigo_Filial) & " AND CD_SERIE = " & Val(Codigo & "")
        Dim Serie As String = Busca_Campo_Tabela("Serie_Documento", "", "NR_SERIE_DANFE", "TBL_EMPRESAS_FILIAIS_SERIE_NOTAS", Filtro, "", "", False) & ""
        If Digitos(Serie) = "" Then Serie = Busca_Campo_Tabela("Serie_Documento", "", "DS_SERIE", "TBL_EMPRESAS_FILIAIS_SERIE_NOTAS", Filtro, "", "", False) & ""
        Return CStr(Val(Serie))
    End Function

    ''' <summary>A column of the row, Nothing where the row has none (the sale's items and the notes' differ).</summary>
    Private Shared Function Campo_Linha(ByVal Rs As ADODB.Recordset, ByVal Nome As String) As Object
        If Rs Is Nothing Then Return Nothing
        For Each F As ADODB.Field In Rs.Fields
            If String.Equals(F.Name, Nome, StringComparison.OrdinalIgnoreCase) Then Return F.Value
        Next
        Return Nothing
    End Function

    ''' <summary>tPag of a payment form: its code in the fiscal documents (NR_TIPO_PADRAO_IMPORTACAO), 99 where it has none.</summary>
    Private Shared Function Codigo_Pagamento(ByVal Forma As Object) As String
        Dim Codigo As Double = Val(Busca_Campo_Tabela("Codigo_Pagamento", "", "NR_TIPO_PADRAO_IMPORTACAO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Val(Forma & ""), "", "", False) & "")
        Return If(Codigo > 0, Format(Codigo, "00"), "99")
    End Function

    ''' <summary>The time of issue with its offset: a date with no time (a note's DT_EMISSAO) takes the time it is issued at.</summary>
    Private Shared Function Data_Hora_Xml(ByVal Emissao As Date) As String
        If Emissao.TimeOfDay = TimeSpan.Zero Then Emissao = Emissao.Date + Now.TimeOfDay
        Return New DateTimeOffset(DateTime.SpecifyKind(Emissao, DateTimeKind.Local)).ToString("yyyy-MM-ddTHH:mm:sszzz")
    End Function

    ''' <summary>
    ''' The ICMS group of an item, with its origin, under the issuer's regime: a CSOSN (its code's last three digits) under the
    ''' Simples Nacional (CRT 1), else a CST (the last two); "" where the code is none of its regime's.
    ''' </summary>
    Private Shared Function Grupo_ICMS(ByVal Codigo As String, ByVal Proprio As String, ByVal ST As String, ByVal CRT As String, ByVal Origem As String) As String
        Dim CSOSN() As String = {"101", "102", "103", "201", "202", "203", "300", "400", "500", "900"}
        Codigo = Right(Codigo, If(CRT = "1", 3, 2))
        If (CRT = "1") <> CSOSN.Contains(Codigo) Then Return ""
        Dim Grupo As String, Conteudo As String = ""
        Select Case Codigo
            Case "00" : Grupo = "ICMS00" : Conteudo = Proprio
            Case "10" : Grupo = "ICMS10" : Conteudo = Proprio & ST
            Case "20" : Grupo = "ICMS20" : Conteudo = Proprio
            Case "30" : Grupo = "ICMS30" : Conteudo = ST
            Case "40", "41", "50" : Grupo = "ICMS40"
            Case "51", "60" : Grupo = "ICMS" & Codigo
            Case "70" : Grupo = "ICMS70" : Conteudo = Proprio & ST
            Case "90" : Grupo = "ICMS90" : Conteudo = Proprio & ST
            Case "101" : Grupo = "ICMSSN101" : Conteudo = "<pCredSN>0.00</pCredSN><vCredICMSSN>0.00</vCredICMSSN>"
            Case "102", "103", "300", "400" : Grupo = "ICMSSN102"
            Case "201" : Grupo = "ICMSSN201" : Conteudo = ST & "<pCredSN>0.00</pCredSN><vCredICMSSN>0.00</vCredICMSSN>"
            Case "202", "203" : Grupo = "ICMSSN202" : Conteudo = ST
            Case "500" : Grupo = "ICMSSN500"
            Case "900" : Grupo = "ICMSSN900"
            Case Else : Return ""
        End Select
        Return "<" & Grupo & "><orig>" & Origem & "</orig><" & If(Codigo.Length = 3, "CSOSN", "CST") & ">" & Codigo & "</" & If(Codigo.Length = 3, "CSOSN", "CST") & ">" & Conteudo & "</" & Grupo & ">"
    End Function

    ''' <summary>A PIS or COFINS group (Tributo) of its CST (none, 07): at a rate for 01 and 02, not taxed for 04 to 09, else other; its value added to Total.</summary>
    Private Shared Function Grupo_PIS(ByVal Tributo As String, ByVal CST As String, ByVal Base As Decimal, ByVal Aliquota As Object, ByVal Valor As Decimal, ByRef Total As Decimal) As String
        If Val(CST) = 0 Then CST = "07"
        Dim Grupo As String = Tributo & If(CST = "01" OrElse CST = "02", "Aliq", If(Val(CST) >= 4 AndAlso Val(CST) <= 9, "NT", "Outr"))
        If Grupo.EndsWith("NT") Then Return "<" & Grupo & "><CST>" & CST & "</CST></" & Grupo & ">"
        Total += Valor
        Return "<" & Grupo & "><CST>" & CST & "</CST><vBC>" & Decimal_Xml(Base, 2) & "</vBC><p" & Tributo & ">" & Decimal_Xml(Aliquota, 2) & "</p" & Tributo & "><v" & Tributo & ">" & Decimal_Xml(Valor, 2) & "</v" & Tributo & "></" & Grupo & ">"
    End Function

    ''' <summary>
    ''' The unsigned NFe element (layout 4.00) of a model 55 or 65 document: the branch as issuer
    ''' under the company's regime (CRT), the buyer's CPF/CNPJ and IE when there are, one det per row of Itens (CD_MATERIAL, DS_MATERIAL,
    ''' DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_DESCONTO_ITEM, VL_ACRESCIMO_ITEM, AL_ICMS, DS_CFOP, CD_NCM, CD_CODBARRA, and where they
    ''' have them DS_SITTRIBUTARIA, CD_CME, the ST and IPI columns) with the ICMS group of its CST/CSOSN, the
    ''' totals and the payments (tPag, value; none gives 90 for model 55, cash for model 65). A note's or sale's row (Nota) gives its
    ''' operation (CD_OPERACAO, an other note's document type's: 1 entry, tpNF 0; else exit, 1),
    ''' finality, destination, presence, freight mode and values (a sale's surcharge among its other expenses), carrier, volumes, observations and purchase order.
    ''' </summary>
    Private Function Montar_NFe(ByVal Modelo As String, ByVal Chave As String, ByVal cNF As String, ByVal cDV As String, ByVal Serie As String, ByVal Numero As String, ByVal Emissao As Date,
                                ByVal tpEmis As String, ByVal tpAmb As String, ByVal Natureza As String, ByVal Documento_Destinatario As String, ByVal Nome_Destinatario As String, ByVal Destinatario As Long,
                                ByVal Itens As ADODB.Recordset, ByVal Pagamentos As List(Of KeyValuePair(Of String, Decimal)), ByVal Contingencia As Boolean, Optional ByVal Nota As ADODB.Recordset = Nothing,
                                Optional ByVal Servicos As ADODB.Recordset = Nothing) As String
        Dim Filial As New ADODB.Recordset
        Filial.Open(Comando("SELECT F.*, E.DS_ENTIDADE, C.DS_UF AS DS_UF_EMITENTE, M.NR_REGIME_TRIBUTACAO FROM DBO.SEL_EMPRESAS_FILIAIS F LEFT JOIN DBO.TBL_ENTIDADES E ON E.CD_ENTIDADE = F.CD_ENTIDADE LEFT JOIN DBO.TBL_ENDERECO_CIDADES C ON C.CD_CIDADE = E.CD_CIDADE LEFT JOIN DBO.TBL_EMPRESAS M ON M.CD_EMPRESA = F.CD_EMPRESA WHERE F.CD_EMPRESA = ? AND F.CD_FILIAL = ?", Codigo_Empresa, Codigo_Filial))
        Dim Da_Nota As Func(Of String, Integer, String) = Function(Nome, Padrao) If(IsNumeric(Campo_Linha(Nota, Nome) & ""), CStr(Val(Campo_Linha(Nota, Nome) & "")), CStr(Padrao))
        ' The nature of the first item (TBL_CME), the document's operation.
        If Not Itens.EOF AndAlso Val(Campo_Linha(Itens, "CD_CME") & "") > 0 Then
            Dim Descricao As String = Busca_Campo_Tabela("Montar_NFe", "", "DS_CME", "TBL_CME", "CD_CME = " & Val(Campo_Linha(Itens, "CD_CME") & ""), "", "", False) & ""
            If Trim(Descricao) <> "" Then Natureza = Descricao
        End If
        ' The buyer's IE and state: an IE of digits is a contributor's (indIEDest 1), a company's ISENTO exempt (2), else none (9).
        Dim IE_Destinatario As String = "", UF_Destinatario As String = ""
        If Destinatario > 0 Then
            IE_Destinatario = UCase(Trim(Busca_Campo_Tabela("Montar_NFe", "", "NR_IE", "TBL_ENTIDADES", "CD_ENTIDADE = " & Destinatario, "", "", False) & ""))
            UF_Destinatario = UCase(Trim(Busca_Campo_Tabela("Montar_NFe", "", "DS_UF", "SEL_ENTIDADES", "CD_ENTIDADE = " & Destinatario, "", "", False) & ""))
        End If
        Dim Documento As String = Digitos(Documento_Destinatario)
        Dim indIEDest As String = If(Modelo = "65", "9", If(Digitos(IE_Destinatario) <> "", "1", If(IE_Destinatario = "ISENTO" AndAlso Documento.Length = 14, "2", "9")))
        Dim UF_Emitente As String = UCase(Trim(Filial.Fields("DS_UF_EMITENTE").Value & ""))
        Dim idDest As String = If(UF_Destinatario = "EX", "3", If(UF_Destinatario <> "" AndAlso UF_Emitente <> "" AndAlso UF_Destinatario <> UF_Emitente, "2", "1"))
        Dim CRT As String = If(Val(Filial.Fields("NR_REGIME_TRIBUTACAO").Value & "") > 0, CStr(Val(Filial.Fields("NR_REGIME_TRIBUTACAO").Value & "")), "3")
        Dim X As New Text.StringBuilder
        X.Append("<NFe xmlns=""" & NS_NFE & """><infNFe versao=""4.00"" Id=""NFe" & Chave & """>")
        X.Append("<ide><cUF>" & Mid(Chave, 1, 2) & "</cUF><cNF>" & cNF & "</cNF><natOp>" & Texto_Xml(Natureza) & "</natOp><mod>" & Modelo & "</mod><serie>" & Serie & "</serie><nNF>" & Numero & "</nNF>")
        Dim dhEmi As String = Data_Hora_Xml(Emissao)
        X.Append("<dhEmi>" & dhEmi & "</dhEmi><tpNF>" & If(Val(Da_Nota("CD_OPERACAO", 2)) = 1, "0", "1") & "</tpNF><idDest>" & idDest & "</idDest><cMunFG>" & Digitos(Busca_Campo_Tabela("Montar_NFe", "", "CD_IBGE", "SEL_EMPRESAS_FILIAIS", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)) & "</cMunFG>")
        X.Append("<tpImp>" & If(Modelo = "65", "4", "1") & "</tpImp><tpEmis>" & tpEmis & "</tpEmis><cDV>" & cDV & "</cDV><tpAmb>" & tpAmb & "</tpAmb><finNFe>" & If(Val(Da_Nota("NR_FINALIDADE_NFE", 1)) > 0, Da_Nota("NR_FINALIDADE_NFE", 1), "1") & "</finNFe>")
        X.Append("<indFinal>" & If(indIEDest = "1", "0", "1") & "</indFinal><indPres>" & Da_Nota("NR_IND_PRES", 1) & "</indPres><procEmi>0</procEmi><verProc>" & Texto_Xml(My.Application.Info.Version.ToString) & "</verProc>")
        ' Offline from its issue: it entered contingency when it was issued.
        If Contingencia Then X.Append("<dhCont>" & dhEmi & "</dhCont><xJust>Sem comunicacao com a SEFAZ no momento da emissao</xJust>")
        X.Append("</ide><emit><CNPJ>" & Digitos(Filial.Fields("NR_CPFCNPJ").Value) & "</CNPJ><xNome>" & Texto_Xml(Filial.Fields("DS_ENTIDADE").Value & "") & "</xNome>" & Endereco("enderEmit", Val(Filial.Fields("CD_ENTIDADE").Value & "")))
        X.Append("<IE>" & If(UCase(Trim(Filial.Fields("NR_IE").Value & "")) = "ISENTO", "ISENTO", Digitos(Filial.Fields("NR_IE").Value)) & "</IE><CRT>" & CRT & "</CRT></emit>")
        Filial.Close()
        ' The default customer's CPF of zeros is no buyer.
        If (Documento.Length = 11 OrElse Documento.Length = 14) AndAlso Documento.Trim("0"c) <> "" Then
            X.Append("<dest><" & If(Documento.Length = 11, "CPF", "CNPJ") & ">" & Documento & "</" & If(Documento.Length = 11, "CPF", "CNPJ") & ">")
            If Trim(Nome_Destinatario) <> "" Then X.Append("<xNome>" & Texto_Xml(Nome_Destinatario) & "</xNome>")
            If Destinatario > 0 Then X.Append(Endereco("enderDest", Destinatario))
            X.Append("<indIEDest>" & indIEDest & "</indIEDest>" & If(indIEDest = "1", "<IE>" & Digitos(IE_Destinatario) & "</IE>", "") & "</dest>")
        End If
        ' The note's freight, insurance and other expenses (a sale's surcharge, in cents): a note's item holds its shares once they are shared (VL_FRETE, VL_SEGURO,
        ' VL_OUTRAS), else they are spread over the items by their value (the last takes what rounding leaves); an item's own surcharge joins its other expenses.
        Dim vFrete As Decimal = Valor_Campo(Campo_Linha(Nota, "VL_FRETE")), vSeg As Decimal = Valor_Campo(Campo_Linha(Nota, "VL_SEGURO"))
        Dim vOutro As Decimal = Math.Round(Valor_Campo(Campo_Linha(Nota, "VL_OUTRAS")) + Valor_Campo(Campo_Linha(Nota, "VL_ACRESCIMO")), 2, MidpointRounding.AwayFromZero)
        Dim Soma_Itens As Decimal = 0, Quantos As Integer = 0
        While Not Itens.EOF
            Soma_Itens += Valor_Campo(Itens.Fields("VL_TOTAL").Value) : Quantos += 1
            Itens.MoveNext()
        End While
        If Quantos > 0 Then Itens.MoveFirst()
        Dim Rateado() As Decimal = {0, 0, 0}
        Dim Rateio As Func(Of Integer, Decimal, Decimal, Decimal) = Function(i, Total, Item)
                                                                         Dim Parte As Decimal = If(Soma_Itens = 0, 0, Math.Round(Total * Item / Soma_Itens, 2))
                                                                         Rateado(i) += Parte
                                                                         Return Parte
                                                                     End Function
        Dim vProd As Decimal = 0, vDesc As Decimal = 0, vBC As Decimal = 0, vICMS As Decimal = 0, vBCST As Decimal = 0, vST As Decimal = 0, vIPI As Decimal = 0, vPIS As Decimal = 0, vCOFINS As Decimal = 0, Acrescimos As Decimal = 0, nItem As Integer = 0
        While Not Itens.EOF
            nItem += 1
            Dim Total As Decimal = Valor_Campo(Itens.Fields("VL_TOTAL").Value), Desconto As Decimal = Valor_Campo(Itens.Fields("VL_DESCONTO_ITEM").Value) + Valor_Campo(Itens.Fields("VL_DESCONTO_RATEADO").Value), Acrescimo As Decimal = Valor_Campo(Campo_Linha(Itens, "VL_ACRESCIMO_ITEM"))
            Dim Aliquota As Decimal = Valor_Campo(Itens.Fields("AL_ICMS").Value), Liquido As Decimal = Total - Desconto
            Dim CFOP As String = Mid(Digitos(Itens.Fields("DS_CFOP").Value), 1, 4), EAN As String = If(Digitos(Itens.Fields("CD_CODBARRA").Value) = "", "SEM GTIN", Digitos(Itens.Fields("CD_CODBARRA").Value))
            Dim Ultimo As Boolean = nItem = Quantos
            Dim Guardada As Func(Of String, Decimal, Decimal) = Function(Coluna, Parte) If(IsDBNull(If(Campo_Linha(Itens, Coluna), DBNull.Value)), Parte, Valor_Campo(Campo_Linha(Itens, Coluna)))
            Dim Frete_Item As Decimal = Guardada("VL_FRETE", If(Ultimo, vFrete - Rateado(0), Rateio(0, vFrete, Total))), Seguro_Item As Decimal = Guardada("VL_SEGURO", If(Ultimo, vSeg - Rateado(1), Rateio(1, vSeg, Total))), Outro_Item As Decimal = Acrescimo + Guardada("VL_OUTRAS", If(Ultimo, vOutro - Rateado(2), Rateio(2, vOutro, Total)))
            X.Append("<det nItem=""" & nItem & """><prod><cProd>" & Itens.Fields("CD_MATERIAL").Value & "</cProd><cEAN>" & EAN & "</cEAN><xProd>" & Texto_Xml(Itens.Fields("DS_MATERIAL").Value) & "</xProd>")
            X.Append("<NCM>" & Digitos(Itens.Fields("CD_NCM").Value) & "</NCM><CFOP>" & If(CFOP = "", "5102", CFOP) & "</CFOP><uCom>" & Texto_Xml(Itens.Fields("DS_UNIDADE").Value) & "</uCom><qCom>" & Decimal_Xml(Itens.Fields("NR_QUANTIDADE").Value, 4) & "</qCom>")
            X.Append("<vUnCom>" & Decimal_Xml(Itens.Fields("VL_UNITARIO").Value, 2) & "</vUnCom><vProd>" & Decimal_Xml(Total, 2) & "</vProd><cEANTrib>" & EAN & "</cEANTrib><uTrib>" & Texto_Xml(Itens.Fields("DS_UNIDADE").Value) & "</uTrib><qTrib>" & Decimal_Xml(Itens.Fields("NR_QUANTIDADE").Value, 4) & "</qTrib><vUnTrib>" & Decimal_Xml(Itens.Fields("VL_UNITARIO").Value, 2) & "</vUnTrib>")
            If Frete_Item > 0 Then X.Append("<vFrete>" & Decimal_Xml(Frete_Item, 2) & "</vFrete>")
            If Seguro_Item > 0 Then X.Append("<vSeg>" & Decimal_Xml(Seguro_Item, 2) & "</vSeg>")
            If Desconto > 0 Then X.Append("<vDesc>" & Decimal_Xml(Desconto, 2) & "</vDesc>")
            If Outro_Item > 0 Then X.Append("<vOutro>" & Decimal_Xml(Outro_Item, 2) & "</vOutro>")
            X.Append("<indTot>1</indTot></prod><imposto><ICMS>")
            ' Its own ICMS (the item's base, else its net value) and its ST (the item's base, rate, margin and value).
            Dim Base As Decimal = If(Valor_Campo(Campo_Linha(Itens, "VL_BASE_ICMS")) > 0, Valor_Campo(Campo_Linha(Itens, "VL_BASE_ICMS")), Liquido)
            Dim ICMS_Item As Decimal = Math.Round(Base * Aliquota / 100, 2), Reducao As Decimal = Valor_Campo(Campo_Linha(Itens, "PR_REDUCAO"))
            Dim Base_ST As Decimal = Valor_Campo(Campo_Linha(Itens, "VL_BASE_ICMS_SUBST")), Valor_ST As Decimal = Valor_Campo(Campo_Linha(Itens, "VL_ICMS_SUBST")), Margem As Decimal = Valor_Campo(Campo_Linha(Itens, "AL_MARGEM_SUBST"))
            Dim Proprio As String = "<modBC>3</modBC>" & If(Reducao > 0, "<pRedBC>" & Decimal_Xml(Reducao, 2) & "</pRedBC>", "") & "<vBC>" & Decimal_Xml(Base, 2) & "</vBC><pICMS>" & Decimal_Xml(Aliquota, 2) & "</pICMS><vICMS>" & Decimal_Xml(ICMS_Item, 2) & "</vICMS>"
            Dim ST As String = "<modBCST>4</modBCST>" & If(Margem > 0, "<pMVAST>" & Decimal_Xml(Margem, 2) & "</pMVAST>", "") & "<vBCST>" & Decimal_Xml(Base_ST, 2) & "</vBCST><pICMSST>" & Decimal_Xml(Campo_Linha(Itens, "AL_ICMS_SUBST"), 2) & "</pICMSST><vICMSST>" & Decimal_Xml(Valor_ST, 2) & "</vICMSST>"
            ' The item's own codes: its nature's (the item's, else the product's in-state one) situation, whose first digit is the
            ' origin, and IPI CST; the product's PIS and COFINS CSTs (COFINS its own, else the combined one as PIS), else its nature's.
            Dim Codigos As New ADODB.Recordset
            Codigos.Open(Comando("SELECT C.DS_SITTRIBUTARIA, C.CD_SITTRIBUTARIA_IPI_SAIDA, COALESCE(NULLIF(M.CD_SITTRIBUTARIA_PIS_COFINS_SAIDA, 0), C.CD_SITTRIBUTARIA_PIS_COFINS_SAIDA) AS CD_PIS, " &
                                 "COALESCE(NULLIF(M.CD_SITTRIBUTARIA_COFINS_SAIDA, 0), NULLIF(M.CD_SITTRIBUTARIA_PIS_COFINS_SAIDA, 0), NULLIF(C.CD_SITTRIBUTARIA_COFINS_SAIDA, 0), C.CD_SITTRIBUTARIA_PIS_COFINS_SAIDA) AS CD_COFINS " &
                                 "FROM DBO.TBL_MATERIAIS M LEFT JOIN DBO.TBL_CME C ON C.CD_CME = COALESCE(NULLIF(?, 0), M.CD_CME_DUF) WHERE M.CD_MATERIAL = ?", CLng(Val(Campo_Linha(Itens, "CD_CME") & "")), CLng(Val(Itens.Fields("CD_MATERIAL").Value & ""))))
            Dim Codigo As Func(Of String, String) = Function(Nome) If(Codigos.EOF, "", Format(Val(Codigos.Fields(Nome).Value & ""), "00"))
            Dim Situacao As String = If(Codigos.EOF, "", Digitos(Codigos.Fields("DS_SITTRIBUTARIA").Value)), Origem As String = If(Situacao = "", "0", Left(Situacao, 1))
            Dim Grupo As String = Grupo_ICMS(If(Digitos(Campo_Linha(Itens, "DS_SITTRIBUTARIA")) = "", Situacao, Digitos(Campo_Linha(Itens, "DS_SITTRIBUTARIA"))), Proprio, ST, CRT, Origem)
            If Grupo = "" Then Grupo = Grupo_ICMS(If(CRT = "1", "102", If(Aliquota > 0, "00", "40")), Proprio, ST, CRT, Origem)
            X.Append(Grupo)
            If Grupo.Contains("<vICMS>") Then vBC += Base : vICMS += ICMS_Item
            If Grupo.Contains("<vICMSST>") Then vBCST += Base_ST : vST += Valor_ST
            X.Append("</ICMS>")
            ' IPI (model 55): taxed (CST 00, 49, 50, 99) with its base, rate and value, else not taxed; with no CST of its nature, 50 where it has IPI.
            Dim IPI As Decimal = Valor_Campo(Campo_Linha(Itens, "VL_IPI")), CST_IPI As String = If(Codigo("CD_SITTRIBUTARIA_IPI_SAIDA") <> "00", Codigo("CD_SITTRIBUTARIA_IPI_SAIDA"), If(IPI > 0, "50", ""))
            If Modelo = "55" AndAlso {"00", "49", "50", "99"}.Contains(CST_IPI) Then
                Dim Base_IPI As Decimal = If(Valor_Campo(Campo_Linha(Itens, "VL_BASE_IPI")) > 0, Valor_Campo(Campo_Linha(Itens, "VL_BASE_IPI")), Total)
                X.Append("<IPI><cEnq>999</cEnq><IPITrib><CST>" & CST_IPI & "</CST><vBC>" & Decimal_Xml(Base_IPI, 2) & "</vBC><pIPI>" & Decimal_Xml(Campo_Linha(Itens, "AL_IPI"), 2) & "</pIPI><vIPI>" & Decimal_Xml(IPI, 2) & "</vIPI></IPITrib></IPI>")
                vIPI += IPI
            ElseIf Modelo = "55" AndAlso CST_IPI <> "" Then
                X.Append("<IPI><cEnq>999</cEnq><IPINT><CST>" & CST_IPI & "</CST></IPINT></IPI>")
            End If
            ' PIS and COFINS by their CSTs, on the item's base.
            X.Append("<PIS>" & Grupo_PIS("PIS", Codigo("CD_PIS"), Base, Campo_Linha(Itens, "AL_PIS"), Valor_Campo(Campo_Linha(Itens, "VL_PIS")), vPIS) &
                     "</PIS><COFINS>" & Grupo_PIS("COFINS", Codigo("CD_COFINS"), Base, Campo_Linha(Itens, "AL_COFINS"), Valor_Campo(Campo_Linha(Itens, "VL_COFINS")), vCOFINS) & "</COFINS></imposto></det>")
            Codigos.Close()
            vProd += Total : vDesc += Desconto : Acrescimos += Acrescimo
            Itens.MoveNext()
        End While
        ' A note's services (Servicos: its TBL_NOTAS_FATURAMENTO_SERVICOS with the list item of their register, DS_CODIGO_LISTA): each a det of NCM 00 taxed by the
        ' ISSQN instead of the ICMS, at the branch's municipality; their value goes to ISSQNtot's vServ, not to vProd, and their discount to vDesc.
        Dim vServ As Decimal = 0, vBC_ISS As Decimal = 0, vISS As Decimal = 0, cMunFG As String = Digitos(Busca_Campo_Tabela("Montar_NFe", "", "CD_IBGE", "SEL_EMPRESAS_FILIAIS", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False))
        While Servicos IsNot Nothing AndAlso Not Servicos.EOF
            nItem += 1
            Dim Total As Decimal = Valor_Campo(Servicos.Fields("VL_TOTAL").Value), Desconto As Decimal = Valor_Campo(Servicos.Fields("VL_DESCONTO_ITEM").Value), Nada As Decimal = 0
            Dim Base As Decimal = If(Valor_Campo(Servicos.Fields("VL_BASE_ISS").Value) > 0, Valor_Campo(Servicos.Fields("VL_BASE_ISS").Value), Total - Desconto), CFOP As String = Mid(Digitos(Servicos.Fields("DS_CFOP").Value), 1, 4)
            X.Append("<det nItem=""" & nItem & """><prod><cProd>" & Servicos.Fields("CD_SERVICO").Value & "</cProd><cEAN>SEM GTIN</cEAN><xProd>" & Texto_Xml(Servicos.Fields("DS_SERVICO").Value & "") & "</xProd><NCM>00</NCM><CFOP>" & If(CFOP = "", "5933", CFOP) & "</CFOP>")
            X.Append("<uCom>" & Texto_Xml(Servicos.Fields("DS_UNIDADE").Value & "") & "</uCom><qCom>" & Decimal_Xml(Servicos.Fields("NR_QUANTIDADE").Value, 4) & "</qCom><vUnCom>" & Decimal_Xml(Servicos.Fields("VL_UNITARIO").Value, 2) & "</vUnCom><vProd>" & Decimal_Xml(Total, 2) & "</vProd>")
            X.Append("<cEANTrib>SEM GTIN</cEANTrib><uTrib>" & Texto_Xml(Servicos.Fields("DS_UNIDADE").Value & "") & "</uTrib><qTrib>" & Decimal_Xml(Servicos.Fields("NR_QUANTIDADE").Value, 4) & "</qTrib><vUnTrib>" & Decimal_Xml(Servicos.Fields("VL_UNITARIO").Value, 2) & "</vUnTrib>" & If(Desconto > 0, "<vDesc>" & Decimal_Xml(Desconto, 2) & "</vDesc>", "") & "<indTot>1</indTot></prod>")
            X.Append("<imposto><ISSQN><vBC>" & Decimal_Xml(Base, 2) & "</vBC><vAliq>" & Decimal_Xml(Servicos.Fields("AL_ISS").Value, 2) & "</vAliq><vISSQN>" & Decimal_Xml(Servicos.Fields("VL_ISS").Value, 2) & "</vISSQN><cMunFG>" & cMunFG & "</cMunFG>")
            X.Append("<cListServ>" & Texto_Xml(Trim(Servicos.Fields("DS_CODIGO_LISTA").Value & "")) & "</cListServ><indISS>1</indISS><indIncentivo>2</indIncentivo></ISSQN><PIS>" & Grupo_PIS("PIS", "", 0, 0, 0, Nada) & "</PIS><COFINS>" & Grupo_PIS("COFINS", "", 0, 0, 0, Nada) & "</COFINS></imposto></det>")
            vServ += Total : vDesc += Desconto : vBC_ISS += Base : vISS += Valor_Campo(Servicos.Fields("VL_ISS").Value)
            Servicos.MoveNext()
        End While
        vOutro += Acrescimos
        Dim vNF As Decimal = vProd - vDesc + vST + vFrete + vSeg + vOutro + vIPI + vServ
        X.Append("<total><ICMSTot><vBC>" & Decimal_Xml(vBC, 2) & "</vBC><vICMS>" & Decimal_Xml(vICMS, 2) & "</vICMS><vICMSDeson>0.00</vICMSDeson><vFCP>0.00</vFCP><vBCST>" & Decimal_Xml(vBCST, 2) & "</vBCST><vST>" & Decimal_Xml(vST, 2) & "</vST><vFCPST>0.00</vFCPST><vFCPSTRet>0.00</vFCPSTRet>")
        X.Append("<vProd>" & Decimal_Xml(vProd, 2) & "</vProd><vFrete>" & Decimal_Xml(vFrete, 2) & "</vFrete><vSeg>" & Decimal_Xml(vSeg, 2) & "</vSeg><vDesc>" & Decimal_Xml(vDesc, 2) & "</vDesc><vII>0.00</vII><vIPI>" & Decimal_Xml(vIPI, 2) & "</vIPI><vIPIDevol>0.00</vIPIDevol><vPIS>" & Decimal_Xml(vPIS, 2) & "</vPIS><vCOFINS>" & Decimal_Xml(vCOFINS, 2) & "</vCOFINS><vOutro>" & Decimal_Xml(vOutro, 2) & "</vOutro><vNF>" & Decimal_Xml(vNF, 2) & "</vNF></ICMSTot>" &
                 If(vServ > 0, "<ISSQNtot><vServ>" & Decimal_Xml(vServ, 2) & "</vServ><vBC>" & Decimal_Xml(vBC_ISS, 2) & "</vBC><vISS>" & Decimal_Xml(vISS, 2) & "</vISS><dCompet>" & Emissao.ToString("yyyy-MM-dd") & "</dCompet></ISSQNtot>", "") & "</total>")
        X.Append("<transp><modFrete>" & Da_Nota("CD_FRETE", 9) & "</modFrete>" & Transporte(Nota) & "</transp><pag>")
        Dim vPago As Decimal = Pagamentos.Sum(Function(p) p.Value)
        For Each Pagamento In Pagamentos
            X.Append("<detPag><tPag>" & Pagamento.Key & "</tPag><vPag>" & Decimal_Xml(Pagamento.Value, 2) & "</vPag></detPag>")
        Next
        If Pagamentos.Count = 0 Then X.Append(If(Modelo = "65", "<detPag><tPag>01</tPag><vPag>" & Decimal_Xml(vNF, 2) & "</vPag></detPag>", "<detPag><tPag>90</tPag><vPag>0.00</vPag></detPag>"))
        If vPago > vNF Then X.Append("<vTroco>" & Decimal_Xml(vPago - vNF, 2) & "</vTroco>")
        X.Append("</pag>")
        ' The note's observations and its buyer's purchase order.
        Dim Observacoes As String = Trim(Replace(Replace(Campo_Linha(Nota, "DS_OBS") & "", vbCr, " "), vbLf, " "))
        If Observacoes <> "" Then X.Append("<infAdic><infCpl>" & Texto_Xml(Observacoes) & "</infCpl></infAdic>")
        If Trim(Campo_Linha(Nota, "NR_ORDEM_COMPRA") & "") <> "" Then X.Append("<compra><xPed>" & Texto_Xml(Campo_Linha(Nota, "NR_ORDEM_COMPRA") & "") & "</xPed></compra>")
        X.Append("</infNFe></NFe>")
        Return X.ToString
    End Function

    ''' <summary>The note's carrier (transporta, from its entity) and volumes (vol: quantity, species, brand, numbering, weights and seals).</summary>
    Private Shared Function Transporte(ByVal Nota As ADODB.Recordset) As String
        If Nota Is Nothing Then Return ""
        Dim Texto As String = ""
        If Val(Campo_Linha(Nota, "CD_TRANSPORTADOR") & "") > 0 Then
            Dim Rs As New ADODB.Recordset
            Rs.Open(Comando("SELECT NR_CPFCNPJ, DS_ENTIDADE, NR_IE, DS_ENDERECO, NR_NUMERO, DS_CIDADE, DS_UF FROM DBO.SEL_ENTIDADES WHERE CD_ENTIDADE = ?", CLng(Val(Campo_Linha(Nota, "CD_TRANSPORTADOR") & ""))))
            If Not Rs.EOF Then
                Dim Doc As String = Digitos(Rs.Fields("NR_CPFCNPJ").Value), IE As String = UCase(Trim(Rs.Fields("NR_IE").Value & ""))
                Texto = "<transporta>" & If(Doc = "", "", "<" & If(Doc.Length = 11, "CPF", "CNPJ") & ">" & Doc & "</" & If(Doc.Length = 11, "CPF", "CNPJ") & ">") & "<xNome>" & Texto_Xml(Rs.Fields("DS_ENTIDADE").Value & "") & "</xNome>" &
                        If(IE = "ISENTO" OrElse Digitos(IE) <> "", "<IE>" & If(IE = "ISENTO", IE, Digitos(IE)) & "</IE>", "") &
                        If(Trim(Rs.Fields("DS_ENDERECO").Value & "") = "", "", "<xEnder>" & Texto_Xml(Trim(Rs.Fields("DS_ENDERECO").Value & "") & If(Trim(Rs.Fields("NR_NUMERO").Value & "") = "", "", ", " & Trim(Rs.Fields("NR_NUMERO").Value & ""))) & "</xEnder>") &
                        If(Trim(Rs.Fields("DS_CIDADE").Value & "") = "", "", "<xMun>" & Texto_Xml(Rs.Fields("DS_CIDADE").Value & "") & "</xMun>") & If(Trim(Rs.Fields("DS_UF").Value & "") = "", "", "<UF>" & Texto_Xml(Rs.Fields("DS_UF").Value & "") & "</UF>") & "</transporta>"
            End If
            Rs.Close()
        End If
        Dim Volume As String = If(Valor_Campo(Campo_Linha(Nota, "NR_QUANTIDADE")) > 0, "<qVol>" & CStr(CLng(Valor_Campo(Campo_Linha(Nota, "NR_QUANTIDADE")))) & "</qVol>", "") &
                               If(Trim(Campo_Linha(Nota, "DS_ESPECIE") & "") = "", "", "<esp>" & Texto_Xml(Campo_Linha(Nota, "DS_ESPECIE") & "") & "</esp>") &
                               If(Trim(Campo_Linha(Nota, "DS_MARCA") & "") = "", "", "<marca>" & Texto_Xml(Campo_Linha(Nota, "DS_MARCA") & "") & "</marca>") &
                               If(Trim(Campo_Linha(Nota, "DS_NUMERACAO_VOLUMES") & "") = "", "", "<nVol>" & Texto_Xml(Campo_Linha(Nota, "DS_NUMERACAO_VOLUMES") & "") & "</nVol>") &
                               If(Valor_Campo(Campo_Linha(Nota, "NR_PESO_LIQUIDO")) > 0, "<pesoL>" & Decimal_Xml(Campo_Linha(Nota, "NR_PESO_LIQUIDO"), 3) & "</pesoL>", "") &
                               If(Valor_Campo(Campo_Linha(Nota, "NR_PESO_BRUTO")) > 0, "<pesoB>" & Decimal_Xml(Campo_Linha(Nota, "NR_PESO_BRUTO"), 3) & "</pesoB>", "")
        For Each Lacre As String In (Campo_Linha(Nota, "DS_LACRES") & "").Split({","c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
            If Trim(Lacre) <> "" Then Volume &= "<lacres><nLacre>" & Texto_Xml(Lacre) & "</nLacre></lacres>"
        Next
        Return Texto & If(Volume = "", "", "<vol>" & Volume & "</vol>")
    End Function

    ''' <summary>
    ''' The NFC-e (model 65) of sale Cod_Pdv: builds the XML from the sale, its items and payments
    ''' and the branch, signs it with the NFC-e certificate, adds the QR code (CSC token), sends it
    ''' in synchronous mode (NFeAutorizacao4) and leaves the answer in Servico.Util.Validacoes and
    ''' in the sale (key, status). Contingencia issues it offline (tpEmis 9) without sending; one
    ''' issued so is later sent as it was signed, under its key.
    ''' </summary>
    Public Sub XML_NFCe(ByVal Servico As nMivorio_NFe.nMivorio_NFe, ByVal Cod_Pdv As Long, ByVal Contingencia As Boolean, ByVal Token As String, ByVal CSC As String, ByVal Tipo As Integer, ByVal Reenvio As Boolean)
        Servico.Util.Validacoes.Sucesso_Solicitacao = False
        Try
            Dim Venda As New ADODB.Recordset
            Venda.Open(Comando("SELECT * FROM DBO.SEL_PDV WHERE CD_PDV = ?", Cod_Pdv))
            If Venda.EOF Then Venda.Close() : Exit Sub
            Dim cUF As String = UF_N(frm_Principal.st_UF.Text)
            Dim Emissao As Date = If(IsDate(Venda.Fields("DT_CUPOM_FISCAL").Value), CDate(Venda.Fields("DT_CUPOM_FISCAL").Value), Now)
            Dim Serie As String = Serie_Documento(Venda.Fields("CD_SERIE_NF").Value)
            Dim Numero As String = If(Val(Venda.Fields("NR_CUPOM_FISCAL").Value & "") > 0, CStr(Val(Venda.Fields("NR_CUPOM_FISCAL").Value & "")), CStr(Cod_Pdv))
            ' The signed XML of one issued in contingency, which is the one sent.
            Dim Emitida As String = If(Not Contingencia AndAlso Val(Venda.Fields("NR_TIPO_NFE").Value & "") = 9 AndAlso Len(Trim(Venda.Fields("NR_CHAVE_NFE").Value & "")) = 44, Venda.Fields("IM_XML").Value & "", "")
            Dim tpEmis As String = If(Contingencia OrElse Emitida <> "", "9", "1"), cNF As String = "", cDV As String = ""
            Dim Chave As String = If(Emitida <> "", Trim(Venda.Fields("NR_CHAVE_NFE").Value & ""), ChaveAcesso_NFE_3_10(cUF, Emissao.ToString("yy"), Emissao.ToString("MM"), CNPJ_Emitente(), "65", Serie, Numero, tpEmis, cNF, cDV, Cod_Pdv))
            Dim tpAmb As String = If(Val(Venda.Fields("NR_AMBIENTE_NFE").Value & "") = 1, "1", Ambiente())
            Dim Pagamentos As New List(Of KeyValuePair(Of String, Decimal))
            Dim Rs As New ADODB.Recordset
            Rs.Open(Comando("SELECT * FROM DBO.SEL_PDV_MEIOS_DE_PAGAMENTO WHERE CD_LANCAMENTO = ?", Cod_Pdv))
            While Not Rs.EOF
                Pagamentos.Add(New KeyValuePair(Of String, Decimal)(Codigo_Pagamento(Rs.Fields("CD_FORMA_PAGAMENTO").Value), Valor_Campo(Rs.Fields("VL_LANCAMENTO").Value)))
                Rs.MoveNext()
            End While
            Rs.Close()
            Dim Itens As New ADODB.Recordset
            Itens.Open(Comando("SELECT * FROM DBO.SEL_PDV_ITENS WHERE CD_PDV = ? AND ISNULL(X_CANCELADO, 0) = 0 ORDER BY CD_ITEM", Cod_Pdv))
            Dim Texto As String = Montar_NFe("65", Chave, cNF, cDV, Serie, Numero, Emissao, tpEmis, tpAmb, "VENDA", Venda.Fields("NR_CPFCNPJ").Value & "", Venda.Fields("DS_ENTIDADE_PDV").Value & "", 0, Itens, Pagamentos, Contingencia, Venda)
            Itens.Close()
            Venda.Close()
            '***** Assina, acrescenta o QR Code e envia *****
            Dim Documento As New XmlDocument With {.PreserveWhitespace = True}
            Documento.LoadXml(If(Emitida <> "", Emitida, Texto))
            If Not Get_Certificado_NFCe() Then Exit Sub
            If Emitida = "" Then
                Assinar_Documento(Documento, Certificado(Ds_Nome_Certificado))
                ' Offline (contingency) the QR code also carries the issue's day, vNF and the signature's DigestValue (its text in hexadecimal).
                Dim Parametros As String = Chave & "|2|" & tpAmb & "|" & If(tpEmis = "9", Emissao.ToString("dd") & "|" & Valor(Documento, "vNF") & "|" &
                                           BitConverter.ToString(Text.Encoding.ASCII.GetBytes(Valor(Documento, "DigestValue"))).Replace("-", "") & "|", "") & CStr(Val(Token))
                Dim Hash As String = BitConverter.ToString(System.Security.Cryptography.SHA1.Create().ComputeHash(Text.Encoding.UTF8.GetBytes(Parametros & CSC))).Replace("-", "")
                Dim Suplementar As XmlElement = Documento.CreateElement("infNFeSupl", NS_NFE)
                Suplementar.AppendChild(Documento.CreateElement("qrCode", NS_NFE)).AppendChild(Documento.CreateCDataSection(WS_Endereco("QRCode") & "?p=" & Parametros & "|" & Hash))
                ' The state's consultation page of NFC-e by key (its address ends in /consulta).
                Suplementar.AppendChild(Documento.CreateElement("urlChave", NS_NFE)).InnerText = WS_Endereco("/consulta")
                Documento.DocumentElement.InsertBefore(Suplementar, Documento.DocumentElement.LastChild)
            End If
            Salvar(Documento, Pasta & "\NFe\Assinadas\" & Chave & "-nfe_sign.xml")
            Dim Distribuicao As String = ""
            Comando("UPDATE DBO.TBL_PDV SET NR_CHAVE_NFE = ?, NR_TIPO_NFE = ? WHERE CD_PDV = ?", Chave, CLng(tpEmis), Cod_Pdv).Execute()
            With Servico.Util.Validacoes.Retorno_Protocolo
                .chNFe = Chave
                If Contingencia Then
                    .cStat = "108" : .Mensagem_Retorno = "NFC-e emitida em contingência off-line."
                Else
                    Dim Resultado As XmlDocument = Enviar(Ds_Nome_Certificado, WS_Endereco("NFeAutorizacao"), "NFeAutorizacao4",
                        "<enviNFe xmlns=""" & NS_NFE & """ versao=""4.00""><idLote>" & Cod_Pdv & "</idLote><indSinc>1</indSinc>" & Documento.DocumentElement.OuterXml & "</enviNFe>", Chave)
                    .cStat = Valor(Resultado, "cStat") : .Mensagem_Retorno = Valor(Resultado, "xMotivo")
                    Atualizar_Status(Chave, 5, Resultado, "NR_PROTOCOLO_NFE")
                    Dim Protocolo As XmlNode = Resultado.GetElementsByTagName("protNFe").Cast(Of XmlNode).FirstOrDefault()
                    If Protocolo IsNot Nothing AndAlso Valor(Resultado, "nProt") <> "" Then
                        ' Authorised: the sale keeps the protocol's time, version and digest, and the NFC-e as its distribution file (nfeProc: the NFe and SEFAZ's protNFe).
                        Distribuicao = "<nfeProc xmlns=""" & NS_NFE & """ versao=""4.00"">" & Documento.DocumentElement.OuterXml & Protocolo.OuterXml & "</nfeProc>"
                        Comando("UPDATE DBO.TBL_PDV SET DT_PROTOCOLO_NFE = ?, DS_VERSAO_NFE = ?, DS_DIGEST_VALUE_NFE = ? WHERE CD_PDV = ?", If(Valor(Resultado, "dhRecbto") = "", DBNull.Value, CObj(Valor(Resultado, "dhRecbto"))),
                                Valor(Resultado, "verAplic"), Valor(Resultado, "digVal"), Cod_Pdv).Execute()
                    End If
                End If
            End With
            Dim Assinado As String = Pasta & "\NFe\Assinadas\" & Chave & "-nfe_sign.xml"
            Gravar_Arquivo(Chave, Assinado, "IM_XML")
            ' Also on the sale, without its declaration, where the management of its files reads it.
            Comando("UPDATE DBO.TBL_PDV SET IM_XML = ? WHERE CD_PDV = ?", If(Distribuicao = "", Documento.DocumentElement.OuterXml, Distribuicao), Cod_Pdv).Execute()
            Servico.Util.Validacoes.Sucesso_Solicitacao = True
        Catch ex As Exception
            Servico.Util.Validacoes.Retorno_Protocolo.Mensagem_Retorno = ex.Message
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The unsigned NF-e (model 55) of an invoice of Tabela (key Campo = Codigo) and its items, saved
    ''' as NFe\&lt;chave&gt;-nfe.xml for Assinar; Chave comes back with the key (the stored one, else a
    ''' new one that is stored).
    ''' </summary>
    Private Sub XML_NFE_55(ByRef Chave As String, ByVal Tabela As String, ByVal Campo As String, ByVal Codigo As Long)
        Try
            Dim Nota As New ADODB.Recordset
            Nota.Open(Comando("SELECT N.*, E.NR_CPFCNPJ AS NR_CPFCNPJ_DESTINATARIO, E.DS_ENTIDADE AS DS_DESTINATARIO, E.CD_ENTIDADE AS CD_DESTINATARIO" & If(Tabela = "TBL_NOTAS_EMITIDAS", ", (SELECT T.CD_OPERACAO FROM DBO.TBL_TIPO_DOCUMENTOS T WHERE T.CD_TIPODOCUMENTO = N.CD_TIPODOCUMENTO) AS CD_OPERACAO", "") & " FROM DBO." & Tabela & " N LEFT JOIN DBO.TBL_ENTIDADES E ON E.CD_ENTIDADE = " & If(Tabela = "TBL_NOTAS_FATURAMENTO", "N.CD_CLIENTE", "COALESCE(N.CD_CLIENTE, N.CD_ENTIDADE)") & " WHERE N." & Campo & " = ?", Codigo))
            If Nota.EOF Then Nota.Close() : Exit Sub
            Dim Emissao As Date = If(IsDate(Nota.Fields("DT_EMISSAO").Value), CDate(Nota.Fields("DT_EMISSAO").Value), Now)
            Dim Serie As String = Serie_Documento(Nota.Fields("CD_SERIE_NF").Value), Numero As String = CStr(Val(Nota.Fields("NR_DOCUMENTO").Value & ""))
            Dim tpEmis As String = If(Val(Nota.Fields("NR_TIPO_NFE").Value & "") > 0, CStr(Val(Nota.Fields("NR_TIPO_NFE").Value & "")), "1")
            Dim cNF As String = "", cDV As String = ""
            Chave = Digitos(Nota.Fields("NR_CHAVE_NFE").Value)
            If Chave.Length = 44 Then
                cNF = Mid(Chave, 36, 8) : cDV = Mid(Chave, 44, 1)
            Else
                Chave = ChaveAcesso_NFE_3_10(UF_N(frm_Principal.st_UF.Text), Emissao.ToString("yy"), Emissao.ToString("MM"), CNPJ_Emitente(), "55", Serie, Numero, tpEmis, cNF, cDV, Codigo)
                Comando("UPDATE DBO." & Tabela & " SET NR_CHAVE_NFE = ? WHERE " & Campo & " = ?", Chave, Codigo).Execute()
            End If
            Dim Itens As New ADODB.Recordset
            Itens.Open(Comando("SELECT I.*, M.CD_NCM, M.CD_CODBARRA FROM DBO." & Tabela & "_ITENS I LEFT JOIN DBO.TBL_MATERIAIS M ON M.CD_MATERIAL = I.CD_MATERIAL WHERE I." & Campo & " = ? ORDER BY I.CD_ITEM", Codigo))
            ' Its payment: the note's payment form (by its code in the fiscal documents, NR_TIPO_PADRAO_IMPORTACAO) for its total.
            ' A billing note's services, with their list item.
            Dim Servicos As ADODB.Recordset = Nothing
            If Tabela = "TBL_NOTAS_FATURAMENTO" Then
                Servicos = New ADODB.Recordset
                Servicos.Open(Comando("SELECT S.*, L.DS_CODIGO_LISTA FROM DBO.TBL_NOTAS_FATURAMENTO_SERVICOS S LEFT JOIN DBO.TBL_MATERIAIS M ON M.CD_MATERIAL = S.CD_SERVICO LEFT JOIN DBO.TBL_SERVICOS_LISTA_SERVICOS L ON L.CD_LISTA = M.CD_LISTA_SERVICO WHERE S.CD_LANCAMENTO = ? ORDER BY S.CD_ITEM", Codigo))
            End If
            Dim Pagamentos As New List(Of KeyValuePair(Of String, Decimal))
            If Val(Nota.Fields("CD_FORMA_PAGAMENTO").Value & "") > 0 Then Pagamentos.Add(New KeyValuePair(Of String, Decimal)(Codigo_Pagamento(Nota.Fields("CD_FORMA_PAGAMENTO").Value), Valor_Campo(Nota.Fields("VL_TOTAL").Value)))
            Dim Documento As New XmlDocument With {.PreserveWhitespace = True}
            Documento.LoadXml(Montar_NFe("55", Chave, cNF, cDV, Serie, Numero, Emissao, tpEmis, Ambiente(), "VENDA", Nota.Fields("NR_CPFCNPJ_DESTINATARIO").Value & "", Nota.Fields("DS_DESTINATARIO").Value & "", Val(Nota.Fields("CD_DESTINATARIO").Value & ""),
                                         Itens, Pagamentos, False, Nota, Servicos))
            Itens.Close()
            If Servicos IsNot Nothing Then Servicos.Close()
            Nota.Close()
            Salvar(Documento, Arquivo_Origem(Chave, "0"))
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    Public Sub XML_NFE_Faturamento(ByRef Chave As String, ByVal Lancamento As Long)
        XML_NFE_55(Chave, "TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO", Lancamento)
    End Sub

    Public Sub XML_NFE_Outras_Notas_3_10(ByRef Chave As String, ByVal Codigo As Integer)
        XML_NFE_55(Chave, "TBL_NOTAS_EMITIDAS", "CD_NOTA", Codigo)
    End Sub


End Class

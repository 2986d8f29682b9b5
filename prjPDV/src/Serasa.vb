' Queries a remote SOAP web service for an account balance or a company summary, shows the result
' in message boxes and reports progress on the main form's status bar. The two XML_ builders write
' a request body into Consulta_Serasa.xml beside the executable and then call WS_Enviar. WS_Enviar
' reads that file back, has Enviar_Soap_XML wrap it in a SOAP envelope and post it, and hands the
' reply to Ler_XML_RetornoWS. Ler_XML_RetornoWS saves the reply to Retorno_Serasa.xml and scans it
' for status, message and balance elements. WebService and Ambiente_Serasa look up endpoint
' settings in the database, filtered by the shared Codigo_Empresa and Codigo_Filial values, and
' errors go to Trata_Erros rather than being thrown.
Imports System.Data.SqlClient
Imports System.Data
Imports System.Xml
Imports System.IO
Imports System.Text
Imports System.Web
Imports System.Net
Imports System.Threading
Imports Microsoft.Win32

Public Class Serasa
    ''' <summary>
    ''' Looks up the schema and URL configured for the named service for the current company, branch
    ''' and environment, and returns them through the ByRef parameters. It returns True only when a
    ''' row is found. With no row it warns the user and returns False. On an exception it reports
    ''' the error and falls through to the function's default of False, leaving the ByRef values
    ''' untouched.
    ''' </summary>
    Public Function WebService(Ds_Servico As String, ByRef Ds_Schema As String, ByRef Ds_URL As String) As Boolean
        Try
            'LINK DO SERVICO É O QUE SERÁ USADO
            frm_Principal.st_Status.Text = "Aguarde... Consultando WebServices Serasa."
            ' DoEvents lets the status bar repaint before the blocking database query runs.
            Application.DoEvents()
            Dim Rst As New ADODB.Recordset
            Dim Sql As String
            With Rst
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor gives a real RecordCount for the check below, where a
                ' server-side cursor can report -1.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            ' Single quotes in the service name are doubled so the literal stays intact. The
            ' environment number comes from Ambiente_Serasa, which runs its own query first and
            ' may show its own message box.
            Sql = "SELECT DS_SCHEMA, DS_URL FROM DBO.TBL_SERASA_WEBSERVICE" & " WHERE DS_SERVICO = '" & Replace(Ds_Servico, "'", "''") & "'" & " AND CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial & " AND NR_AMBIENTE = " & Ambiente_Serasa()
            Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, "", Rst, Sql)
            Sql = vbNullString
            If Rst.RecordCount <= 0 Then
                MsgBox("WebService Serasa não Configurado! Verifique o Cadastro de WebService Serasa.", MsgBoxStyle.Critical, My.Application.Info.Title)
                Rst.Close()
                Return False
            Else
                ' If several rows match, only the first row's values are returned.
                Ds_Schema = Rst.Fields("DS_SCHEMA").Value
                Ds_URL = Rst.Fields("DS_URL").Value
                Rst.Close()
                Rst = Nothing
            End If
            frm_Principal.st_Status.Text = "Pronto."
            Return True
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Function
    ''' <summary>
    ''' Returns the environment number configured for the current branch and company as a string.
    ''' When no row exists, or the query throws, it falls back to "2", which the warning text
    ''' presents as the homologation environment. If several rows match, only the first is read.
    ''' </summary>
    Public Function Ambiente_Serasa() As String
        Try
            frm_Principal.st_Status.Text = "Aguarde... Consultando Ambiente Serasa."
            Application.DoEvents()
            Dim Rst As New ADODB.Recordset
            Dim Sql As String
            With Rst
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            Sql = "SELECT NR_AMBIENTE FROM DBO.TBL_SERASA_CONFIGURACOES WHERE CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa
            Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, "", Rst, Sql)
            Sql = vbNullString
            If Rst.RecordCount <= 0 Then
                MsgBox("Ambiente Serasa não está Configurado para a Filial Atual." & Chr(13) & "[ AMBIENTE DE HOMOLOGAÇÃO ]", MsgBoxStyle.Critical, My.Application.Info.Title)
                Rst.Close()
                Return "2"
            Else
                Dim Nr_Ambiente As String = Rst.Fields("NR_AMBIENTE").Value
                Rst.Close()
                Return Nr_Ambiente
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            Return "2"
        End Try
    End Function
    ''' <summary>
    ''' Sends the previously generated request file to Ds_URL with Ds_Metodo as the SOAPAction, then
    ''' passes the parsed reply and the account e-mail on for display. One of the XML_ builders must
    ''' have written Consulta_Serasa.xml first. A missing or empty file stops here with a message
    ''' before any network call.
    ''' </summary>
    Public Sub WS_Enviar(ByVal Ds_Metodo As String, Ds_URL As String, Ds_Email As String)
        Dim Ds_Resposta_WS As String = ""
        If Not File.Exists(My.Application.Info.DirectoryPath & "\Consulta_Serasa.xml") Then
            MsgBox("Arquivo [ XML ] para Envio não existe.", MsgBoxStyle.Critical, My.Application.Info.Title)
            Exit Sub
        End If
        frm_Principal.st_Status.Text = "Aguarde... Carregando Dados do Lote XML."
        Application.DoEvents()
        Dim Arquivo As StreamReader
        Arquivo = File.OpenText(My.Application.Info.DirectoryPath & "\Consulta_Serasa.xml")
        ' Despite its name, Ds_Resposta_WS holds the request body read from disk here, not a
        ' reply.
        Ds_Resposta_WS = Arquivo.ReadToEnd
        Arquivo.Close()
        If Len(Ds_Resposta_WS) <= 0 Then
            MsgBox("Arquivo [ XML de Dados ] para Envio sem Informação.", MsgBoxStyle.Critical, My.Application.Info.Title)
            Exit Sub
        End If
        Try
            frm_Principal.st_Status.Text = "Aguarde... WebService de Envio Serasa."
            Application.DoEvents()
            Dim XML As New XmlDocument
            ' Enviar_Soap_XML returns Nothing after reporting its own error, so the check below
            ' skips parsing in that case.
            XML = Enviar_Soap_XML(Ds_URL, Ds_Resposta_WS, Ds_Metodo)
            If XML IsNot Nothing Then Call Ler_XML_RetornoWS(XML.OuterXml, Ds_Email)
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Wraps Ds_Dados in a SOAP 1.1 envelope, posts it to Ds_URL and returns the reply parsed as an
    ''' XmlDocument. Any failure is reported through Trata_Erros, after which the function returns
    ''' Nothing. This covers a bad URL, an HTTP error status (GetResponse throws a WebException) and
    ''' a reply that is not XML.
    ''' </summary>
    Private Function Enviar_Soap_XML(Ds_URL As String, Ds_Dados As String, Ds_Metodo As String) As XmlDocument
        Try
            Dim Requisicao As HttpWebRequest = DirectCast(WebRequest.Create(Ds_URL), HttpWebRequest)
            Dim Resposta As HttpWebResponse
            Dim Leitor As StreamReader
            Dim Soap_XML As New XmlDocument
            Dim Soap_XML_Resposta As XmlDocument
            Dim XML_String_Enviar As String
            Dim Xml_Principal As String = ""
            ' Starting Mid at 39 drops the first 38 characters, the length of the XML declaration
            ' that XmlTextWriter writes with UTF-8, so no declaration ends up inside Body. The con
            ' prefix used by the generated elements is declared on this envelope, which lets
            ' LoadXml accept them.
            Xml_Principal = "<soapenv:Envelope xmlns:soapenv=" & Chr(34) & "http://schemas.xmlsoap.org/soap/envelope/" & Chr(34) & " xmlns:con=" & Chr(34) & "ConsultaCPF" & Chr(34) & ">" & "<soapenv:Header/><soapenv:Body>" & Mid(Ds_Dados, 39, Len(Ds_Dados)) & "</soapenv:Body></soapenv:Envelope>"
            Requisicao.Headers.Add("SOAPAction", Ds_Metodo)
            '------------------------------------------------
            'Tratativa do Proxy
            Dim IE As RegistryKey
            ' Proxy settings come from the current user's Windows Internet Settings key, opened
            ' read-only.
            IE = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Internet Settings", False)
            If IE.GetValue("ProxyEnable") = 1 Then
                ' ProxyServer is expected as host:port. For example, "proxy:8080" gives host
                ' "proxy" and port 8080 through an implicit string-to-Integer conversion. A value
                ' without a port throws and is reported by the outer Catch.
                Dim server() As String = Split(IE.GetValue("ProxyServer"), ":")
                Dim ProxyUri As String = server(0)
                Dim Porta As Integer = server(1)
                ' The proxy user and password are asked for in a modal dialog on every request
                ' that uses a proxy. They are read from the dialog's text boxes after it closes.
                frm_Senha_Proxy.ShowDialog()
                Dim Proxy_Credencial As New NetworkCredential(frm_Senha_Proxy.txt_Usuario.Text, frm_Senha_Proxy.txt_Senha.Text, "")
                'define o proxy 
                Dim myproxy As New WebProxy(ProxyUri, Porta)
                myproxy.Credentials = Proxy_Credencial
                Requisicao.Proxy = myproxy
            End If
            '------------------------------------------------
            'Solicita Requisição para o Servidor Webservice
            Soap_XML.LoadXml(Xml_Principal)
            ' Loading the envelope and taking OuterXml checks that it is well-formed before any
            ' network traffic, since a malformed body throws here.
            XML_String_Enviar = Soap_XML.OuterXml
            With Requisicao
                .Method = "POST"
            End With
            Dim request_Envio_Xml As New ASCIIEncoding()
            ' ContentLength must be the UTF-8 byte count rather than the character count, so
            ' accented text is measured correctly. It has to be set before GetRequestStream is
            ' called.
            Dim byte1() As Byte = UTF8Encoding.UTF8.GetBytes(XML_String_Enviar)
            Requisicao.ContentLength = byte1.Length
            Requisicao.ContentType = "text/xml;charset=" & Chr(34) & "utf-8" & Chr(34)
            ' With KeepAlive off, the connection is not kept for reuse after this single exchange.
            Requisicao.KeepAlive = False
            Dim streamOut As IO.Stream = Requisicao.GetRequestStream()
            streamOut.Write(byte1, 0, byte1.Length)
            streamOut.Close()
            '------------------------------------------------
            'Faz a leitura da resposta para o Webservice
            Resposta = DirectCast(Requisicao.GetResponse(), HttpWebResponse)
            Try
                Leitor = New StreamReader(Resposta.GetResponseStream)
                Soap_XML_Resposta = New XmlDocument
                Soap_XML_Resposta.LoadXml(Leitor.ReadToEnd)
                Leitor.Close()
            Finally
                ' Finally closes the response even when the body fails to load as XML, releasing
                ' the connection before the exception reaches the outer Catch.
                Resposta.Close()
            End Try
            Return Soap_XML_Resposta
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Function
    ''' <summary>
    ''' Saves the raw reply to Retorno_Serasa.xml, reads it back with a forward-only reader and
    ''' shows the outcome. Names are compared as XmlTextReader.Name returns them, with any prefix
    ''' included, so a prefixed Saldo, Mensagem or Status element would not match.
    ''' </summary>
    Public Sub Ler_XML_RetornoWS(ByVal Ds_Resposta_WS As String, Ds_Email As String)
        Try
            Dim Consulta_Serasa As StreamWriter = File.CreateText(My.Application.Info.DirectoryPath & "\Retorno_Serasa.xml")
            Consulta_Serasa.Write(Ds_Resposta_WS)
            Consulta_Serasa.Close()
            Thread.Sleep(200)
            Dim ConsultaSerasa As New XmlTextReader(My.Application.Info.DirectoryPath & "\Retorno_Serasa.xml")
            ' With DTD processing prohibited, a reply that contains a DTD throws and is reported
            ' instead of being processed.
            ConsultaSerasa.DtdProcessing = DtdProcessing.Prohibit
            Dim Tp_Consulta As String = ""
            Dim MensagemServico As String = ""
            Dim Saldo As String = ""
            Dim MensagemStatus As String = ""
            ' Tp_Consulta is set when the operation's response element appears, and the Saldo,
            ' Mensagem and Status values are only captured after that point. ReadString returns an
            ' element's text content.
            While ConsultaSerasa.Read
                'AQUI PEGA O QUE ELE QUER
                If ConsultaSerasa.Name = "ConsultaSaldoClienteResponse" Then
                    Tp_Consulta = "ConsultaSaldoClienteResponse"
                End If
                If ConsultaSerasa.Name = "ConsultaSinteseEmpresarialSERASAResponse" Then
                    Tp_Consulta = "ConsultaSinteseEmpresarialSERASAResponse"
                End If
                ' CASO SEJA CONSULTA DE SALDO
                If Tp_Consulta = "ConsultaSaldoClienteResponse" Then
                    frm_Principal.st_Status.Text = "Aguarde... Lendo Retorno de Envio Serasa."
                    Application.DoEvents()
                    If ConsultaSerasa.Name = "Saldo" Then
                        frm_Principal.st_Status.Text = "Aguarde... Verificando Saldo Serasa."
                        Application.DoEvents()
                        Saldo = ConsultaSerasa.ReadString()
                    End If
                    If ConsultaSerasa.Name = "Mensagem" Then
                        frm_Principal.st_Status.Text = "Aguarde... Verificando Mensagem Serasa."
                        Application.DoEvents()
                        MensagemServico = ConsultaSerasa.ReadString()
                    End If
                    If ConsultaSerasa.Name = "Status" Then
                        frm_Principal.st_Status.Text = "Aguarde... Verificando Status Serasa."
                        Application.DoEvents()
                        MensagemStatus = ConsultaSerasa.ReadString()
                    End If
                    ' CASO SEJA SINTESE EMPRESARIAL
                ElseIf Tp_Consulta = "ConsultaSinteseEmpresarialSERASAResponse" Then
                    If ConsultaSerasa.Name = "Mensagem" Then
                        frm_Principal.st_Status.Text = "Aguarde... Verificando Mensagem Serasa."
                        Application.DoEvents()
                        MensagemServico = ConsultaSerasa.ReadString()
                    End If
                    If ConsultaSerasa.Name = "Status" Then
                        frm_Principal.st_Status.Text = "Aguarde... Verificando Status Serasa."
                        Application.DoEvents()
                        MensagemStatus = ConsultaSerasa.ReadString()
                    End If
                End If
            End While
            ' Status must be exactly the lowercase text "true". A successful summary query shows
            ' nothing here. Any other status, including none found, shows Mensagem as the reason,
            ' which is blank if no message element was read.
            If MensagemStatus = "true" Then
                If Tp_Consulta = "ConsultaSaldoClienteResponse" Then
                    ' The "Standard" format shows the balance with digit grouping and two
                    ' decimals, following the current culture.
                    MsgBox("Conta: " & Ds_Email & vbNewLine & vbNewLine & "Seu Saldo Atual é de : " & Format(Saldo, "Standard"), MsgBoxStyle.Information, My.Application.Info.Title)
                End If
            Else
                MsgBox("Consulta não Realizada" & vbNewLine & vbNewLine & "Motivo: " & MensagemServico, MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If
            ConsultaSerasa.Close()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a balance request for the branch's configured account and sends it. The previous
    ''' request file is deleted first so the writer starts from an empty file. The e-mail and the
    ''' stored password come from the branch configuration table, and the password passes through
    ''' Criptografia.clsCrypto before it is written as element text.
    ''' </summary>
    Public Sub XML_Consulta_Saldo()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Gerando Arquivo Consulta Saldo Serasa."
            Application.DoEvents()
            If File.Exists(My.Application.Info.DirectoryPath & "\Consulta_Serasa.xml") Then
                File.Delete(My.Application.Info.DirectoryPath & "\Consulta_Serasa.xml")
            End If
            Dim SalvaXML As New XmlTextWriter(My.Application.Info.DirectoryPath & "\Consulta_Serasa.xml", Encoding.UTF8)
            Dim Criptografia As New Cryptografia
            Dim Ds_Email As String = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "DS_EMAIL", "TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SERASA", "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa, "", "", False)
            Dim Ds_Senha_Email As String = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "DS_EMAIL_SENHA", "TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SERASA", "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa, "", "", False)
            Ds_Senha_Email = Criptografia.clsCrypto(Ds_Senha_Email, False)
            SalvaXML.WriteStartDocument()
            ' These names carry the con prefix with no namespace declaration in this file. The
            ' prefix is bound only when Enviar_Soap_XML places the body inside its envelope.
            SalvaXML.WriteStartElement("con:ConsultaSaldoCliente")
            SalvaXML.WriteElementString("con:EMail", Ds_Email)
            SalvaXML.WriteElementString("con:Senha", Ds_Senha_Email)
            SalvaXML.WriteEndElement()
            ' Closing the writer flushes the file so WS_Enviar can read it immediately.
            SalvaXML.Close()
            ' The endpoint and SOAPAction are fixed here rather than taken from WebService. The
            ' e-mail is passed along only for the balance message.
            WS_Enviar("ConsultaCPF/ConsultaSaldoCliente", "http://www.consultacpf.com/webservices/producao/consultacpf.asmx", Ds_Email)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same flow as XML_Consulta_Saldo, adds Ds_Documento as a Documento element, and
    ''' posts to a different fixed endpoint with the summary SOAPAction.
    ''' </summary>
    Public Sub XML_Consulta_Sintese_Cadastral(ByVal Ds_Documento As String)
        Try
            frm_Principal.st_Status.Text = "Aguarde... Gerando Arquivo Consulta Saldo Serasa."
            Application.DoEvents()
            If File.Exists(My.Application.Info.DirectoryPath & "\Consulta_Serasa.xml") Then
                File.Delete(My.Application.Info.DirectoryPath & "\Consulta_Serasa.xml")
            End If
            Dim SalvaXML As New XmlTextWriter(My.Application.Info.DirectoryPath & "\Consulta_Serasa.xml", Encoding.UTF8)
            Dim Criptografia As New Cryptografia
            Dim Ds_Email As String = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "DS_EMAIL", "TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SERASA", "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa, "", "", False)
            Dim Ds_Senha_Email As String = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "DS_EMAIL_SENHA", "TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SERASA", "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa, "", "", False)
            Ds_Senha_Email = Criptografia.clsCrypto(Ds_Senha_Email, False)
            SalvaXML.WriteStartDocument()
            SalvaXML.WriteStartElement("con:ConsultaSinteseEmpresarialSERASA")
            SalvaXML.WriteElementString("con:EMail", Ds_Email)
            SalvaXML.WriteElementString("con:Senha", Ds_Senha_Email)
            SalvaXML.WriteElementString("con:Documento", Ds_Documento)
            SalvaXML.WriteEndElement()
            SalvaXML.Close()
            ' The reply is recognised by its ConsultaSinteseEmpresarialSERASAResponse element, and
            ' only a failure status produces a message.
            WS_Enviar("ConsultaCPF/ConsultaSinteseEmpresarialSERASA", "http://www.consultacpf.com/webservices/test-drive/consultacpf.asmx", Ds_Email)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub
End Class

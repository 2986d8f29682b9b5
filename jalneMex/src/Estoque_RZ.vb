' Builds the Redução Z and Estoque XML documents from database views, optionally signs them,
' stores them in the database, sends them to the BlocoX web service and records each outcome.
' Generation writes <caminhoArquivo>.xml plus a copy inside a folder of the same name. The Gravar
' methods read that copy into an IM_XML column. The Transmitir methods have ImportarDados zip the
' folder, post the zip, delete both files and parse the reply. Pending replies go to
' consultarWsPafEstoque, which polls with a signed Manutencao query and updates TBL_PDV_REDUCAO_Z
' or TBL_PDV_PAF_REQUISITO_LIX. Signing depends on a non-empty _descricaoCertificado, set by the
' constructor or Busca_X509, and the class relies on shared program state such as CnBanco,
' Codigo_Empresa, Codigo_Filial, Codigo_Impressora and st_Status.
Imports System.Xml.Schema
Imports System.Xml.XPath
Imports System.Xml
Imports System.Text
Imports System.Xml.Serialization
Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml

Imports System.Security.Cryptography

Imports System.Data.SqlClient
Imports ADODB
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Servico.ImportacaoDados
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Servico.PafManutencao

''' <summary>
''' One instance holds the credential data, the certificate description and the last validation
''' report for one run. The database connection and the company, branch and printer codes it uses
''' are program-wide values, not members of this class.
''' </summary>
Public Class Estoque_RZ

    ''' <summary>
    ''' Filled by GetConfiguracoes_Ambiente from the configuration row for the current empresa and
    ''' filial. It stays Nothing when the view has no row or the query throws.
    ''' </summary>
    Private ConfiguracoesAmbiente As ConfiguracoesAmbiente
    ''' <summary>
    ''' Supplies NumeroCredenciamento to both XML headers. It is Nothing after the default
    ''' constructor, so header building then fails inside the builders' own Try blocks.
    ''' </summary>
    Private InformacoesCredenciamento As DadosCredenciamentoPAF
    ''' <summary>
    ''' Receives the validation report from ValidaXml when the caller passes a non-zero Nr_Tela_NFe
    ''' instead of showing a message box.
    ''' </summary>
    Private Erros As String = String.Empty
    Private Nr_Ambiente As Integer = 2
    Private CodReducaoZ As Integer = 0

    ''' <summary>
    ''' Subject name of the chosen certificate. A non-empty value is what makes GerarXMLReducaoZ and
    ''' GerarXMLEstoque sign their output. Busca_X509 overwrites it and clears it when no
    ''' certificate is found.
    ''' </summary>
    Private _descricaoCertificado As String

    ' In the program's PafEcf folder, as it is named where the program creates it: under Mono a
    ' second spelling (PAFECF) would be a second folder, and the Menu Fiscal's files would part.
    Private CaminhoTemporarioEstoque As String = My.Application.Info.DirectoryPath + "\PafEcf\Fisco_Estoque\Temporario"
    ''' <summary>
    ''' These folders are created by CriarDiretoriiosArquivosReducaoZ from the constructor.
    ''' CaminhoTemporarioWS receives the Retorno_WS file that LerRetorno writes.
    ''' </summary>
    Private CaminhoTemporario As String = My.Application.Info.DirectoryPath + "\PafEcf\Fisco_ReducaoZ\Temporario"
    Private CaminhoTemporarioWS As String = My.Application.Info.DirectoryPath + "\PafEcf\WS\Temporario"

    ''' <summary>
    ''' Shared by every instance because ValidationHandler is Shared and can reach only shared
    ''' fields. ValidaXml zeroes them before each run and reads them afterwards.
    ''' </summary>
    Private Shared ErrorsCount As Integer = 0
    Private Shared ErrorMessage As String = ""
    Private Shared ErrorMessage_Tecnica As String = ""

#Region "Construtores"

    ''' <summary>
    ''' Construtor Padrão
    ''' </summary>
    ''' <remarks></remarks>

    Public Sub New()


    End Sub

    ''' <summary>
    ''' Consutrodr Usando a Conxão
    ''' </summary>
    ''' <param name="_Conexao">Conexao de Banco de Dados</param>
    ''' <remarks></remarks>
    Public Sub New(_Conexao As Conexao, _dados As DadosCredenciamentoPAF, ByVal descricaoCertificado As String)

        ' The steps run in order inside one Try. If Conectar throws, the credentials, folders,
        ' configuration and certificate description are all left unset, and an unset description
        ' means generated XML is written unsigned.
        Try

            _Conexao.Conectar(True)

            InformacoesCredenciamento = _dados

            ' The working folders are created before anything writes files. Folders that already
            ' exist are left as they are.
            CriarDiretoriiosArquivosReducaoZ()
            GetConfiguracoes_Ambiente()

            _descricaoCertificado = descricaoCertificado

        Catch ex As Exception
            ' Errors are reported through Trata_Erros with the method name appended, and the
            ' object is still constructed, only partly initialised.
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

#End Region

    'Gerar arquivo
    Public Function GerarArquivoReducaoZ(ByVal codigoReducaoZ As Integer, colecaoCertificados As X509Certificate2Collection, ByVal caminhoArquivo As String) As String

        ' Order of work: GerarXMLReducaoZ writes <caminhoArquivo>.xml and a copy inside folder
        ' caminhoArquivo, then GravarXMLReducao stores that copy. Transmit later with the same
        ' caminhoArquivo, because transmission zips and then deletes that folder.
        Try

            Dim arquivo = GerarXMLReducaoZ(codigoReducaoZ, colecaoCertificados, caminhoArquivo)

            ' GerarXMLReducaoZ returns an empty string on any failure, including a missing header
            ' row that leaves the file unreadable. In that case the database update is skipped and
            ' the user is told.
            If arquivo <> "" Then
                GravarXMLReducao(caminhoArquivo, codigoReducaoZ)
            Else
                MsgBox("Falha na Geração do Xml")
                Return String.Empty
            End If

            Return arquivo

        Catch ex As Exception
            ' Exceptions not handled inside the callees are swallowed here. The caller gets an
            ' empty string, the same value as a generation failure.
            Return ""
        End Try

    End Function

    'Gerar arquivo estoque
    Public Function GerarArquivoEstoque(ByVal codImpressora As Integer, ByVal caminhoArquivo As String, ByVal DataInicial As String, ByVal DataFinal As String, colecaoCertificados As X509Certificate2Collection) As String

        ' The database row is written even when generation failed. GravarXMLEstoque still finds or
        ' creates the period's row and skips only the XML column when the folder copy is missing.
        ' The return value is Nothing if GerarXMLEstoque threw.
        Dim XmlEstoque = GerarXMLEstoque(codImpressora, caminhoArquivo, DataInicial, DataFinal, colecaoCertificados)

        GravarXMLEstoque(DataInicial, DataFinal, caminhoArquivo)

        Return XmlEstoque
    End Function

    'Transmitir
    Public Function Transmitir(ByVal codigoReducaoZ As Integer, ByVal caminhoArquivo As String, ByVal ambiente As Integer, colecaoCertificados As X509Certificate2Collection) As String
        ' Thin public wrapper. An ambiente of 1 selects the first service address inside
        ' TransmitirSEFAZ, and any other value selects the second.
        Return TransmitirSEFAZ(codigoReducaoZ, caminhoArquivo, ambiente, colecaoCertificados)
    End Function

    'Transmitir Estoque
    Public Function TransmitirEstoque(ByVal caminhoArquivo As String, ByVal ambiente As Integer, ByVal idDocumento As Integer, colecaoCertificados As X509Certificate2Collection) As String
        ' idDocumento is the CD_ID of the TBL_PDV_PAF_REQUISITO_LIX row that GravarXMLEstoque
        ' found or created for the same period. The reply's outcome is written back to that row.
        Return TransmitirSEFAZEstoque(caminhoArquivo, ambiente, idDocumento, colecaoCertificados)
    End Function

    ''' <summary>
    ''' Keeps one TBL_PDV_PAF_REQUISITO_LIX row per empresa, filial and exact DT_INICIAL/DT_FINAL
    ''' pair, then loads the generated XML copy into that row's IM_XML column.
    ''' </summary>
    Private Sub GravarXMLEstoque(ByVal dataInicial As String, ByVal dataFinal As String, ByVal caminhoArquivo As String)
        Try

            Dim Sql As String = ""
            Dim Rst As Recordset

            Dim idDocumento As Integer

            Rst = New ADODB.Recordset
            Rst.ActiveConnection = CnBanco
            Rst.CursorLocation = CursorLocationEnum.adUseClient

            If Rst.State = 1 Then Rst.Close()

            ' Dates are embedded as text, with single quotes doubled, and converted by SQL Server.
            ' A match needs both dates equal, so running again for the same period reuses the row
            ' instead of adding one.
            Sql = "SELECT * FROM dbo.TBL_PDV_PAF_REQUISITO_LIX " & _
                                 "WHERE CD_EMPRESA = " & Codigo_Empresa & " AND " & _
                                "CD_FILIAL = " & Codigo_Filial & " AND " & _
                                "DT_INICIAL = CONVERT(DATETIME, '" & Replace(dataInicial, "'", "''") & "',102) AND " & _
                                "DT_FINAL = CONVERT(DATETIME, '" & Replace(dataFinal, "'", "''") & "',102) "

            Rst.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

            Sql = String.Empty

            ' With no row, one is inserted with X_TRANSMITIDO = 0 and its CD_ID is read after
            ' Update. An existing row keeps its earlier transmission flag and receipt.
            If Rst.RecordCount <= 0 Then
                Rst.AddNew()

                Rst.Fields("CD_EMPRESA").Value = Codigo_Empresa
                Rst.Fields("CD_FILIAL").Value = Codigo_Filial
                Rst.Fields("DT_INICIAL").Value = dataInicial
                Rst.Fields("DT_FINAL").Value = dataFinal
                Rst.Fields("X_TRANSMITIDO").Value = 0

                Rst.Update()
                idDocumento = Rst.Fields("CD_ID").Value
            ElseIf Rst.RecordCount > 0 Then
                idDocumento = Rst.Fields("CD_ID").Value
            End If

            ' Path of the copy GerarXMLEstoque placed inside the folder: for caminhoArquivo
            ' C:\E\EST_1 it is C:\E\EST_1\EST_1.xml. If that file is absent the method returns
            ' after the row step and IM_XML is left untouched.
            Dim xmlCaminho As String = String.Format("{0}\{1}.xml", caminhoArquivo, caminhoArquivo.Split("\").Last)
            If Not File.Exists(xmlCaminho) Then Return

            Dim RstConteudoXML As New Recordset

            st_Status.Text = "Aguarde... Gravando XML da Redução Z."
            Application.DoEvents()

            RstConteudoXML.ActiveConnection = CnBanco
            RstConteudoXML.CursorLocation = CursorLocationEnum.adUseClient

            ' A second recordset is opened on the same row by CD_ID, so the binary column can be
            ' assigned and saved under pessimistic locking.
            Sql = "SELECT IM_XML FROM DBO.TBL_PDV_PAF_REQUISITO_LIX " & _
                  "WHERE (CD_ID = " & idDocumento & ")"

            RstConteudoXML.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

            Sql = String.Empty

            If Trim$(xmlCaminho) <> "" Then

                st_Status.Text = "Aguarde... Salvando XML do Estoque."
                Application.DoEvents()

                ' The whole file is read into one byte array sized from Fs.Length and assigned to
                ' IM_XML as binary. For example, a 2048-byte file fills indexes 0 to 2047.
                Dim Fs As New FileStream(xmlCaminho, FileMode.Open, FileAccess.Read)
                Dim BArray(Fs.Length - 1) As Byte
                Fs.Read(BArray, 0, BArray.Length)
                Fs.Close()
                RstConteudoXML.Fields("IM_XML").Value = BArray
            End If

            RstConteudoXML.Update()

            RstConteudoXML.Close()
            RstConteudoXML = Nothing

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Sends the zipped Redução Z and maps the first SituacaoProcessamentoCodigo of the reply onto
    ''' the TBL_PDV_REDUCAO_Z row with CD_LANCAMENTO = codigoReducaoZ. It returns that code as text,
    ''' "1" when a receipt in the message reports success, or an exception message on failure.
    ''' Callers therefore receive status codes and error text in the same string.
    ''' </summary>
    Private Function TransmitirSEFAZ(ByVal codigoReducaoZ As Integer, ByVal caminhoArquivo As String, ByVal ambiente As Integer, colecaoCertificados As X509Certificate2Collection) As String
        Try
            Dim ws As New WSTransmissaoBlocoX.BlocoX

            Dim link = ""
            ' An ambiente of 1 selects the first address and any other value selects the second.
            ' The proxy is pointed at the chosen address before any call.
            If ambiente = 1 Then
                link = "http://webservices.sef.sc.gov.br/wsDfeSiv/BlocoX.asmx"
            Else
                link = "http://webservices.sathomologa.sef.sc.gov.br/wsDfeSiv/BlocoX.asmx"
            End If

            ws.Url = link

            If Not String.IsNullOrWhiteSpace(link) Then ws.Url = link

            ' Zipping happens only when the folder copy exists. The separator replacement leaves
            ' Windows paths unchanged and turns backslashes into the system separator elsewhere.
            If File.Exists(String.Format("{0}\{1}.xml", caminhoArquivo, caminhoArquivo.Split("\").Last).Replace("\", IO.Path.DirectorySeparatorChar)) Then
                Dim importador As New ImportarDados
                importador.ZiparXmlReducaoZ(caminhoArquivo)
            End If

            Dim conteudo() As Byte
            Dim retorno As String = String.Empty

            ' From here on caminhoArquivo names the zip, so C:\R\RZ_7 becomes C:\R\RZ_7.zip.
            ' Removing ".zip" below gives back the folder to delete.
            caminhoArquivo = String.Format("{0}.zip", caminhoArquivo).Replace("\", IO.Path.DirectorySeparatorChar)

            ' After a send, both the zip and the folder are deleted. A second transmission for the
            ' same path finds nothing to send until the file is generated again.
            If IO.File.Exists(caminhoArquivo) Then
                conteudo = IO.File.ReadAllBytes(caminhoArquivo)
                retorno = ws.TransmitirArquivo(conteudo)
                IO.File.Delete(caminhoArquivo)
                IO.Directory.Delete(caminhoArquivo.Replace(".zip", ""), True)
            Else
                ' With no zip, retorno stays empty, LoadXml throws, and the method returns that
                ' exception's message instead of a status code.
                MsgBox("XML zipado não encontrado.", MsgBoxStyle.Exclamation, "Atenção")
            End If

            'Pode continuar a transmissão ou não, foi validado o xml

            Dim xDoc As New System.Xml.XmlDocument
            xDoc.LoadXml(retorno)

            Dim situacao As XmlNodeList = xDoc.GetElementsByTagName("SituacaoProcessamentoCodigo")
            Dim mensagens As XmlNodeList = xDoc.GetElementsByTagName("Mensagem")
            Dim recibos As XmlNodeList = xDoc.GetElementsByTagName("Recibo")

            ' Codes are compared through implicit numeric conversion: 0 means pending, 1
            ' processed, anything else an error. A non-numeric code throws and ends in the Catch.
            ' When pending, the method waits 3 seconds, polls, and stores the polled code in the
            ' node so that it becomes the return value.
            If situacao(0).InnerText = 0 Then 'Pendente
                System.Threading.Thread.Sleep(3000)
                situacao(0).InnerText = consultarWsPafEstoque(recibos(0).InnerText, codigoReducaoZ, True, ambiente, colecaoCertificados)

            ElseIf situacao(0).InnerText = 1 Then 'Processado
                ' On success the receipt, the numeric status, the transmitted flag and the text
                ' 'Sucesso' are stored. The receipt's single quotes are doubled for the SQL
                ' literal.
                RepositorioBaseEmpresarial.ObterInstancia.Query(String.Format("UPDATE TBL_PDV_REDUCAO_Z SET DS_RECIBO = '{0}', CD_STATUS_TRANSMISSAO = {1}, X_TRANSMITIDA = 1, " & _
                                  "DS_ERRO_TRANSMISSSAO = 'Sucesso' WHERE CD_LANCAMENTO = {2}", Replace(recibos(0).InnerText, "'", "''"), Funcoes.ToInteger(situacao(0).InnerText, 0), codigoReducaoZ))

            Else 'Nao Processado

                Dim erroTrasmissao = mensagens(0).InnerText
                Dim recibo = ""
                ' Some rejections carry a receipt inside the message text, and the word after 'O
                ' recibo ' is taken: a text containing "O recibo 4567 foi" gives 4567. If the
                ' message also contains 'sucesso' the reduction is treated as accepted. Otherwise
                ' the error is stored and that receipt is polled.
                If erroTrasmissao IsNot Nothing AndAlso erroTrasmissao.Contains("O recibo") Then
                    recibo = Split(erroTrasmissao, "O recibo ")(1).Split(" ")(0)

                    If erroTrasmissao.Contains("sucesso") Then
                        RepositorioBaseEmpresarial.ObterInstancia.Query(String.Format("UPDATE TBL_PDV_REDUCAO_Z SET DS_ERRO_TRANSMISSSAO = 'Sucesso', CD_STATUS_TRANSMISSAO = 1, " & _
                                  "DS_RECIBO = '{0}', X_TRANSMITIDA = 1 WHERE CD_LANCAMENTO = {1}", Replace(recibo, "'", "''"), codigoReducaoZ))
                        ' The Integer 1 converts implicitly to the String "1", and the final
                        ' Return is skipped.
                        Return 1
                    Else
                        ' Apostrophes are removed from the message rather than doubled, so the
                        ' stored text can differ from the service's wording.
                        RepositorioBaseEmpresarial.ObterInstancia.Query(String.Format("UPDATE TBL_PDV_REDUCAO_Z SET DS_ERRO_TRANSMISSSAO = '{0}', CD_STATUS_TRANSMISSAO = {1}," & _
                                  "DS_RECIBO = '{2}' WHERE CD_LANCAMENTO = {3}", mensagens(0).InnerText.Replace("'", ""), Funcoes.ToInteger(situacao(0).InnerText, 0), Replace(recibo, "'", "''"), codigoReducaoZ))
                        situacao(0).InnerText = consultarWsPafEstoque(recibo, codigoReducaoZ, True, ambiente, colecaoCertificados)
                    End If
                Else
                    ' With no receipt in the message, only the error text and code are stored, and
                    ' X_TRANSMITIDA is left as it was.
                    RepositorioBaseEmpresarial.ObterInstancia.Query(String.Format("UPDATE TBL_PDV_REDUCAO_Z SET DS_ERRO_TRANSMISSSAO = '{0}', " & _
                                  "CD_STATUS_TRANSMISSAO = {1} WHERE CD_LANCAMENTO = {2}", mensagens(0).InnerText.Replace("'", ""), Funcoes.ToInteger(situacao(0).InnerText, 0), codigoReducaoZ))
                End If

            End If

            Return situacao(0).InnerText

        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Same send-and-record flow as TransmitirSEFAZ, applied to the stock file. Results go to the
    ''' TBL_PDV_PAF_REQUISITO_LIX row with CD_ID = idDocumento, which keeps the receipt in NR_RECIBO
    ''' and gets no numeric status column.
    ''' </summary>
    Private Function TransmitirSEFAZEstoque(ByVal caminhoArquivo As String, ByVal ambiente As Integer, ByVal idDocumento As Integer, colecaoCertificados As X509Certificate2Collection) As String
        Try
            Dim ws As New WSTransmissaoBlocoX.BlocoX

            Dim link = ""
            If ambiente = 1 Then
                link = "http://webservices.sef.sc.gov.br/wsDfeSiv/BlocoX.asmx"
            Else
                link = "http://webservices.sathomologa.sef.sc.gov.br/wsDfeSiv/BlocoX.asmx"
            End If

            If Not String.IsNullOrWhiteSpace(link) Then ws.Url = link

            ' The path is used as given, with backslashes, both for the existence check and for
            ' building the zip name.
            If File.Exists(String.Format("{0}\{1}.xml", caminhoArquivo, caminhoArquivo.Split("\").Last)) Then
                Dim importador As New ImportarDados
                importador.ZiparXmlReducaoZ(caminhoArquivo)
            End If

            Dim conteudo() As Byte
            Dim retorno As String = String.Empty

            caminhoArquivo = String.Format("{0}.zip", caminhoArquivo)

            If IO.File.Exists(caminhoArquivo) Then
                conteudo = IO.File.ReadAllBytes(caminhoArquivo)
                retorno = ws.TransmitirArquivo(conteudo)
                IO.File.Delete(caminhoArquivo)
                IO.Directory.Delete(caminhoArquivo.Replace(".zip", ""), True)
            Else
                MsgBox("XML zipado não encontrado.", MsgBoxStyle.Exclamation, "Atenção")
            End If

            'Pode continuar a transmissão ou não, foi validado o xml

            Dim xDoc As New System.Xml.XmlDocument
            xDoc.LoadXml(retorno)

            Dim situacao As XmlNodeList = xDoc.GetElementsByTagName("SituacaoProcessamentoCodigo")
            Dim mensagens As XmlNodeList = xDoc.GetElementsByTagName("Mensagem")
            Dim recibos As XmlNodeList = xDoc.GetElementsByTagName("Recibo")

            ' When pending, the receipt is polled after 3 seconds, but the poll's code is not
            ' copied back into the node. The method therefore returns the original pending code,
            ' while the row itself receives the polled outcome.
            If situacao(0).InnerText = 0 Then 'Pendente
                System.Threading.Thread.Sleep(3000)
                consultarWsPafEstoque(recibos(0).InnerText, idDocumento, False, ambiente, colecaoCertificados)

            ElseIf situacao(0).InnerText = 1 Then 'Processado
                RepositorioBaseEmpresarial.ObterInstancia.Query(String.Format("UPDATE TBL_PDV_PAF_REQUISITO_LIX SET NR_RECIBO = '{0}', X_TRANSMITIDO = 1 WHERE CD_ID = {1}", _
                                    Replace(recibos(0).InnerText, "'", "''"), idDocumento))

            Else 'Nao Processado

                Dim erroTrasmissao = mensagens(0).InnerText
                Dim recibo = ""
                ' Same receipt extraction as the Redução Z path. A message containing 'sucesso'
                ' marks the row transmitted and returns "1".
                If erroTrasmissao IsNot Nothing AndAlso erroTrasmissao.Contains("O recibo") Then
                    recibo = Split(erroTrasmissao, "O recibo ")(1).Split(" ")(0)

                    If erroTrasmissao.Contains("sucesso") Then
                        RepositorioBaseEmpresarial.ObterInstancia.Query(String.Format("UPDATE TBL_PDV_PAF_REQUISITO_LIX SET NR_RECIBO = '{0}', X_TRANSMITIDO = 1, " & _
                                  "DS_ERRO_TRANSMISSSAO = 'Sucesso' WHERE  CD_ID = {1}", Replace(recibo, "'", "''"), idDocumento))
                        Return 1
                    Else
                        RepositorioBaseEmpresarial.ObterInstancia.Query(String.Format("UPDATE TBL_PDV_PAF_REQUISITO_LIX SET DS_ERRO_TRANSMISSSAO = '{0}',NR_RECIBO = '{1}' WHERE CD_ID = {2}", _
                                  mensagens(0).InnerText.Replace("'", ""), Replace(recibo, "'", "''"), idDocumento))
                        situacao(0).InnerText = consultarWsPafEstoque(recibo, idDocumento, False, ambiente, colecaoCertificados)
                    End If
                Else
                    RepositorioBaseEmpresarial.ObterInstancia.Query(String.Format("UPDATE TBL_PDV_PAF_REQUISITO_LIX SET DS_ERRO_TRANSMISSSAO = '{0}' WHERE CD_ID = {1}", _
                                  mensagens(0).InnerText.Replace("'", ""), idDocumento))
                End If

            End If

            Return situacao(0).InnerText

        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Builds the Manutencao/Mensagem/Recibo query document for one receipt and passes it to
    ''' Funcoes.AssinarXml with Manutencao as the element name. The receipt text is inserted as
    ''' given, without escaping.
    ''' </summary>
    Private Function RetornarXMLConsultaBlocoX(ByVal codigoRecibo As String, colecaoCertificados As X509Certificate2Collection) As String

        Dim xmlConsulta As New StringBuilder

        xmlConsulta.AppendLine("<?xml version=""1.0"" encoding=""utf-8""?>")
        xmlConsulta.AppendLine("<Manutencao Versao=""1.0"">")
        xmlConsulta.AppendLine("    <Mensagem>")
        xmlConsulta.AppendLine(String.Format("        <Recibo>{0}</Recibo>", codigoRecibo))
        xmlConsulta.AppendLine("    </Mensagem>")
        xmlConsulta.AppendLine("</Manutencao>")

        Return Funcoes.AssinarXml(xmlConsulta.ToString, "Manutencao", colecaoCertificados)
    End Function

    ''' <summary>
    ''' Polls the processing status of a receipt and writes each answer to TBL_PDV_REDUCAO_Z when
    ''' reducaoZ is True (idDocumento is CD_LANCAMENTO) or to TBL_PDV_PAF_REQUISITO_LIX when it is
    ''' False (idDocumento is CD_ID). It returns the last code text. On an exception it calls
    ''' Trata_Erros and returns Nothing.
    ''' </summary>
    Public Function consultarWsPafEstoque(recibo As String, ByVal idDocumento As Integer, ByVal reducaoZ As Boolean, ambiente As Integer, colecaoCertificados As X509Certificate2Collection) As String
        Try
            Dim ws As New WSTransmissaoBlocoX.BlocoX
            Dim situacao As Integer = 0
            Dim retorno As String = ""

            Dim contador As Integer = 0

            If ambiente = 1 Then
                ws.Url = "http://webservices.sef.sc.gov.br/wsDfeSiv/BlocoX.asmx"
            Else
                ws.Url = "http://webservices.sathomologa.sef.sc.gov.br/wsDfeSiv/BlocoX.asmx"
            End If

            ' The loop runs while situacao is 0, for at most three rounds because of the counter
            ' below. Each round sleeps 15 seconds first, so three pending answers take 45 seconds,
            ' on top of the 3 seconds the caller already waited.
            While situacao = 0

                System.Threading.Thread.Sleep(15000)

                ' A new signed query is built each round, so the certificate collection is used on
                ' every poll.
                Dim retornoConsulta As String = ws.ConsultarProcessamentoArquivo(RetornarXMLConsultaBlocoX(recibo, colecaoCertificados))

                Dim xdoc As New XmlDocument
                xdoc.LoadXml(retornoConsulta)

                Dim _Mensagem As System.Xml.XmlNodeList = xdoc.GetElementsByTagName("Mensagem")
                ' Only the first code node is read. A reply without one fails on the (0) index and
                ' ends in the Catch.
                retorno = xdoc.GetElementsByTagName("SituacaoProcessamentoCodigo")(0).InnerText
                Dim descricao As System.Xml.XmlNodeList = xdoc.GetElementsByTagName("SituacaoProcessamentoDescricao")

                situacao = Funcoes.ToInteger(retorno, 0)

                If reducaoZ Then 'Atualizando status da reducao

                    ' For the Redução Z, the first character of the code is compared with "1".
                    ' Code 1 records success with the numeric status. Any other code stores
                    ' 'Mensagem - Descricao' as the error together with the status.
                    If retorno(0) = "1" Then
                        RepositorioBaseEmpresarial.ObterInstancia.Query(String.Format("UPDATE TBL_PDV_REDUCAO_Z SET DS_RECIBO = '{0}', CD_STATUS_TRANSMISSAO = {1}, X_TRANSMITIDA = 1, " & _
                                          "DS_ERRO_TRANSMISSSAO = 'Sucesso' WHERE CD_LANCAMENTO = {2}", Replace(recibo, "'", "''"), situacao, idDocumento))
                    Else
                        RepositorioBaseEmpresarial.ObterInstancia.Query(String.Format("UPDATE TBL_PDV_REDUCAO_Z SET DS_RECIBO = '{0}', DS_ERRO_TRANSMISSSAO = '{1} - {2}', CD_STATUS_TRANSMISSAO = {3} " & _
                                          "WHERE CD_LANCAMENTO = {4}", Replace(recibo, "'", "''"), Replace(_Mensagem(0)?.InnerText, "'", "''"), Replace(descricao(0).InnerText, "'", "''"), situacao, idDocumento))
                    End If

                Else 'Estoque

                    ' For stock, the whole code must equal "1". This table has no numeric status
                    ' column, so only the receipt, the flag and the message are written.
                    If retorno = "1" Then
                        RepositorioBaseEmpresarial.ObterInstancia.Query(String.Format("UPDATE TBL_PDV_PAF_REQUISITO_LIX SET NR_RECIBO = '{0}',  X_TRANSMITIDO = 1, DS_ERRO_TRANSMISSSAO = 'Sucesso' WHERE CD_ID = {1}", Replace(recibo, "'", "''"), idDocumento))
                    Else
                        RepositorioBaseEmpresarial.ObterInstancia.Query(String.Format("UPDATE TBL_PDV_PAF_REQUISITO_LIX SET NR_RECIBO = '{0}', DS_ERRO_TRANSMISSSAO = '{1} - {2}' WHERE CD_ID = {3}", Replace(recibo, "'", "''"), Replace(_Mensagem(0)?.InnerText, "'", "''"), Replace(descricao(0)?.InnerText, "'", "''"), idDocumento))
                    End If

                End If

                ' The counter stops the loop after three polls even if the service still reports
                ' pending. The row then holds the last pending message.
                contador += 1
                If contador = 3 Then Exit While

            End While

            Return retorno
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' Writes the raw reply to Retorno_WS_&lt;Codigo_Usuario&gt;.xml in CaminhoTemporarioWS, then
    ''' scans it element by element. Each Codigo replaces the result and each Mensagem appends '-'
    ''' and its text, so &lt;Codigo&gt;10&lt;/Codigo&gt;&lt;Mensagem&gt;Ok&lt;/Mensagem&gt; gives
    ''' "10-Ok". The file is overwritten on each call and left on disk.
    ''' </summary>
    Private Function LerRetorno(ByVal Retorno As String) As String

        Dim Codigo As String = String.Empty

        Dim Arquivo As StreamWriter = File.CreateText(CaminhoTemporarioWS & "\Retorno_WS_" & Codigo_Usuario & ".xml")
        Arquivo.Write(Retorno)
        Arquivo.Close()

        Dim Reader As New XmlTextReader(CaminhoTemporarioWS & "\Retorno_WS_" & Codigo_Usuario & ".xml")
        ' Clearing XmlResolver stops the reader from fetching any external DTD or entity named in
        ' the reply.
        Reader.XmlResolver = Nothing
        While Reader.Read()
            ' ReadElementString moves the reader past the element, so the next Read continues
            ' after it.
            If Reader.Name = "Codigo" Then
                Codigo = Reader.ReadElementString("Codigo")
            End If
            If Reader.Name = "Mensagem" Then
                Codigo &= "-" & Reader.ReadElementString("Mensagem")
            End If
        End While
        Reader.Close()
        Reader = Nothing

        Return Codigo

    End Function

#Region "Processamento para geração do arquivo XML - Estoque"

#Region "Geração do arquivo XML"

    ''' <summary>
    ''' Writes the stock XML to &lt;caminhoArquivo&gt;.xml, re-signs it in place when a certificate
    ''' description is set, then recreates folder caminhoArquivo with a copy for GravarXMLEstoque
    ''' and the zip step. It returns the final document's InnerXml, or Nothing after Trata_Erros if
    ''' any step threw.
    ''' </summary>
    Private Function GerarXMLEstoque(ByVal codImpressora As Integer, ByVal caminhoArquivo As String, ByVal dataInicial As String, ByVal dataFinal As String,
                                     certificadosCollection As X509Certificate2Collection) As String

        Try

            Dim nomeArquivo As String = String.Format("{0}.xml", caminhoArquivo)

            ' The old file is deleted first so the load below reads only what this run wrote.
            If File.Exists(nomeArquivo) Then
                IO.File.Delete(nomeArquivo)
            End If

            GetEstabelecimentoECFEstoque(codImpressora, dataInicial, dataFinal, nomeArquivo)
            Dim xmldoc As New XmlDocument

            ' Loading fails when the header view had no row for the printer, because the file then
            ' has no content. The Catch then ends the method.
            xmldoc.Load(nomeArquivo)

            If Not String.IsNullOrEmpty(_descricaoCertificado) Then

                ' The signed text replaces the file content through WriteRaw, which copies it
                ' unchanged and adds no XML declaration.
                Dim xmlAssinado As String = Funcoes.AssinarXml(xmldoc.InnerXml, "Estoque", certificadosCollection)

                Dim Arquivo As New XmlTextWriter(nomeArquivo, New UTF8Encoding)

                Arquivo.WriteRaw(xmlAssinado)
                Arquivo.Close()

            End If

            ' The file is reloaded so the returned InnerXml is the signed version whenever signing
            ' ran.
            xmldoc.Load(nomeArquivo)

            ' The folder by the system's separator, where the copy written by its Windows path goes (Mono's
            ' CreateDirectory takes a backslash as part of the name).
            Dim pasta As String = caminhoArquivo.Replace(".xml", "").Replace("\", IO.Path.DirectorySeparatorChar)

            ' Deleting and recreating the folder removes any earlier copy, so only this run's file
            ' is there to be zipped.
            If IO.Directory.Exists(pasta) Then
                IO.Directory.Delete(pasta, True)
            End If

            IO.Directory.CreateDirectory(pasta)

            IO.File.Copy(nomeArquivo, String.Format("{0}\{1}", caminhoArquivo.Replace(".xml", ""), nomeArquivo.Split("\").Last))

            Return xmldoc.InnerXml

        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' Stores the folder copy of the Redução Z XML in the TBL_PDV_REDUCAO_Z row with CD_LANCAMENTO
    ''' = codigoReducaoZ. It also resets X_TRANSMITIDA to 0, so a regenerated file counts as not
    ''' transmitted. It returns silently when the copy is missing.
    ''' </summary>
    Private Sub GravarXMLReducao(caminhoArquivo As String, ByVal codigoReducaoZ As Integer)

        Try

            Dim xmlCaminho As String = String.Format("{0}\{1}.xml", caminhoArquivo, caminhoArquivo.Split("\").Last)
            If Not File.Exists(xmlCaminho) Then Return

            st_Status.Text = "Aguarde... Gravando XML da Redução Z."
            Application.DoEvents()

            Dim sqlUpdate As New StringBuilder

            sqlUpdate.AppendLine("UPDATE TBL_PDV_REDUCAO_Z ")
            sqlUpdate.AppendLine("   SET X_TRANSMITIDA = 0")

            If Trim$(xmlCaminho) <> "" Then
                Dim Fs As New FileStream(xmlCaminho, FileMode.Open, FileAccess.Read)
                Dim BArray(Fs.Length - 1) As Byte
                Fs.Read(BArray, 0, BArray.Length)
                Fs.Close()

                Dim stringByte As New StringBuilder

                ' Each byte becomes two uppercase hex digits, written as a SQL binary literal:
                ' bytes 60 and 255 give 0x3CFF. The statement therefore grows to about twice the
                ' file size.
                BArray.ToList.ForEach(Sub(x) stringByte.Append(x.ToString("X2")))

                sqlUpdate.AppendLine(String.Format(",     IM_XML = 0x{0}", stringByte.ToString))
            End If

            sqlUpdate.AppendLine(String.Format("WHERE CD_LANCAMENTO = {0}", codigoReducaoZ))

            RepositorioBaseEmpresarial.ObterInstancia.Query(sqlUpdate.ToString)

            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Writes &lt;caminhoArquivo&gt;.xml from GetEstabelecimentoECF, signed under ReducaoZ when
    ''' _descricaoCertificado is set, then recreates folder caminhoArquivo with a copy. It returns
    ''' the loaded document's InnerXml, or an empty string on any failure.
    ''' </summary>
    Private Function GerarXMLReducaoZ(codigoReducaoZ As Integer, colecaoCertificados As X509Certificate2Collection, caminhoArquivo As String) As String
        Try
            Dim nomeArquivo As String = String.Format("{0}.xml", caminhoArquivo)

            If File.Exists(nomeArquivo) Then
                IO.File.Delete(nomeArquivo)
            End If

            Dim xDoc As New XmlDocument
            ' The writer is opened before the branch, so the file is created even if building the
            ' XML throws. WriteStartDocument adds the XML declaration ahead of the raw text.
            Dim Arquivo = New XmlTextWriter(nomeArquivo, New UTF8Encoding)

            If Not String.IsNullOrEmpty(_descricaoCertificado) Then

                Dim xmlAssinado = Funcoes.AssinarXml(GetEstabelecimentoECF(codigoReducaoZ), "ReducaoZ", colecaoCertificados)

                Arquivo.WriteStartDocument()
                Arquivo.WriteRaw(xmlAssinado)
                Arquivo.Close()

                xDoc.Load(nomeArquivo)
            Else

                ' Without a certificate the same generated text is written unsigned.
                Dim xmlTmp As String = GetEstabelecimentoECF(codigoReducaoZ)

                Arquivo.WriteStartDocument()
                Arquivo.WriteRaw(xmlTmp)
                Arquivo.Close()

                ' If GetEstabelecimentoECF returned an empty string because there was no header
                ' row, the file holds only a declaration. Load then throws and the method returns
                ' an empty string.
                xDoc.Load(nomeArquivo)

            End If

            ' The folder by the system's separator, where the copy written by its Windows path goes (Mono's
            ' CreateDirectory takes a backslash as part of the name).
            Dim pasta As String = caminhoArquivo.Replace(".xml", "").Replace("\", IO.Path.DirectorySeparatorChar)

            If IO.Directory.Exists(pasta) Then
                IO.Directory.Delete(pasta, True)
            End If

            IO.Directory.CreateDirectory(pasta)
            IO.File.Copy(nomeArquivo, String.Format("{0}\{1}", caminhoArquivo.Replace(".xml", ""), nomeArquivo.Split("\").Last))

            Return xDoc.InnerXml

        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try
    End Function

#End Region

#Region "Processo para geração das tags dos dados - tipo 60 do arquivo de redução z"

    ''' <summary>
    ''' Builds the DadosReducaoZ fragment from this reduction's view row, followed by the partial
    ''' totals. It returns an empty string when no row is found. If an exception occurs, whatever
    ''' was appended so far is kept and returned.
    ''' </summary>
    Private Function GetDadosReducaoZ(codigoReducaoZ As Integer) As String
        Dim dadosRZ As New StringBuilder

        Try

            Dim cursor = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(RetornarSqlPesquisaDadosReducaoZ(codigoReducaoZ))

            If cursor Is Nothing Then GoTo Retorno

            dadosRZ.Append("<DadosReducaoZ>")
            ' DataReferencia is written as yyyy-MM-dd. DataHoraEmissao uses the sortable "s"
            ' pattern, yyyy-MM-ddTHH:mm:ss.
            dadosRZ.Append(String.Format("<DataReferencia>{0}</DataReferencia>", CDate(cursor.DataReferencia).ToString("yyyy-MM-dd")))
            dadosRZ.Append(String.Format("<DataHoraEmissao>{0}</DataHoraEmissao>", CDate(cursor.dt_reducao).ToString("s")))
            ' Counters have fixed widths: CRZ 12 becomes 0012 and CRO 5 becomes 005. COO is padded
            ' to 6 digits, or to 9 when it already has more than 6, so 1234 gives 001234 and
            ' 1234567 gives 001234567.
            dadosRZ.Append(String.Format("<CRZ>{0}</CRZ>", cursor.CRZ.ToString().PadLeft(4, "0")))
            dadosRZ.Append(String.Format("<COO>{0}</COO>", If(cursor.COO.ToString().Length > 6, cursor.COO.ToString.PadLeft(9, "0"), cursor.COO.ToString.PadLeft(6, "0"))))
            dadosRZ.Append(String.Format("<CRO>{0}</CRO>", cursor.CRO.ToString().PadLeft(3, "0")))
            ' Both separators are stripped and the result is padded to 14 digits. A value printed
            ' as 1234.56 becomes 123456, then 00000000123456. A value printed as 1234.5 would give
            ' 12345, so the digit count follows how many decimals the value prints.
            dadosRZ.Append(String.Format("<VendaBrutaDiaria>{0}</VendaBrutaDiaria>", cursor.VendaBrutaDiaria.ToString.Replace(",", "").Replace(".", "").PadLeft(14, "0")))
            ' GT keeps only the digits returned by ObterSomenteNumeros and is padded to 18.
            dadosRZ.Append(String.Format("<GT>{0}</GT>", ObterSomenteNumeros(cursor.VL_TOTAL_GERAL.ToString).PadLeft(18, "0")))

            dadosRZ.Append(GetBlocoTotalizarParcial(codigoReducaoZ))

            dadosRZ.Append("</DadosReducaoZ>")

Retorno:

        Catch ex As Exception
        End Try

        Return dadosRZ.ToString

    End Function

    ''' <summary>
    ''' Selects the reduction by the global Codigo_Impressora, not by a parameter, so the current
    ''' printer must be the one that issued the reduction.
    ''' </summary>
    Private Function RetornarSqlPesquisaDadosReducaoZ(codigoReducaoZ As Integer) As String
        Dim _stSQL As New StringBuilder

        _stSQL.AppendLine("SELECT * ")
        _stSQL.AppendLine("FROM   DBO.SEL_PDV_REQ_LVIII_REDUCAO_Z ")
        _stSQL.AppendLine(String.Format("WHERE  CD_IMPRESSORA = {0} ", Codigo_Impressora))
        _stSQL.AppendLine(String.Format("       AND CD_LANCAMENTO = {0} ", codigoReducaoZ))

        Return _stSQL.ToString
    End Function

#End Region

#Region "Bloco Totalizadores Parciais - Grupo 68"

    ''' <summary>
    ''' Lists the items of one partial total, grouped so that repeated sales of the same item are
    ''' summed. The rate goes through Double and its comma becomes a dot to form a SQL number, so
    ''' 17,5 under a comma-decimal culture becomes 17.5.
    ''' </summary>
    Private Function ObterSqlPesquisaMateriasTotalizadores(codImpressora As Integer, CodReducao As Integer, totalizador As String, aliquota As Decimal) As String
        Dim _sql As New StringBuilder

        _sql.AppendLine("SELECT Descricao,")
        _sql.AppendLine("       CodigoGtin,")
        _sql.AppendLine("	   CodigoCest,")
        _sql.AppendLine("	   CodigoNcmsh,")
        _sql.AppendLine("	   CodigoProprio,")
        _sql.AppendLine("	   sum(Quantidade) as Quantidade,")
        _sql.AppendLine("	   Unidade,")
        _sql.AppendLine("	   X_SERVICO,")
        _sql.AppendLine("	   sum(ValorDesconto) as ValorDesconto,")
        _sql.AppendLine("	   sum(ValorAcrescimo) as ValorAcrescimo,")
        _sql.AppendLine("	   sum(ValorCancelamento) as ValorCancelamento,")
        _sql.AppendLine("	   sum(ValorTotalLiquido) as ValorTotalLiquido")
        _sql.AppendLine("FROM SEL_PDV_REQ_LVIII_PRODUTOS_SERVICOS")
        _sql.AppendLine(String.Format("WHERE IMPRESSORA = {0} And REDUCAOZ = {1} And SITUACAOTRIBUTARIA = '{2}' AND ALIQUOTA = {3}", codImpressora, CodReducao, Replace(totalizador, "'", "''"), Replace(Convert.ToDouble(aliquota), ",", ".")))
        _sql.AppendLine("GROUP BY Descricao,")
        _sql.AppendLine("         CodigoGtin,")
        _sql.AppendLine("	     CodigoCest,")
        _sql.AppendLine("	     CodigoNcmsh,")
        _sql.AppendLine("	     CodigoProprio,")
        _sql.AppendLine("	     Unidade,")
        _sql.AppendLine("	     X_SERVICO")

        Return _sql.ToString
    End Function

    ''' <summary>
    ''' Builds TotalizadoresParciais. One query groups the partial totals by rate and name, summing
    ''' VALOR and keeping the smallest INDICE, and a second query per total fetches its items. It
    ''' returns an empty string when there are no totals, or after showing the stack trace when an
    ''' error occurs.
    ''' </summary>
    Private Function GetBlocoTotalizarParcial(codigoReducaoZ As Integer) As String
        Dim retorno As New StringBuilder

        Try

            Dim _sqlPrincipal As New StringBuilder

            _sqlPrincipal.AppendLine("SELECT CD_IMPRESSORA,")
            _sqlPrincipal.AppendLine("       CD_LANCAMENTO,")
            _sqlPrincipal.AppendLine("       ALIQUOTA,")
            _sqlPrincipal.AppendLine("	   NOME,")
            _sqlPrincipal.AppendLine("	   SUM(VALOR) as VALOR,")
            _sqlPrincipal.AppendLine("	   MIN(INDICE) as INDICE,")
            _sqlPrincipal.AppendLine("       ISNULL((SELECT SUM(ValorTotalLiquido) ")
            _sqlPrincipal.AppendLine("		         FROM dbo.SEL_PDV_REQ_LVIII_PRODUTOS_SERVICOS ")
            _sqlPrincipal.AppendLine("		         WHERE IMPRESSORA = CD_IMPRESSORA And ")
            _sqlPrincipal.AppendLine("		               REDUCAOZ = CD_LANCAMENTO And ")
            _sqlPrincipal.AppendLine("		               SITUACAOTRIBUTARIA = NOME AND ")
            _sqlPrincipal.AppendLine("				       SEL_PDV_REQ_LVIII_PRODUTOS_SERVICOS.ALIQUOTA = SEL_PDV_REQ_LVIII_TOTALIZADORES_PARCIAIS.ALIQUOTA ),0) as ValorLiquido")
            _sqlPrincipal.AppendLine("  FROM dbo.SEL_PDV_REQ_LVIII_TOTALIZADORES_PARCIAIS ")
            _sqlPrincipal.AppendLine(String.Format("WHERE CD_IMPRESSORA = {0} And CD_LANCAMENTO = {1}", Codigo_Impressora, codigoReducaoZ))
            _sqlPrincipal.AppendLine("GROUP BY CD_IMPRESSORA,CD_LANCAMENTO,ALIQUOTA,NOME")

            Dim totalizadoresParciais As List(Of Object) = RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(_sqlPrincipal.ToString)

            If totalizadoresParciais.Any Then

                retorno.Append("<TotalizadoresParciais>")

                For Each totalizador In totalizadoresParciais

                    ' Each total runs its own item query, so the number of database round trips is
                    ' one plus the number of totals.
                    Dim materias As List(Of Object) = RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(ObterSqlPesquisaMateriasTotalizadores(Codigo_Impressora, codigoReducaoZ, CStr(totalizador.NOME), CDec(totalizador.ALIQUOTA)))

                    retorno.Append("<TotalizadorParcial>")

                    ' T and S totals are named index + letter + rate. INDICE 1 and ALIQUOTA 17
                    ' give 01T followed by 17,00 with the comma removed, that is 01T1700 under a
                    ' comma-decimal culture. Other names get a 1 suffix, so F becomes F1.
                    If totalizador.NOME = "T" OrElse totalizador.NOME = "S" Then
                        retorno.Append(String.Format("<Nome>{0}{1}{2}</Nome>", Format(CDbl(totalizador.INDICE), "00"), totalizador.NOME, Replace(Format(CDbl(totalizador.ALIQUOTA), "####00.00"), ",", "")))
                    Else
                        retorno.Append(String.Format("<Nome>{0}1</Nome>", totalizador.NOME))
                    End If

                    retorno.Append(String.Format("<Valor>{0}</Valor>", totalizador.VALOR))

                    retorno.Append("<ProdutosServicos>")

                    If materias.Any Then

                        ' The element name for every item of this total comes from the first
                        ' item's X_SERVICO: 1 gives Servico, and anything else gives Produto.
                        Dim tipo As String = If(materias.FirstOrDefault.X_SERVICO = 1, "Servico", "Produto")

                        For Each materia In materias
                            retorno.Append(String.Format("<{0}>", tipo))
                            retorno.Append(String.Format("<Descricao>{0}</Descricao>", materia.Descricao))
                            retorno.Append(String.Format("<CodigoGTIN>{0}</CodigoGTIN>", materia.CodigoGtin))
                            ' Missing CEST and NCM values are written as empty elements.
                            retorno.Append(String.Format("<CodigoCEST>{0}</CodigoCEST>", If(materia.CodigoCest Is Nothing, "", materia.CodigoCest)))
                            retorno.Append(String.Format("<CodigoNCMSH>{0}</CodigoNCMSH>", If(materia.CodigoNcmsh Is Nothing, "", materia.CodigoNcmsh)))
                            retorno.Append(String.Format("<CodigoProprio>{0}</CodigoProprio>", materia.CodigoProprio))
                            ' Quantity is formatted with six decimals through N6 and its dots are
                            ' removed. Under a culture with dot grouping and comma decimals,
                            ' 1234.5 gives 1.234,500000 and then 1234,500000.
                            retorno.Append(String.Format("<Quantidade>{0}</Quantidade>", String.Format("{0:N6}", materia.Quantidade).Replace(".", "")))
                            ' The unit is cut to its first two characters, so UNID gives UN, and a
                            ' one-letter unit stays as it is.
                            retorno.Append(String.Format("<Unidade>{0}</Unidade>", materia.Unidade.ToString.Substring(0, Math.Min(2, materia.Unidade.ToString.Length))))
                            retorno.Append(String.Format("<ValorDesconto>{0}</ValorDesconto>", materia.ValorDesconto))
                            ' Money values use #,##0.00 and lose their dots, so 1234.5 gives
                            ' 1.234,50 and then 1234,50 under such a culture. ValorDesconto, and
                            ' Valor above, use the default conversion instead.
                            retorno.Append(String.Format("<ValorAcrescimo>{0}</ValorAcrescimo>", Replace(Format(CDbl(materia.ValorAcrescimo), "#,##0.00"), ".", "")))

                            ' Cancellations of zero or less are written as the fixed text 0,00.
                            If materia.ValorCancelamento > 0 Then
                                retorno.Append(String.Format("<ValorCancelamento>{0}</ValorCancelamento>", Replace(Format(CDbl(materia.ValorCancelamento), "#,##0.00"), ".", "")))
                            Else
                                retorno.Append("<ValorCancelamento>0,00</ValorCancelamento>")
                            End If

                            retorno.Append(String.Format("<ValorTotalLiquido>{0}</ValorTotalLiquido>", Replace(Format(CDbl(materia.ValorTotalLiquido), "#,##0.00"), ".", "")))
                            retorno.Append(String.Format("</{0}>", tipo))
                        Next
                    End If
                    retorno.Append("</ProdutosServicos>")

                    retorno.Append("</TotalizadorParcial>")
                Next

                retorno.Append("</TotalizadoresParciais>")
            End If
        Catch ex As Exception
            MsgBox(String.Format("Ocorreu um erro na geração dos totalizadores Parciais:{0}{1}", vbCrLf, ex.StackTrace))
            Return ""
        End Try

        Return retorno.ToString
    End Function

    ''' <summary>
    ''' Strips slashes, hyphens, dots and commas, so 12.345/6-7 becomes 1234567. Both headers use it
    ''' for the IE.
    ''' </summary>
    Private Function RemoverEspeciais(Valor As String) As String
        Valor = Replace(Valor, "/", "")
        Valor = Replace(Valor, "-", "")
        Valor = Replace(Valor, ".", "")
        Valor = Replace(Valor, ",", "")
        Return Valor
    End Function

#End Region

    ''' <summary>
    ''' Builds the ReducaoZ document: Estabelecimento with the IE from the header view, PafEcf with
    ''' the credential number, and Ecf with the manufacture number followed by DadosReducaoZ. It
    ''' returns an empty string when the printer has no header row. Exceptions are swallowed and the
    ''' partial text is returned.
    ''' </summary>
    Private Function GetEstabelecimentoECF(codigoReducaoZ As Integer) As String

        Dim estabelecimentoECF As New StringBuilder

        Try

            Dim sqlEstoco As String = String.Empty

            sqlEstoco = " SELECT * FROM dbo.SEL_PDV_REQ_LVIII_CABECALHO WHERE CD_IMPRESSORA = " & Codigo_Impressora
            Dim cursorReducao = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(sqlEstoco)

            If cursorReducao Is Nothing Then GoTo Retorno

            estabelecimentoECF.Append("<ReducaoZ Versao=""1.0"">")
            estabelecimentoECF.Append("<Mensagem>")

            estabelecimentoECF.Append("<Estabelecimento>")
            estabelecimentoECF.Append(String.Format("<Ie>{0}</Ie>", RemoverEspeciais(cursorReducao.IE)))

            estabelecimentoECF.Append("</Estabelecimento>")

            estabelecimentoECF.Append("<PafEcf>")
            estabelecimentoECF.Append(String.Format("<NumeroCredenciamento>{0}</NumeroCredenciamento>", InformacoesCredenciamento.NumeroCredenciamento))
            estabelecimentoECF.Append("</PafEcf>")

            estabelecimentoECF.Append("<Ecf>")
            estabelecimentoECF.Append(String.Format("<NumeroFabricacao>{0}</NumeroFabricacao>", cursorReducao.NumeroFabricacao))

            ' DadosReducaoZ sits inside Ecf after NumeroFabricacao, so the order of these appends
            ' sets the document order.
            estabelecimentoECF.Append(GetDadosReducaoZ(codigoReducaoZ))

            estabelecimentoECF.Append("</Ecf>")

            estabelecimentoECF.Append("</Mensagem>")
            estabelecimentoECF.Append("</ReducaoZ>")

Retorno:
        Catch ex As Exception
        End Try

        Return estabelecimentoECF.ToString
    End Function

#Region "Secão XML Estoque"

    ''' <summary>
    ''' Streams the stock XML directly to caminhoArquivo: Estoque/Mensagem with Estabelecimento and
    ''' PafEcf, then DadosEstoque with one Produto per row of GetSqlEstoque. Nothing is written when
    ''' the header view has no row for codImpressora, and exceptions are swallowed.
    ''' </summary>
    Private Sub GetEstabelecimentoECFEstoque(codImpressora As Integer, dataInicial As String, dataFinal As String, caminhoArquivo As String)

        Try

            Dim Sql As String = String.Empty
            'Cursor para executar a query que retorna os Dados que serão gravados no Xml
            Dim Rst As ADODB.Recordset

            Dim settings As New XmlWriterSettings

            settings.Indent = True
            settings.Encoding = Encoding.UTF8
            ' The declaration is suppressed here even though WriteStartDocument is called below.
            settings.OmitXmlDeclaration = True

            Dim writeXml As XmlWriter = XmlWriter.Create(caminhoArquivo, settings)

            Rst = New ADODB.Recordset
            Rst.ActiveConnection = CnBanco
            Rst.CursorLocation = CursorLocationEnum.adUseClient

            If Rst.State = 1 Then Rst.Close()

            Sql = " SELECT * FROM dbo.SEL_PDV_REQ_LVIII_CABECALHO WHERE CD_IMPRESSORA = " & codImpressora

            Abrir_RecordSet(Rst, Sql)

            Sql = ""

            If Rst.RecordCount > 0 Then
                writeXml.WriteStartDocument()

                writeXml.WriteStartElement("Estoque")
                writeXml.WriteAttributeString("Versao", "1.0")
                writeXml.WriteStartElement("Mensagem")

                'Grava TAG com os dados da Empresa
                writeXml.WriteStartElement("Estabelecimento")
                writeXml.WriteElementString("Ie", RemoverEspeciais(Rst.Fields("Ie").Value))
                writeXml.WriteEndElement()

                'Grava TAG com os dados do PAF-ECF
                writeXml.WriteStartElement("PafEcf")
                writeXml.WriteElementString("NumeroCredenciamento", InformacoesCredenciamento.NumeroCredenciamento)
                writeXml.WriteEndElement()

                Dim rstReducao As New ADODB.Recordset
                rstReducao.ActiveConnection = CnBanco
                rstReducao.CursorLocation = CursorLocationEnum.adUseClient

                If rstReducao.State = 1 Then rstReducao.Close()

                Sql = GetSqlEstoque(dataInicial, dataFinal)

                Abrir_RecordSet(rstReducao, Sql)

                ' With no stock rows, DadosEstoque is skipped and Mensagem holds only the two
                ' header blocks.
                If rstReducao.RecordCount > 0 Then

                    writeXml.WriteStartElement("DadosEstoque")
                    ' DataReferencia comes from dataFinal, parsed by CDate in the current culture
                    ' and written as yyyy-MM-dd.
                    writeXml.WriteElementString("DataReferencia", Format(CDate(dataFinal), "yyyy-MM-dd"))
                    writeXml.WriteStartElement("Produtos")

                    While rstReducao.EOF = False

                        writeXml.WriteStartElement("Produto")

                        writeXml.WriteElementString("Descricao", rstReducao.Fields("Descricao").Value)
                        writeXml.WriteElementString("CodigoGTIN", rstReducao.Fields("CODIGOGTIN").Value)

                        ' The SQL turns missing CEST and NCM into empty strings, and those are
                        ' written as 0.
                        If rstReducao.Fields("CodigoCEST").Value <> String.Empty Then
                            writeXml.WriteElementString("CodigoCEST", rstReducao.Fields("CodigoCEST").Value)
                        Else
                            writeXml.WriteElementString("CodigoCEST", "0")
                        End If

                        If rstReducao.Fields("CODIGONCMSH").Value <> String.Empty Then
                            writeXml.WriteElementString("CodigoNCMSH", rstReducao.Fields("CODIGONCMSH").Value)
                        Else
                            writeXml.WriteElementString("CodigoNCMSH", "0")
                        End If

                        writeXml.WriteElementString("CodigoProprio", rstReducao.Fields("CODIGOPROPRIO").Value)
                        ' Quantities use three decimals with the dots removed, so 1234.5 gives
                        ' 1.234,500 and then 1234,500 under a comma-decimal culture.
                        writeXml.WriteElementString("Quantidade", Format(rstReducao.Fields("QUANTIDADE").Value, "#,###0.000").Replace(".", ""))
                        writeXml.WriteElementString("QuantidadeTotalAquisicao", Format(rstReducao.Fields("QUANTIDADETOTALAQUISICAO").Value, "#,###0.000").Replace(".", ""))
                        writeXml.WriteElementString("Unidade", rstReducao.Fields("UNIDADE").Value)
                        writeXml.WriteElementString("ValorUnitario", Replace(Format(CDbl(rstReducao.Fields("VALORUNITARIO").Value), "#,###0.000"), ".", ""))
                        writeXml.WriteElementString("ValorTotalAquisicao", Replace(Format(CDbl(rstReducao.Fields("QUANTIDADETOTALAQUISICAO").Value), "#,##0.00"), ".", ""))
                        writeXml.WriteElementString("ValorTotalICMSDebitoFornecedor", Replace(Format(CDbl(rstReducao.Fields("VALORTOTALICMSDEBITOFORNECEDOR").Value), "#,##0.00"), ".", ""))
                        writeXml.WriteElementString("ValorBaseCalculoICMSST", Replace(Format(CDbl(rstReducao.Fields("VALORBASECALCULOICMSST").Value), "#,##0.00"), ".", ""))
                        writeXml.WriteElementString("ValorTotalICMSST", Replace(Format(CDbl(rstReducao.Fields("VALORTOTALICMSST").Value), "#,##0.00"), ".", ""))
                        writeXml.WriteElementString("SituacaoTributaria", rstReducao.Fields("SITUACAOTRIBUTARIA").Value)

                        ' Exempt, substitution and non-taxed items get an empty Aliquota closed by
                        ' WriteFullEndElement, which writes an opening and a closing tag rather
                        ' than a self-closing one. Other items use the Standard format: two
                        ' decimals with group separators.
                        If rstReducao.Fields("SITUACAOTRIBUTARIA").Value = "Isento" OrElse rstReducao.Fields("SITUACAOTRIBUTARIA").Value = "Substituicao tributaria" OrElse rstReducao.Fields("SITUACAOTRIBUTARIA").Value = "Nao tributado" Then
                            writeXml.WriteStartElement("Aliquota")
                            writeXml.WriteString("")
                            writeXml.WriteFullEndElement()
                        Else
                            writeXml.WriteElementString("Aliquota", Format(CDbl(rstReducao.Fields("ALIQUOTA").Value), "Standard"))
                        End If


                        ' The SQL returns the text True, which is lowered to true.
                        writeXml.WriteElementString("IsArredondado", rstReducao.Fields("ISARREDONDADO").Value.ToString.ToLower())
                        writeXml.WriteElementString("Ippt", rstReducao.Fields("IPPT").Value)
                        writeXml.WriteElementString("SituacaoEstoque", rstReducao.Fields("SITUACAOESTOQUE").Value)

                        writeXml.WriteEndElement()
                        rstReducao.MoveNext()
                    End While

                    ' The recordsets are closed only on the path where stock rows were found.
                    rstReducao.Close()
                    Rst.Close()

                    ' These two calls close Produtos and DadosEstoque. The pair after the If
                    ' closes Mensagem and Estoque, so the nesting must stay balanced if blocks are
                    ' added.
                    writeXml.WriteEndElement()
                    writeXml.WriteEndElement()

                End If

                writeXml.WriteEndElement()
                writeXml.WriteEndElement()

                writeXml.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the literal attribute text Versao="1.0".
    ''' </summary>
    Private Function GetVersionXml() As String
        Return "Versao=""1.0"""
    End Function

    ''' <summary>
    ''' Builds a T-SQL batch that declares the period and company as variables. It then lists every
    ''' material with CD_TIPO_ITEM 00, with its sales summed over the period and its stock for the
    ''' current empresa and filial.
    ''' </summary>
    Private Function GetSqlEstoque(dataInicial As String, dataFinal As String) As String

        Dim sqlEstoco As New StringBuilder

        ' Dates enter as quoted text with quotes doubled and are converted by SQL Server, so they
        ' must be in a format the server can read.
        sqlEstoco.AppendLine($"declare @dataInicial as Date = CONVERT(DATE,'{Replace(dataInicial, "'", "''")}')")
        sqlEstoco.AppendLine($"declare @dataFinal as Date = CONVERT(DATE,'{Replace(dataFinal, "'", "''")}')")
        sqlEstoco.AppendLine($"declare @codigoEmpresa as Integer = {Codigo_Empresa}")
        sqlEstoco.AppendLine($"declare @codigoFilial as Integer = {Codigo_Filial}")
        sqlEstoco.AppendLine("")
        sqlEstoco.AppendLine("SELECT MAT.DS_MATERIAL AS DESCRICAO, ")
        sqlEstoco.AppendLine("       ISNULL(MAT.CD_CODBARRA,'SEM GTIN') AS CODIGOGTIN, ")
        sqlEstoco.AppendLine("	   ISNULL(MAT.CD_CEST, '') AS CODIGOCEST, ")
        sqlEstoco.AppendLine("	   ISNULL(MAT.CD_NCM, '') AS CODIGONCMSH, ")
        sqlEstoco.AppendLine("	   MAT.CD_MATERIAL AS CODIGOPROPRIO, ")
        sqlEstoco.AppendLine("	   mat.VL_VENDA AS VALORUNITARIO, ")
        ' Materials with no sales in the period still appear, because ISNULL turns their quantity
        ' and tax values into 0.
        sqlEstoco.AppendLine("       ISNULL(itens.quantidade,0) AS QUANTIDADE, ")
        sqlEstoco.AppendLine("	   UNID.DS_ABREVIATURA AS UNIDADE, ")
        ' Maps the NR_SITTRIBUTARIA_ECF letters I, N, F and T to the texts the XML writers test
        ' for. Any other letter gives NULL.
        sqlEstoco.AppendLine("	   CASE  ")
        sqlEstoco.AppendLine("	   	WHEN MAT.NR_SITTRIBUTARIA_ECF = 'I' THEN 'Isento'  ")
        sqlEstoco.AppendLine("           WHEN MAT.NR_SITTRIBUTARIA_ECF = 'N' THEN 'Nao tributado'  ")
        sqlEstoco.AppendLine("           WHEN MAT.NR_SITTRIBUTARIA_ECF = 'F' THEN 'Substituicao tributaria'  ")
        sqlEstoco.AppendLine("           WHEN MAT.NR_SITTRIBUTARIA_ECF = 'T' THEN 'Tributado pelo ICMS'  ")
        sqlEstoco.AppendLine("       END AS SITUACAOTRIBUTARIA, ")
        sqlEstoco.AppendLine("	   MAT.AL_ICMS_DENTRO_UF AS ALIQUOTA, ")
        sqlEstoco.AppendLine("	   'True' AS ISARREDONDADO, ")
        sqlEstoco.AppendLine("	   'Terceiros' AS IPPT,   ")
        ' A missing or zero balance counts as Positivo. QUANTIDADETOTALAQUISICAO below is the
        ' absolute balance, so -5 gives 5 together with Negativo.
        sqlEstoco.AppendLine("	   iif(ISNULL(TBL_MATERIAIS_ESTOQUE.NR_ESTOQUE_DISPONIVEL,0) >=0,'Positivo','Negativo') AS SITUACAOESTOQUE, ")
        sqlEstoco.AppendLine("	   ISNULL(itens.VL_ICMS,0) AS VALORTOTALICMSDEBITOFORNECEDOR, ")
        sqlEstoco.AppendLine("	   ISNULL(itens.VL_TOTAL,0) AS VALORBASECALCULOICMSST, ")
        sqlEstoco.AppendLine("	   ISNULL(itens.VL_ICMS_SUBST,0) AS VALORTOTALICMSST, ")
        sqlEstoco.AppendLine("	   ABS(ISNULL(TBL_MATERIAIS_ESTOQUE.NR_ESTOQUE_DISPONIVEL,0)) AS QUANTIDADETOTALAQUISICAO ")
        sqlEstoco.AppendLine("FROM TBL_MATERIAIS AS MAT  WITH (NOLOCK) ")
        sqlEstoco.AppendLine("LEFT join (SELECT TBL_PDV_ITENS.CD_MATERIAL,")
        sqlEstoco.AppendLine("                   sum(TBL_PDV_ITENS.VL_ICMS) as VL_ICMS,")
        sqlEstoco.AppendLine("				   SUM(NR_QUANTIDADE) as quantidade,				   ")
        sqlEstoco.AppendLine("				   SUM(TBL_PDV_ITENS.VL_TOTAL) as VL_TOTAL,")
        sqlEstoco.AppendLine("				   SUM(TBL_PDV_ITENS.VL_ICMS) as VL_ICMS_SUBST				  ")
        sqlEstoco.AppendLine("            from TBL_PDV_ITENS")
        sqlEstoco.AppendLine("			inner join TBL_PDV ON TBL_PDV.CD_PDV = TBL_PDV_ITENS.CD_PDV ")
        ' Sales are filtered on the date part of DT_CUPOM_FISCAL, so both end days are included in
        ' full.
        sqlEstoco.AppendLine("			where convert(date,TBL_PDV.DT_CUPOM_FISCAL)	between @dataInicial and @dataFinal")
        sqlEstoco.AppendLine("			     and CD_FILIAL = @codigoFilial")
        sqlEstoco.AppendLine("				 AND CD_EMPRESA = @codigoEmpresa")
        sqlEstoco.AppendLine("			group by CD_MATERIAL) AS itens ON itens.CD_MATERIAL = MAT.CD_MATERIAL")
        sqlEstoco.AppendLine("LEFT JOIN TBL_MATERIAIS_ESTOQUE ON TBL_MATERIAIS_ESTOQUE.CD_MATERIAL = MAT.CD_MATERIAL AND")
        sqlEstoco.AppendLine("                                   TBL_MATERIAIS_ESTOQUE.CD_EMPRESA = @codigoEmpresa and")
        sqlEstoco.AppendLine("								   TBL_MATERIAIS_ESTOQUE.CD_FILIAL = @codigoFilial")
        sqlEstoco.AppendLine("LEFT JOIN TBL_MATERIAIS_UNIDADE AS UNID  ON UNID.CD_UNIDADE = MAT.CD_UNIDADE")
        sqlEstoco.AppendLine("WHERE  MAT.CD_TIPO_ITEM = 00")
        ' The GROUP BY lists every selected column, so each material yields one row unless it has
        ' several stock rows for the same empresa and filial.
        sqlEstoco.AppendLine("GROUP BY MAT.DS_MATERIAL,")
        sqlEstoco.AppendLine("         MAT.CD_CODBARRA,")
        sqlEstoco.AppendLine("		 MAT.CD_CEST,")
        sqlEstoco.AppendLine("		 MAT.CD_NCM,")
        sqlEstoco.AppendLine("		 MAT.CD_MATERIAL,")
        sqlEstoco.AppendLine("		 mat.VL_VENDA,")
        sqlEstoco.AppendLine("		 itens.quantidade,")
        sqlEstoco.AppendLine("		 UNID.DS_ABREVIATURA,")
        sqlEstoco.AppendLine("		 MAT.NR_SITTRIBUTARIA_ECF,")
        sqlEstoco.AppendLine("		 MAT.AL_ICMS_DENTRO_UF,")
        sqlEstoco.AppendLine("		 MAT.CD_TIPO_ITEM,")
        sqlEstoco.AppendLine("		 itens.VL_ICMS,")
        sqlEstoco.AppendLine("		 itens.VL_TOTAL,")
        sqlEstoco.AppendLine("		 itens.VL_ICMS_SUBST,")
        sqlEstoco.AppendLine("		 TBL_MATERIAIS_ESTOQUE.NR_ESTOQUE_DISPONIVEL")
        sqlEstoco.AppendLine("ORDER BY MAT.CD_MATERIAL ASC")

        Return sqlEstoco.ToString
    End Function

    ''' <summary>
    ''' Writes the DadosEstoque block for the period through an XmlTextWriter on a file under
    ''' CaminhoTemporarioEstoque. It then loads
    ''' Estoque_Detalhe_&lt;user&gt;_&lt;empresa&gt;_&lt;filial&gt;.xml, returns its InnerXml and
    ''' deletes it. Any exception is swallowed and the result is an empty string. Here Aliquota is
    ''' always formatted, whatever the tax status.
    ''' </summary>
    Private Function GetDadosEstoquePeriodoAnterior(dataInicial As String, dataFinal As String) As String

        Dim writeXml As New XmlTextWriter(CaminhoTemporarioEstoque & " \Estoque_Detalhe_" & Codigo_Usuario & "_" & Codigo_Empresa & "_" & Codigo_Filial & ".xml", System.Text.Encoding.UTF8)
        Dim xml As String = String.Empty
        Try
            Dim Sql As String = String.Empty

            'Cursor para executar a query que retorna os Dados que serão gravados no Xml
            Dim Rst As ADODB.Recordset

            Rst = New ADODB.Recordset
            Rst.ActiveConnection = CnBanco
            Rst.CursorLocation = CursorLocationEnum.adUseClient

            If Rst.State = 1 Then Rst.Close()

            Sql = GetSqlEstoque(dataInicial, dataFinal)

            Abrir_RecordSet(Rst, Sql)

            If Rst.RecordCount > 0 Then

                writeXml.WriteStartElement("DadosEstoque")
                writeXml.WriteElementString("DataReferencia", Format(CDate(dataFinal), "yyyy-MM-dd"))
                writeXml.WriteStartElement("Produtos")

                While Rst.EOF = False

                    writeXml.WriteStartElement("Produto")

                    writeXml.WriteElementString("Descricao", Rst.Fields("Descricao").Value)
                    writeXml.WriteElementString("CodigoGTIN", Rst.Fields("CODIGOGTIN").Value)

                    If Rst.Fields("CodigoCEST").Value <> String.Empty Then
                        writeXml.WriteElementString("CodigoCEST", Rst.Fields("CodigoCEST").Value)
                    Else
                        writeXml.WriteElementString("CodigoCEST", "0")
                    End If

                    If Rst.Fields("CODIGONCMSH").Value <> String.Empty Then
                        writeXml.WriteElementString("CodigoNCMSH", Rst.Fields("CODIGONCMSH").Value)
                    Else
                        writeXml.WriteElementString("CodigoNCMSH", "0")
                    End If

                    writeXml.WriteElementString("CodigoProprio", Rst.Fields("CODIGOPROPRIO").Value)
                    writeXml.WriteElementString("Quantidade", Format(Rst.Fields("QUANTIDADE").Value, "#,###0.000").Replace(".", ""))
                    writeXml.WriteElementString("QuantidadeTotalAquisicao", Format(Rst.Fields("QUANTIDADETOTALAQUISICAO").Value, "#,###0.000").Replace(".", ""))
                    writeXml.WriteElementString("Unidade", Rst.Fields("UNIDADE").Value)
                    writeXml.WriteElementString("ValorUnitario", Replace(Format(CDbl(Rst.Fields("VALORUNITARIO").Value), "#,###0.000"), ".", ""))
                    writeXml.WriteElementString("ValorTotalAquisicao", Replace(Format(CDbl(Rst.Fields("QUANTIDADETOTALAQUISICAO").Value), "#,##0.00"), ".", ""))
                    writeXml.WriteElementString("ValorTotalICMSDebitoFornecedor", Replace(Format(CDbl(Rst.Fields("VALORTOTALICMSDEBITOFORNECEDOR").Value), "#,##0.00"), ".", ""))
                    writeXml.WriteElementString("ValorBaseCalculoICMSST", Replace(Format(CDbl(Rst.Fields("VALORBASECALCULOICMSST").Value), "#,##0.00"), ".", ""))
                    writeXml.WriteElementString("ValorTotalICMSST", Replace(Format(CDbl(Rst.Fields("VALORTOTALICMSST").Value), "#,##0.00"), ".", ""))
                    writeXml.WriteElementString("SituacaoTributaria", Rst.Fields("SITUACAOTRIBUTARIA").Value)
                    writeXml.WriteElementString("Aliquota", Format(CDbl(Rst.Fields("ALIQUOTA").Value), "Standard"))
                    writeXml.WriteElementString("IsArredondado", Rst.Fields("ISARREDONDADO").Value.ToString.ToLower())
                    writeXml.WriteElementString("Ippt", Rst.Fields("IPPT").Value)
                    writeXml.WriteElementString("SituacaoEstoque", Rst.Fields("SITUACAOESTOQUE").Value)

                    writeXml.WriteEndElement()
                    Rst.MoveNext()
                End While

                writeXml.WriteEndElement()
                writeXml.WriteEndElement()

                writeXml.Close()
            End If

            Rst = Nothing

            Dim xdoc As New System.Xml.XmlDocument
            xdoc.Load(CaminhoTemporarioEstoque & "\Estoque_Detalhe_" & Codigo_Usuario & "_" & Codigo_Empresa & "_" & Codigo_Filial & ".xml")

            xml = xdoc.InnerXml

            System.IO.File.Delete(CaminhoTemporarioEstoque & "\Estoque_Detalhe_" & Codigo_Usuario & "_" & Codigo_Empresa & "_" & Codigo_Filial & ".xml")
        Catch ex As Exception
        End Try

        Return xml

    End Function

#End Region

#End Region

#Region "Verificar/Criar Diretórios"

    ''' <summary>
    ''' Creates the three working folders when missing. CreateDirectory also creates any missing
    ''' parent folders along the path, such as PafEcf.
    ''' </summary>
    Private Sub CriarDiretoriiosArquivosReducaoZ()

        ' Determine whether the directory exists.
        If Not System.IO.Directory.Exists(CaminhoTemporarioEstoque) Then
            ' Create the directory it does not exist.
            System.IO.Directory.CreateDirectory(CaminhoTemporarioEstoque)
        End If

        ' Determine whether the directory exists.
        If Not System.IO.Directory.Exists(CaminhoTemporario) Then
            ' Create the directory it does not exist.
            System.IO.Directory.CreateDirectory(CaminhoTemporario)
        End If

        ' Determine whether the directory exists.
        If Not System.IO.Directory.Exists(CaminhoTemporarioWS) Then
            ' Create the directory it does not exist.
            System.IO.Directory.CreateDirectory(CaminhoTemporarioWS)
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Reads the web-service configuration row for the current empresa and filial into
    ''' ConfiguracoesAmbiente and shows progress in st_Status. Without a row the field keeps its
    ''' previous value.
    ''' </summary>
    Private Sub GetConfiguracoes_Ambiente()
        Try

            'Configurações de Produção/Homologação
            st_Status.Text = "Aguarde... Consultando Configurações Redução Z/Estoque."
            Application.DoEvents()

            Dim cursor = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery("SELECT CD_WEBSERVICE, " & _
                                    "CD_EMPRESA, " & _
                                    "CD_FILIAL, " & _
                                    "DS_URL " & _
                                    "FROM DBO.SEL_PDV_CONFIGURACOES_FISCO_WEBSERVICE " & _
                                    "WHERE CD_FILIAL = " & Codigo_Filial & " " & _
                                    "AND CD_EMPRESA = " & Codigo_Empresa)

            If cursor IsNot Nothing Then

                ConfiguracoesAmbiente = New ConfiguracoesAmbiente

                ConfiguracoesAmbiente.Cod_Empresa = cursor.CD_EMPRESA
                ConfiguracoesAmbiente.Cod_Filial = cursor.CD_FILIAL
                ConfiguracoesAmbiente.Cod_Webservice = cursor.CD_WEBSERVICE
                ConfiguracoesAmbiente.URL = cursor.DS_URL

            End If

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ' Display any validation errors.
    Public Shared Sub ValidationHandler(ByVal sender As Object, ByVal args As ValidationEventArgs)

        ' Appends one line per issue with its line and position, such as "Linha: 3    Posição: 7
        ' -  <message>", and counts it. ValidaXml reads both after the reader finishes.
        ErrorMessage += "Linha: " & CStr(args.Exception.LineNumber) & "    Posição: " & CStr(args.Exception.LinePosition) & "  -  " & args.Message & vbCr
        ErrorsCount += 1
    End Sub

    ' Validar Arquivo XML com arquivo Schema (XSD)
    Public Function ValidaXml(ByVal arquivoXml As String, ByVal arquivoSchema As String, ByVal Ds_Software_Fisco As String, Optional ByVal Nr_Tela_NFe As Long = 0) As Boolean

        ' The shared counters are reset and the XML file is read into a string. A validating
        ' reader then walks that string to the end, with each validation event handled by
        ' ValidationHandler.
        Try
            ErrorMessage = ""
            ErrorsCount = 0

            Dim objArquivoXml As System.IO.StreamReader
            objArquivoXml = System.IO.File.OpenText(arquivoXml)
            Dim strArquivoXML As String = objArquivoXml.ReadToEnd()
            objArquivoXml.Close()

            Dim cache As System.Xml.Schema.XmlSchemaCollection = Nothing
            Dim validator As System.Xml.XmlValidatingReader = Nothing

            Dim reader1 As XmlTextReader = New XmlTextReader(arquivoSchema)

            cache = New System.Xml.Schema.XmlSchemaCollection()

            validator = New System.Xml.XmlValidatingReader(strArquivoXML, System.Xml.XmlNodeType.Document, Nothing)
            validator.Schemas.Add(cache)
            validator.ValidationType = System.Xml.ValidationType.Schema
            AddHandler validator.ValidationEventHandler, AddressOf ValidationHandler

            ' The empty loop only drives the reader forward; the validation events it raises are
            ' what matter.
            Do While validator.Read()

            Loop

            validator.Close()

            If ErrorsCount > 0 Then
                ' Nr_Tela_NFe 0, the default, shows the report in a message box. Any other value
                ' stores it in Erros for the caller. Both return False.
                Select Case Nr_Tela_NFe
                    Case 0

                        MsgBox("FALHA NA VALIDAÇÃO DA REDUÇÃO Z/ESTOQUE" & vbCr & vbCr & vbCr & "TOTAL DE ERROS: " & CStr(ErrorsCount) & vbCr & ErrorMessage, MsgBoxStyle.Critical, My.Application.Info.Title)
                    Case Else
                        Me.Erros = "FALHA NA VALIDAÇÃO DA REDUÇÃO Z/ESTOQUE" & vbCr & vbCr & vbCr & "TOTAL DE ERROS: " & CStr(ErrorsCount) & vbCr & ErrorMessage

                End Select
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            ' File or reader errors end here with a message and False, the same result as a failed
            ' validation.
            MsgBox("FALHA NA VALIDAÇÃO DA NFS-e" + vbCrLf + "Descrição da Falha: " & ex.Message, MsgBoxStyle.Critical, My.Application.Info.Title)
            Return False
        End Try

    End Function

#Region "Métodos"

    ' Buscar Certificado Digital X509 - Criptografia
    Public Function Busca_X509(ByVal Ds_Nome_Certificado As String) As X509Certificate2

        ' Searches the current user's personal store for certificates that are valid now and
        ' usable for digital signatures. A blank or single-space name lets the user pick one;
        ' otherwise the first match on the subject DN Ds_Nome_Certificado is taken. The choice
        ' also sets _descricaoCertificado, which decides whether generated XML is signed.
        Dim Certificado As New X509Certificate2
        Dim CertificadoTemp As X509Certificate2Collection

        Dim storeMY As X509Store
        Dim certsMY As X509Certificate2Collection

        Dim certsMY1 As X509Certificate2Collection
        Dim certsMY2 As X509Certificate2Collection
        Dim certsCollectionTemp As X509Certificate2Collection

        Try

            st_Status.Text = "Aguarde... Buscando Arquivo Digital X509."
            Application.DoEvents()

            storeMY = New X509Store("MY", StoreLocation.CurrentUser)
            storeMY.Open(OpenFlags.OpenExistingOnly)
            certsMY = New X509Certificate2Collection(storeMY.Certificates)

            'Encontrar todos os certificados atualmente válidos
            certsMY1 = New X509Certificate2Collection(certsMY.Find( _
                            X509FindType.FindByTimeValid, DateTime.Now, False))

            'Em vez de usar o .Select. Refine sua pesquisa usando .Find 
            certsMY2 = New X509Certificate2Collection(certsMY1.Find( _
                X509FindType.FindByKeyUsage, X509KeyUsageFlags.DigitalSignature, False))

            If Ds_Nome_Certificado = " " Or String.IsNullOrWhiteSpace(Ds_Nome_Certificado) Then
                'Selecione um certificado
                certsCollectionTemp = New X509Certificate2Collection(X509Certificate2UI.SelectFromCollection( _
                certsMY2, "Certificado(s) Digital(is) disponível(is)", _
                "Selecione o Certificado Digital para uso no aplicativo", _
                X509SelectionFlag.SingleSelection))

                ' Cancelling the dialog, or finding no match, returns a reset, empty certificate
                ' and clears the description, so later generation writes unsigned XML.
                If certsCollectionTemp.Count = 0 Then
                    Certificado.Reset()
                    _descricaoCertificado = ""
                Else
                    Certificado = certsCollectionTemp.Item(0)
                    _descricaoCertificado = Certificado.SubjectName.Name
                End If
            Else
                CertificadoTemp = New X509Certificate2Collection(certsMY2.Find( _
                X509FindType.FindBySubjectDistinguishedName, Ds_Nome_Certificado, False))

                If CertificadoTemp.Count = 0 Then
                    Certificado.Reset()
                    _descricaoCertificado = ""
                Else
                    Certificado = CertificadoTemp.Item(0)
                    _descricaoCertificado = Certificado.SubjectName.Name
                End If
            End If

            storeMY.Close()

            Busca_X509 = Certificado
        Catch ex As Exception
            ' On an exception, the certificate is returned as it stood at that point and may be
            ' empty.
            Return Certificado
        End Try

    End Function

    ''' <summary>
    ''' Lets the user pick a signing certificate, warns about its expiry against the server date,
    ''' and returns its subject name. It returns an empty string when nothing is chosen and the
    ''' exception text on failure.
    ''' </summary>
    Public Function Busca_Nome_X509() As String

        Dim Certificado2 As New X509Certificate2
        Dim CertificadoCollection1 As X509Certificate2Collection

        Dim storeMY As X509Store

        Dim certsMY As X509Certificate2Collection
        Dim certsMY1 As X509Certificate2Collection
        Dim certsMY2 As X509Certificate2Collection

        Try

            st_Status.Text = "Aguarde... Buscando Certificado Digital."
            Application.DoEvents()

            storeMY = New X509Store("MY", StoreLocation.CurrentUser)
            storeMY.Open(OpenFlags.OpenExistingOnly)

            ' The collection is copied before the store is closed. The dialog list is filtered by
            ' DigitalSignature key usage over all certificates in the store.
            certsMY = storeMY.Certificates
            storeMY.Close()

            'Encontrar todos os certificados atualmente válidos
            certsMY1 = certsMY.Find( _
                            X509FindType.FindByTimeValid, DateTime.Now, False)

            'Em vez de usar o .Select. Refine sua pesquisa usando .Find 
            certsMY2 = certsMY.Find( _
                X509FindType.FindByKeyUsage, X509KeyUsageFlags.DigitalSignature, False)

            'Selecione um certificado
            CertificadoCollection1 = X509Certificate2UI.SelectFromCollection( _
                certsMY2, "Certificado(s) Digital(is) disponível(is)", _
                "Selecione o Certificado Digital para uso no aplicativo", _
                X509SelectionFlag.SingleSelection)

            st_Status.Text = "Pronto."
            Application.DoEvents()

            If CertificadoCollection1.Count = 0 Then
                Certificado2.Reset()
                Busca_Nome_X509 = ""
                Exit Function
            Else
                Certificado2 = CertificadoCollection1.Item(0)
            End If

            ' Both dates are turned into dd/MM/yyyy text and parsed back with CDate, so the
            ' comparison relies on the current culture reading that order.
            Dim ls_data_servidor As String = Format(Busca_DataHora_Servidor(1), "dd/MM/yyyy")
            Dim ls_data_certificado As String = Format(Certificado2.NotAfter.Day, "00") & "/" & Format(Certificado2.NotAfter.Month, "00") & "/" & Format(Certificado2.NotAfter.Year, "0000")

            ' Days from the server date to expiry decide the message: 0 or less means expired, 1
            ' to 29 gives the under-30 warning, exactly 30 the 30-day notice, and 31 or more no
            ' message. For example, 12 days left gives the under-30 warning.
            If DateDiff(DateInterval.Day, CDate(ls_data_servidor), CDate(ls_data_certificado)) <= 0 Then
                MsgBox("O Certificado Digital Atual Encontra-se Vencido!" & vbCrLf & "A Licença do Certificado Digital deve ser Renovada com o Agente Autorizado." & vbCrLf & "Data Validade do Certificado: " & ls_data_certificado & vbCrLf & "Data Atual: " & ls_data_servidor, MsgBoxStyle.Exclamation, My.Application.Info.Title)
            ElseIf DateDiff(DateInterval.Day, CDate(ls_data_servidor), CDate(ls_data_certificado)) < 30 Then
                MsgBox("A Validade do Certificado Digital Expira em Menos de 30 Dias!" & vbCrLf & "Renove a Licença do Certificado Digital com o Agente Autorizado." & vbCrLf & "Data Validade do Certificado: " & ls_data_certificado & vbCrLf & "Data Atual: " & ls_data_servidor, MsgBoxStyle.Exclamation, My.Application.Info.Title)
            ElseIf DateDiff(DateInterval.Day, CDate(ls_data_servidor), CDate(ls_data_certificado)) = 30 Then
                MsgBox("A Validade do Certificado Digital Expira em 30 Dias!" & vbCrLf & "Renove a Licença do Certificado Digital com o Agente Autorizado." & vbCrLf & "Data Validade do Certificado: " & ls_data_certificado & vbCrLf & "Data Atual: " & ls_data_servidor, MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If

            Busca_Nome_X509 = Certificado2.SubjectName.Name
        Catch ex As Exception
            Return ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Looks up DS_SCHEMA and DS_URL for a named service in the configuration table of the current
    ''' empresa and filial and returns them through the ByRef parameters. It returns False when no
    ''' row exists, with a message unless X_Mostrar_Mensagem is False. It also returns False after
    ''' an exception, since the Catch sets no value.
    ''' </summary>
    Public Function WebService(ByVal Ds_Servico As String, ByRef Ds_Schema As String, ByRef Ds_URL As String, Optional ByVal X_Mostrar_Mensagem As Boolean = True) As Boolean

        Try

            st_Status.Text = "Aguarde... Buscando WebServices NFS-e Banco de Dados."
            Application.DoEvents()

            Dim Rst As New ADODB.RecordsetClass
            Dim Sql As String = ""

            Rst.ActiveConnection = CnBanco
            Rst.CursorLocation = CursorLocationEnum.adUseClient

            ' The service name is quoted with single quotes doubled.
            Sql = "SELECT DS_SCHEMA, DS_URL " & _
                "FROM DBO.TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE " & _
                "WHERE DS_SERVICO = '" & Replace(Ds_Servico, "'", "''") & "' " & _
                  "AND CD_EMPRESA = " & Codigo_Empresa & " " & _
                "AND CD_FILIAL = " & Codigo_Filial

            Rst.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Sql = String.Empty

            If Rst.RecordCount <= 0 Then
                If X_Mostrar_Mensagem = True Then
                    MsgBox("WebService [" & Ds_Servico & "] não Configurado!" & vbCrLf & "Verifique o Cadastro de WebService.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If
                Return False
            Else
                ' If several rows match, only the first is read.
                Ds_Schema = Rst.Fields("DS_SCHEMA").Value
                Ds_URL = Rst.Fields("DS_URL").Value
            End If

            Rst.Close()
            Rst = Nothing

            st_Status.Text = "Pronto."

            Return True

        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

#End Region

End Class

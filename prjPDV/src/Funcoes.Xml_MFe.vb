' Builds the XML request files that an external integrator reads from C:\Integrador\Input, one
' file per operation: a payment request to the VFP-e component, and MF-e requests to query a
' session, send a sale and cancel the last sale. Each builder first deletes any earlier file with
' the same name, then writes an Integrador root holding an Identificador, a Componente and a
' Metodo with its Parametros. gerarXmlCancelamentoMFe drives the cancel flow.
' Monta_Dados_Cancelamento fills a CFeCanc object, whose serialized file is read back as text and
' sent in a cancel request. After a pause, reply files in C:\Integrador\Output decide whether the
' coupon's database records are cancelled, and errors are reported through Trata_Erros.
Imports System.Reflection
Imports System.Xml
Imports System.Management
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports System.IO
Imports Pririro
Imports ADODB
Imports Microsoft.Win32
Imports nMivorio.SATCFe
Imports Mivorio.SuporteOnline
Imports BemaFiscal
Imports System.Security.Cryptography
Imports System.Security
Imports Mivorio.Empresarial.Entities
Imports Mivorio.TEF
Imports Mivorio.Empresarial.BD

Partial Module Funcoes

#Region "PAF"

    ''' <summary>
    ''' Writes envioPagamento_{cdCupom}_{sessao}.xml for the VFP-e EnviarPagamento method, so
    ''' cdCupom 42 with sessao 7 gives envioPagamento_42_7.xml. Values come from the TBL_POS row
    ''' whose DS_SERIE matches serialPos, from the TBL_PDV and SEL_NFCE_EMITENTE rows for cdCupom,
    ''' and from the arguments.
    ''' </summary>
    Public Sub montarXmlPagamentoVFP(cdCupom As Integer, vlPosInformado As Double,
                                    multiplosPagamentos As Boolean, serialPos As String, tef As Boolean, sessao As Integer)
        Try
            ' The old file is deleted first so the writer creates it fresh; if Delete throws, the
            ' Catch reports it and no request is written.
            If IO.File.Exists(String.Format("C:\Integrador\Input\envioPagamento_{0}_{1}.xml", cdCupom, sessao)) = True Then
                IO.File.Delete(String.Format("C:\Integrador\Input\envioPagamento_{0}_{1}.xml", cdCupom, sessao))
            End If

            Dim xmlPagamento As New XmlTextWriter(String.Format("C:\Integrador\Input\envioPagamento_{0}_{1}.xml", cdCupom, sessao), System.Text.Encoding.UTF8)
            xmlPagamento.WriteStartDocument()

            xmlPagamento.WriteStartElement("Integrador")

            xmlPagamento.WriteStartElement("Identificador")
            ' A fixed identifier is used here, whereas the MF-e builders below put the session
            ' number in Identificador.
            xmlPagamento.WriteElementString("Valor", "fba35bdc-b550-426d-b2d8-a5068d026c54")
            xmlPagamento.WriteEndElement()

            xmlPagamento.WriteStartElement("Componente")
            xmlPagamento.WriteAttributeString("Nome", "VFP-e")

            xmlPagamento.WriteStartElement("Metodo")
            xmlPagamento.WriteAttributeString("Nome", "EnviarPagamento")

            ' The validator key sits under Construtor/Parametros, which the next two end calls
            ' close before the method's own Parametros are opened.
            xmlPagamento.WriteStartElement("Construtor")
            xmlPagamento.WriteStartElement("Parametros")

            xmlPagamento.WriteStartElement("Parametro")
            xmlPagamento.WriteElementString("Nome", "chaveAcessoValidador")
            ' Single quotes in serialPos are doubled so the serial stays inside the SQL string
            ' literal; the same lookup pattern fetches ChaveRequisicao below.
            xmlPagamento.WriteElementString("Valor", retornarValorConsulta(Of String)(String.Format("SELECT DS_CHAVE FROM TBL_POS WHERE DS_SERIE = '{0}'", Replace(serialPos, "'", "''")), "<CHAVE_ACESSO_VALIDADOR>", False))
            xmlPagamento.WriteEndElement()

            xmlPagamento.WriteEndElement()
            xmlPagamento.WriteEndElement()

            xmlPagamento.WriteStartElement("Parametros")

            xmlPagamento.WriteStartElement("Parametro")
            xmlPagamento.WriteElementString("Nome", "ChaveRequisicao")
            xmlPagamento.WriteElementString("Valor", retornarValorConsulta(Of String)(String.Format("SELECT DS_CHAVE_REQUISICAO FROM TBL_POS WHERE DS_SERIE = '{0}'", Replace(serialPos, "'", "''")), "<CHAVE_REQUISICAO>", False))
            xmlPagamento.WriteEndElement()

            xmlPagamento.WriteStartElement("Parametro")
            xmlPagamento.WriteElementString("Nome", "Estabelecimento")
            xmlPagamento.WriteElementString("Valor", "001")
            xmlPagamento.WriteEndElement()

            xmlPagamento.WriteStartElement("Parametro")
            xmlPagamento.WriteElementString("Nome", "SerialPos")
            ' When tef is True the literal TEF replaces the serial in this parameter, but both
            ' TBL_POS keys above are still looked up by serialPos.
            If tef Then
                xmlPagamento.WriteElementString("Valor", "TEF")
            Else
                xmlPagamento.WriteElementString("Valor", serialPos)
            End If
            xmlPagamento.WriteEndElement()

            xmlPagamento.WriteStartElement("Parametro")
            xmlPagamento.WriteElementString("Nome", "Cnpj")
            ' Dots, hyphens and slashes are removed, so 12.345.678/0001-90 becomes 12345678000190.
            ' This query binds cdCupom through a ? parameter instead of building the SQL text.
            xmlPagamento.WriteElementString("Valor", Replace(Replace(Replace(Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of String)("SELECT CNPJ FROM DBO.SEL_NFCE_EMITENTE WHERE CD_PDV = ?", cdCupom), ".", ""), "-", ""), "/", ""))
            xmlPagamento.WriteEndElement()

            xmlPagamento.WriteStartElement("Parametro")
            xmlPagamento.WriteElementString("Nome", "IcmsBase")
            ' CStr formats with the current culture, so here and in ValorTotalVenda the decimal
            ' separator follows the machine's regional settings, for example 10,5 under pt-BR.
            xmlPagamento.WriteElementString("Valor", CStr(retornarValorConsulta(Of Decimal)(String.Format("SELECT VL_BASE_ICMS FROM TBL_PDV WHERE CD_PDV = {0}", cdCupom), 0D, False)))
            xmlPagamento.WriteEndElement()

            xmlPagamento.WriteStartElement("Parametro")
            xmlPagamento.WriteElementString("Nome", "ValorTotalVenda")
            xmlPagamento.WriteElementString("Valor", CStr(vlPosInformado))
            xmlPagamento.WriteEndElement()

            xmlPagamento.WriteStartElement("Parametro")
            xmlPagamento.WriteElementString("Nome", "HabilitarMultiplosPagamentos")
            ' Boolean.ToString writes True or False with a capital letter, while the fixed flags
            ' below are written as lower-case false.
            xmlPagamento.WriteElementString("Valor", multiplosPagamentos.ToString)
            xmlPagamento.WriteEndElement()

            xmlPagamento.WriteStartElement("Parametro")
            xmlPagamento.WriteElementString("Nome", "HabilitarControleAntiFraude")
            xmlPagamento.WriteElementString("Valor", "false")
            xmlPagamento.WriteEndElement()

            xmlPagamento.WriteStartElement("Parametro")
            xmlPagamento.WriteElementString("Nome", "CodigoMoeda")
            xmlPagamento.WriteElementString("Valor", "BRL")
            xmlPagamento.WriteEndElement()

            xmlPagamento.WriteStartElement("Parametro")
            xmlPagamento.WriteElementString("Nome", "EmitirCupomNFCE")
            xmlPagamento.WriteElementString("Valor", "false")
            xmlPagamento.WriteEndElement()

            xmlPagamento.WriteStartElement("Parametro")
            xmlPagamento.WriteElementString("Nome", "OrigemPagamento")
            xmlPagamento.WriteElementString("Valor", "CAIXA 1")
            xmlPagamento.WriteEndElement()

            ' These four end calls close Parametros, Metodo, Componente and Integrador in that
            ' order.
            xmlPagamento.WriteEndElement()

            xmlPagamento.WriteEndElement()
            xmlPagamento.WriteEndElement()
            xmlPagamento.WriteEndElement()

            ' Close flushes the buffered UTF-8 text to disk and releases the file.
            xmlPagamento.Close()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Writes {cdCupom}.xml asking the MF-e component to run ConsultarMFe. The file name has no
    ''' prefix, unlike the other requests. sessao arrives as a string and is written unchanged, both
    ''' as Identificador and as numeroSessao.
    ''' </summary>
    Public Sub montarXmlConsultaMfe(cdCupom As Integer, sessao As String)
        Try
            If IO.File.Exists(String.Format("C:\Integrador\Input\{0}.xml", cdCupom)) = True Then
                IO.File.Delete(String.Format("C:\Integrador\Input\{0}.xml", cdCupom))
            End If

            Dim xmlEnvio As New XmlTextWriter(String.Format("C:\Integrador\Input\{0}.xml", cdCupom), System.Text.Encoding.UTF8)
            xmlEnvio.WriteStartDocument()

            xmlEnvio.WriteStartElement("Integrador")

            xmlEnvio.WriteStartElement("Identificador")
            xmlEnvio.WriteElementString("Valor", sessao)
            xmlEnvio.WriteEndElement()

            xmlEnvio.WriteStartElement("Componente")
            xmlEnvio.WriteAttributeString("Nome", "MF-e")

            xmlEnvio.WriteStartElement("Metodo")
            xmlEnvio.WriteAttributeString("Nome", "ConsultarMFe")

            xmlEnvio.WriteStartElement("Parametros")

            xmlEnvio.WriteStartElement("Parametro")
            xmlEnvio.WriteElementString("Nome", "numeroSessao")
            xmlEnvio.WriteElementString("Valor", sessao)
            xmlEnvio.WriteEndElement()

            xmlEnvio.WriteEndElement()

            xmlEnvio.WriteEndElement()
            xmlEnvio.WriteEndElement()
            xmlEnvio.WriteEndElement()

            xmlEnvio.Close()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Writes enviarDadosVenda_{cdCupom}.xml for the MF-e EnviarDadosVenda method and embeds the
    ''' sale XML from xml. sessao fills Identificador, numeroSessao and nrDocumento alike.
    ''' </summary>
    Public Function montarXmlMfe(xml As String, sessao As Integer, cdCupom As Integer) As String
        Try
            If IO.File.Exists(String.Format("C:\Integrador\Input\enviarDadosVenda_{0}.xml", cdCupom)) = True Then
                IO.File.Delete(String.Format("C:\Integrador\Input\enviarDadosVenda_{0}.xml", cdCupom))
            End If

            ' Only Environment.NewLine, which is CR LF on Windows, is removed, so a bare LF inside
            ' the sale XML stays.
            xml = xml.Replace(Environment.NewLine, "")

            Dim xmlEnvio As New XmlTextWriter(String.Format("C:\Integrador\Input\enviarDadosVenda_{0}.xml", cdCupom), System.Text.Encoding.UTF8)
            xmlEnvio.WriteStartDocument()

            xmlEnvio.WriteStartElement("Integrador")

            xmlEnvio.WriteStartElement("Identificador")
            xmlEnvio.WriteElementString("Valor", CStr(sessao))
            xmlEnvio.WriteEndElement()

            xmlEnvio.WriteStartElement("Componente")
            xmlEnvio.WriteAttributeString("Nome", "MF-e")

            xmlEnvio.WriteStartElement("Metodo")
            xmlEnvio.WriteAttributeString("Nome", "EnviarDadosVenda")

            xmlEnvio.WriteStartElement("Parametros")

            xmlEnvio.WriteStartElement("Parametro")
            xmlEnvio.WriteElementString("Nome", "numeroSessao")
            xmlEnvio.WriteElementString("Valor", CStr(sessao))
            xmlEnvio.WriteEndElement()

            xmlEnvio.WriteStartElement("Parametro")
            xmlEnvio.WriteElementString("Nome", "codigoDeAtivacao")
            xmlEnvio.WriteElementString("Valor", "123456789")
            xmlEnvio.WriteEndElement()

            xmlEnvio.WriteStartElement("Parametro")
            xmlEnvio.WriteElementString("Nome", "dadosVenda")
            xmlEnvio.WriteStartElement("Valor")
            ' CDATA keeps the sale's tags as literal text inside Valor; XmlTextWriter throws if
            ' the text contains ]]>, and the Catch then reports it.
            xmlEnvio.WriteCData(xml)
            xmlEnvio.WriteEndElement()

            ' This closes the dadosVenda Parametro; the call before it closed that parameter's
            ' Valor.
            xmlEnvio.WriteEndElement()

            xmlEnvio.WriteStartElement("Parametro")
            xmlEnvio.WriteElementString("Nome", "nrDocumento")
            xmlEnvio.WriteElementString("Valor", CStr(sessao))
            xmlEnvio.WriteEndElement()

            xmlEnvio.WriteEndElement()

            xmlEnvio.WriteEndElement()
            xmlEnvio.WriteEndElement()
            xmlEnvio.WriteEndElement()

            xmlEnvio.Close()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Writes cancelamento_{cdCupom}.xml for the MF-e CancelarUltimaVenda method, carrying the
    ''' session, the key in chave and the cancel XML inside CDATA. It returns a path under the
    ''' application folder built only from cdCupom, which this function never writes. If an error
    ''' occurs, it returns Nothing after calling Trata_Erros.
    ''' </summary>
    Public Function montarXmlCancelamentoMFe(xml As String, chave As String, cdCupom As Integer, sessao As Integer) As String
        Try
            If IO.File.Exists(String.Format("C:\Integrador\Input\cancelamento_{0}.xml", cdCupom)) = True Then
                IO.File.Delete(String.Format("C:\Integrador\Input\cancelamento_{0}.xml", cdCupom))
            End If

            xml = xml.Replace(Environment.NewLine, "")

            ' The Using block disposes the writer even when a write throws, so the file is
            ' released before the Catch runs.
            Using xmlEnvio As New XmlTextWriter(String.Format("C:\Integrador\Input\cancelamento_{0}.xml", cdCupom), System.Text.Encoding.UTF8)
                xmlEnvio.WriteStartDocument()

                xmlEnvio.WriteStartElement("Integrador")

                xmlEnvio.WriteStartElement("Identificador")
                xmlEnvio.WriteElementString("Valor", CStr(sessao))
                xmlEnvio.WriteEndElement()

                xmlEnvio.WriteStartElement("Componente")
                xmlEnvio.WriteAttributeString("Nome", "MF-e")

                xmlEnvio.WriteStartElement("Metodo")
                xmlEnvio.WriteAttributeString("Nome", "CancelarUltimaVenda")

                xmlEnvio.WriteStartElement("Parametros")

                xmlEnvio.WriteStartElement("Parametro")
                xmlEnvio.WriteElementString("Nome", "numeroSessao")
                xmlEnvio.WriteElementString("Valor", CStr(sessao))
                xmlEnvio.WriteEndElement()

                xmlEnvio.WriteStartElement("Parametro")
                xmlEnvio.WriteElementString("Nome", "codigodeAtivacao")
                xmlEnvio.WriteElementString("Valor", "123456789")
                xmlEnvio.WriteEndElement()

                xmlEnvio.WriteStartElement("Parametro")
                xmlEnvio.WriteElementString("Nome", "chave")
                xmlEnvio.WriteElementString("Valor", chave)
                xmlEnvio.WriteEndElement()

                xmlEnvio.WriteStartElement("Parametro")
                xmlEnvio.WriteElementString("Nome", "dadosCancelamento")
                xmlEnvio.WriteStartElement("Valor")
                xmlEnvio.WriteCData(xml)
                xmlEnvio.WriteEndElement()
                ' The two end calls close Valor and then the dadosCancelamento Parametro; the next
                ' four close Parametros, Metodo, Componente and Integrador.
                xmlEnvio.WriteEndElement()

                xmlEnvio.WriteEndElement()
                xmlEnvio.WriteEndElement()
                xmlEnvio.WriteEndElement()
                xmlEnvio.WriteEndElement()
            End Using

            ' For cdCupom 42 this gives <application folder>\MFe\GeradasCanceladas\MFe42.xml.
            Return String.Format("{0}\MFe\GeradasCanceladas\MFe{1}.xml", My.Application.Info.DirectoryPath, cdCupom)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Monta Dados e Transmite dados de Cancelamento CF-e SAT
    ''' </summary>
    Public Sub gerarXmlCancelamentoMFe(cdCupom As Integer, tipoImpressao As String)
        Dim numLote As Integer

        ' This runs outside the Try, so a failure here reaches the caller instead of Trata_Erros.
        ' The generated number is kept only when the coupon has no stored NR_SESSAO_MFE.
        numLote = Variaveis.EquipamentoSAT.GeraNumeroSessao()

        Try
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados Venda."
            Dim cfeCanc As New nMivorio.SATCFe.CFeCanc.CFeCanc
            ' chaveMfe keeps its CFe prefix for serialization and the DANFE, and loses the prefix
            ' only in the MF-e request.
            Dim chaveMfe As String = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", "NR_CHAVE_NFE", "TBL_PDV", "CD_PDV = " & cdCupom, "", "", False)
            Dim resultadoCancelamento As String = String.Empty

            If Monta_Dados_Cancelamento(cfeCanc, cdCupom) Then 'Gera Objeto CFeCanc
                ' Serializar's result is opened as a file path by the StreamReader below, so
                ' resultadoCancelamento names the serialized file rather than holding its XML.
                resultadoCancelamento = cfeCanc.Serializar(cfeCanc, chaveMfe)

                Dim resultadoVenda As String = String.Empty
                Dim xmlVenda As StreamReader = New StreamReader(resultadoCancelamento)
                resultadoVenda = xmlVenda.ReadToEnd().ToString

                xmlVenda.Close()
                xmlVenda.Dispose()

                ' A new Form named frmSATAutomatica, which is never shown here, is passed to the
                ' cancel routines and the DANFE report.
                Dim form As New Form
                form.Name = "frmSATAutomatica"

                ' A stored session for the coupon takes priority over the one just generated, and
                ' 0 means none is stored; for example, NR_SESSAO_MFE 815 makes numLote 815.
                Dim sessao = retornarValorConsulta(Of Integer)(String.Format("SELECT NR_SESSAO_MFE FROM TBL_PDV WHERE CD_PDV = {0}", cdCupom), 0, False)
                If sessao <> 0 Then
                    numLote = sessao
                End If

                ' This time is taken before the request is written, so only Output files written
                ' after it can count as the reply.
                Dim inicioEnvio As DateTime = DateTime.Now
                ' The flag chooses between CancelarXmlIntegrador and the MF-e request file, and
                ' the reply is read from the same Output folder either way. Replace removes every
                ' CFe in the key, so CFe123 becomes 123.
                If Variaveis.IntegradorCanceladoLeiEstadual Then
                    CancelarXmlIntegrador(resultadoVenda, numLote, cdCupom)
                Else
                    montarXmlCancelamentoMFe(resultadoVenda, chaveMfe.Replace("CFe", ""), cdCupom, numLote)
                End If

                ' The pause gives the integrator time to write its reply into the Output folder.
                ' Files written since the request are then scanned newest first by creation time,
                ' and the first file with a non-empty retorno decides the outcome.
                Threading.Thread.Sleep(1500)

                Dim dir As New IO.DirectoryInfo("C:\Integrador\Output\")
                ' If no file qualifies within the pause, the loop body never runs, no message is
                ' shown, and GravarMD5 still runs afterwards.
                For Each filename As System.IO.FileSystemInfo In dir.GetFileSystemInfos("*.xml").Where(Function(x) x.LastWriteTime >= inicioEnvio).OrderByDescending(Function(x) x.CreationTime)
                    Using reader As New XmlTextReader(filename.FullName)
                    Dim xmlRetorno As String = ""
                    ' Every retorno element is read, so a file holding several keeps the last one.
                    Do While (reader.Read())
                        If reader.Name = "retorno" Then
                            xmlRetorno = reader.ReadElementString("retorno")
                        End If
                    Loop

                    ' The reader is closed before the reply is acted on, which frees the file; the
                    ' Using block would dispose it as well.
                    reader.Close()
                    reader.Dispose()

                    If xmlRetorno <> "" Then
                        ' The reply is pipe-separated. Field 1 is the status code, a first
                        ' character of 1 in field 2 marks an error, and field 3 is the message. A
                        ' reply with fewer than four fields raises IndexOutOfRangeException, which
                        ' the Catch shows as a communication failure.
                        Dim vetRetorno As String() = xmlRetorno.Split("|"c)

                        ' The reply counts as a communication failure only when both leading
                        ' fields are non-numeric; one numeric field is enough to go on.
                        If Not IsNumeric(vetRetorno(0)) AndAlso Not IsNumeric(vetRetorno(1)) Then
                            MsgBox("Falha de comunicação com o WebService, cupom não cancelado", vbInformation, "Atenção")
                            Exit Sub
                        Else
                            If CStr(vetRetorno(2).First) <> "1" Then
                                ' Only 07000 cancels the coupon locally; any other status whose
                                ' field 2 does not start with 1 just shows its message.
                                If vetRetorno(1) = "07000" Then
                                    ' The status and message are saved and CD_STATUS is set to 4
                                    ' first, then linked data, launches, financial entries and
                                    ' stock are cancelled, and finally the credit-limit rows are
                                    ' deleted. For example, the reply 1|07000|0|Cancelado stores
                                    ' 07000 and Cancelado, and apostrophes in the message are
                                    ' doubled.
                                    ConexaoBd.CnBanco.Execute("UPDATE TBL_PDV SET CD_STATUS_NFE_RETORNO = " & vetRetorno(1) & ", DS_STATUS_RETORNO_NFE = '" & Replace(vetRetorno(3), "'", "''") & "', CD_STATUS = 4 WHERE CD_PDV = " & cdCupom)

                                    Cancelar_Dados_Vinculados_Cupom(cdCupom, form, False)

                                    Cancelar_Lancamento_Cupom_PDV(cdCupom, form, False)

                                    Cancelar_Financeiro_Cupom(cdCupom, form)

                                    Cancelar_Estoque(cdCupom, form)

                                    ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TBL_ENTIDADES_LIMITE_CREDITO WHERE CD_PDV = " & cdCupom)

                                    MsgBox(String.Format("Retorno: {0}", vetRetorno(3)), vbInformation, My.Application.Info.Title)

                                    ' The DANFE is printed with the 07000 status, the first
                                    ' character of tipoImpressao and the full chaveMfe including
                                    ' its prefix.
                                    Relatorio_DANFE_SATCFe(form, cdCupom, New Opcoes_Danfe("07000", Mid(tipoImpressao, 1, 1), chaveMfe, 0))
                                Else
                                    MsgBox(String.Format("Retorno: {0}", vetRetorno(3)), vbExclamation, My.Application.Info.Title)
                                End If
                            Else
                                MsgBox(String.Format("Erro no cancelamento: {0}", vetRetorno(3)), vbExclamation, "Atenção")
                                Exit Sub
                            End If

                            ' The scan stops only for a reply that gets here; the failure paths
                            ' above leave the whole method through Exit Sub.
                            Exit For
                        End If
                    End If
                    End Using
                Next

                ' This runs for the coupon's TBL_PDV row after the scan, even when no reply file
                ' was found; the Exit Sub paths skip it.
                GravarMD5(String.Format("CD_PDV = {0}", cdCupom), "TBL_PDV", "")
            Else
                ' This is reached when Monta_Dados_Cancelamento returns False, which happens after
                ' that function has already passed the error to Trata_Erros.
                MsgBox("Ocorreu erro ao montar dados de venda." & vbNewLine & "CF-e não transmitida!", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If
        Catch ex As Exception
            ' This matches IndexOutOfRangeException, which a short reply raises. Otherwise the
            ' exception goes to Trata_Erros.
            If TypeOf ex Is IndexOutOfRangeException Then
                MsgBox("Falha de comunicação com o WebService, cupom não cancelado", vbInformation, "Atenção")
                Exit Sub
            Else
                Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Fills cfeCanc from three views for cod_lancamento: the key to cancel from
    ''' SEL_NFCE_CANCELAMENTO, the cashier number from SEL_NFCE_EMITENTE, and the customer document
    ''' from SEL_NFCE_DESTINATARIO. It returns True only when every step runs without an exception.
    ''' A missing cancel or customer row leaves chCanc or the document unset and does not cause a
    ''' failure.
    ''' </summary>
    Public Function Monta_Dados_Cancelamento(ByRef cfeCanc As CFeCanc.CFeCanc, cod_lancamento As Integer) As Boolean
        Dim blnRetorno As Boolean = False
        Dim rst_Dados As Recordset
        Dim rst_Emitente As Recordset
        Dim rst_Cliente As Recordset
        Dim strSql As String = ""
        Dim strAux As String = ""

        Try
            Dim cfeCancInfCFe As New CFeCanc.CFeCancInfCFe
            Dim cfeCancInfCFeIde As New CFeCanc.CFeCancInfCFeIde
            Dim cfeCancInfCFeEmit As New CFeCanc.CFeCancInfCFeEmit
            Dim cfeCancInfCFeDest As New CFeCanc.CFeCancInfCFeDest
            Dim cfeCancInfCFeTotal As New CFeCanc.CFeCancInfCFeTotal

            rst_Dados = New ADODB.Recordset
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados Cancelamento CF-e."
            With rst_Dados
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                If (rst_Dados.State = ObjectStateEnum.adStateOpen) Then .Close()
            End With
            strSql = "SELECT * FROM DBO.SEL_NFCE_CANCELAMENTO WHERE CD_PDV = " & cod_lancamento

            Call Abrir_RecordSet(MethodInfo.GetCurrentMethod().Name, "", rst_Dados, strSql)
            strSql = String.Empty

            ' Without a row, chCanc stays unset and the function can still return True.
            If rst_Dados.RecordCount > 0 Then
                cfeCancInfCFe.chCanc = rst_Dados.Fields("NR_CHAVE_NFE").Value.ToString
            End If

            If (rst_Dados.State = ObjectStateEnum.adStateOpen) Then rst_Dados.Close()
            rst_Dados = Nothing

            'dados do Emitente
            frm_Principal.st_Status.Text = "Aguarde... Gerando dados do Emitente."
            rst_Emitente = New ADODB.Recordset
            With rst_Emitente
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            strSql = "SELECT * FROM DBO.SEL_NFCE_EMITENTE WHERE CD_PDV = " & cod_lancamento

            Call Abrir_RecordSet(MethodInfo.GetCurrentMethod().Name, "", rst_Emitente, strSql)
            strSql = String.Empty

            'monto o XML dos dados do Emitente
            cfeCancInfCFeIde.CNPJ = Variaveis.DS_CNPJ_Emissor
            ' The CNPJ comes from the global Variaveis.DS_CNPJ_Emissor and the signature from
            ' CarregaAssinatura; the emitente row supplies only numeroCaixa.
            cfeCancInfCFeIde.signAC = CarregaAssinatura()
            ' Format pads the number to three digits, so 7 becomes 007. With no emitente row this
            ' read throws, and the function returns False.
            cfeCancInfCFeIde.numeroCaixa = Format(rst_Emitente.Fields("numeroCaixa").Value, "000")

            rst_Emitente.Close()
            rst_Emitente = Nothing
            cfeCancInfCFe.ide = cfeCancInfCFeIde 'Monta dados da Identificação

            'verifico se Destinatário
            frm_Principal.st_Status.Text = "Aguarde... Gerando dados Destinatário."
            rst_Cliente = New ADODB.Recordset
            With rst_Cliente
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            strSql = "SELECT CNPJ_PDV, UF FROM DBO.SEL_NFCE_DESTINATARIO WHERE CD_PDV = " & cod_lancamento

            Call Abrir_RecordSet(MethodInfo.GetCurrentMethod().Name, "", rst_Cliente, strSql)
            strSql = String.Empty

            ' Punctuation is stripped, so 123.456.789-09 becomes 12345678909. For customers whose
            ' UF is not EX, the length picks the type: 11 digits means CPF and 14 means CNPJ, and
            ' any other length leaves no document. For UF EX the value is always tagged as CPF,
            ' whatever its length.
            If rst_Cliente.RecordCount > 0 Then
                'tem destinatário
                strAux = Replace(CStr(rst_Cliente.Fields("CNPJ_PDV").Value), ".", "")
                strAux = Replace(strAux, "/", "")
                strAux = Replace(strAux, "-", "")
                If rst_Cliente.Fields("UF").Value <> "EX" Then
                    'pode ser CNPJ ou CPF
                    Select Case Len(strAux)
                        Case 11 ' CPF do consumidor
                            cfeCancInfCFeDest.TipoDoc = TipoDocumento.CPF
                            cfeCancInfCFeDest.NumDoc = strAux
                        Case 14 ' CNPJ
                            cfeCancInfCFeDest.TipoDoc = TipoDocumento.CNPJ
                            cfeCancInfCFeDest.NumDoc = strAux
                    End Select
                Else
                    'CPF do consumidor
                    cfeCancInfCFeDest.TipoDoc = TipoDocumento.CPF
                    cfeCancInfCFeDest.NumDoc = strAux
                End If
            End If

            rst_Cliente.Close()
            rst_Cliente = Nothing
            ' dest is attached even when no document was set, so a sale without a customer still
            ' gets an empty CFeCancInfCFeDest.
            cfeCancInfCFe.dest = cfeCancInfCFeDest
            cfeCanc.infCFe = cfeCancInfCFe

            ' This is set only after the whole object graph is attached; any exception above skips
            ' it, and the function returns False.
            blnRetorno = True
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
        End Try

        Return blnRetorno
    End Function
#End Region

End Module

Imports System.Xml

''' <summary>
''' The requests to the MF-e Integrador Fiscal that no other file wrote: like montarXmlPagamentoVFP,
''' each one is an XML file dropped in C:\Integrador\Input, whose reply the callers in Funcoes read
''' from C:\Integrador\Output. CancelarXmlIntegrador serves the tills where the state law replaced the
''' Integrador by the MF-e monitor: the cancellation goes straight to the equipment and its reply is
''' left in the Output folder, where the caller reads it the same way.
''' </summary>
Partial Module Funcoes

    Private Sub Escrever_Requisicao_VFP(ByVal Arquivo As String, ByVal Metodo As String, ByVal Parametros As IList(Of KeyValuePair(Of String, String)))
        Dim Caminho As String = "C:\Integrador\Input\" & Arquivo
        If IO.File.Exists(Caminho) Then IO.File.Delete(Caminho)

        Using xmlEnvio As New XmlTextWriter(Caminho, System.Text.Encoding.UTF8)
            xmlEnvio.WriteStartDocument()
            xmlEnvio.WriteStartElement("Integrador")

            xmlEnvio.WriteStartElement("Identificador")
            xmlEnvio.WriteElementString("Valor", Guid.NewGuid().ToString())
            xmlEnvio.WriteEndElement()

            xmlEnvio.WriteStartElement("Componente")
            xmlEnvio.WriteAttributeString("Nome", "VFP-e")
            xmlEnvio.WriteStartElement("Metodo")
            xmlEnvio.WriteAttributeString("Nome", Metodo)

            xmlEnvio.WriteStartElement("Construtor")
            xmlEnvio.WriteStartElement("Parametros")
            xmlEnvio.WriteStartElement("Parametro")
            xmlEnvio.WriteElementString("Nome", "chaveAcessoValidador")
            xmlEnvio.WriteElementString("Valor", retornarValorConsulta(Of String)(String.Format("SELECT DS_CHAVE FROM TBL_POS WHERE DS_SERIE = '{0}'", Replace(serialPosMfe, "'", "''")), "", False))
            xmlEnvio.WriteEndElement()
            xmlEnvio.WriteEndElement()
            xmlEnvio.WriteEndElement()

            xmlEnvio.WriteStartElement("Parametros")
            For Each Parametro In Parametros
                xmlEnvio.WriteStartElement("Parametro")
                xmlEnvio.WriteElementString("Nome", Parametro.Key)
                xmlEnvio.WriteElementString("Valor", Parametro.Value)
                xmlEnvio.WriteEndElement()
            Next
            xmlEnvio.WriteEndElement()

            xmlEnvio.WriteEndElement()
            xmlEnvio.WriteEndElement()
            xmlEnvio.WriteEndElement()
        End Using
    End Sub

    Private Function Parametro_VFP(ByVal Nome As String, ByVal Valor As Object) As KeyValuePair(Of String, String)
        Return New KeyValuePair(Of String, String)(Nome, CStr(Valor))
    End Function

    ''' <summary>
    ''' Tells the validator the fiscal answer of a paid sale (RespostaFiscal): the queue id of the
    ''' payment and the access key of the coupon.
    ''' </summary>
    Public Sub montarXmlRepostaFiscalPos(ByVal cdCupom As Integer, ByVal chaveAcesso As String, ByVal idFila As String)
        Try
            Escrever_Requisicao_VFP(String.Format("respostaFiscal_{0}.xml", cdCupom), "RespostaFiscal", {
                Parametro_VFP("ChaveRequisicao", retornarValorConsulta(Of String)(String.Format("SELECT DS_CHAVE_REQUISICAO FROM TBL_POS WHERE DS_SERIE = '{0}'", Replace(serialPosMfe, "'", "''")), "", False)),
                Parametro_VFP("idFila", idFila),
                Parametro_VFP("ChaveAcesso", chaveAcesso),
                Parametro_VFP("NumeroDocumento", cdCupom)})
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Asks the validator the state of a payment sent to the POS (VerificarStatusValidador).
    ''' </summary>
    Public Sub montarXmlVerificarStatusValidador(ByVal cdCupom As Integer, ByVal fila As String)
        Try
            Escrever_Requisicao_VFP(String.Format("statusValidador_{0}.xml", cdCupom), "VerificarStatusValidador", {
                Parametro_VFP("ChaveRequisicao", retornarValorConsulta(Of String)(String.Format("SELECT DS_CHAVE_REQUISICAO FROM TBL_POS WHERE DS_SERIE = '{0}'", Replace(serialPosMfe, "'", "''")), "", False)),
                Parametro_VFP("idFila", fila)})
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the state of a card payment made on a TEF outside the POS (EnviarStatusPagamento) for
    ''' the payment id the validator gave, with the amount the MF-e holds.
    ''' </summary>
    Public Sub montarXmlVerificarPagamento(ByVal cdCupom As Integer, ByVal dado As ListaDadosCartaoTEF, ByVal idPagamento As String)
        Try
            Escrever_Requisicao_VFP(String.Format("statusPagamento_{0}.xml", cdCupom), "EnviarStatusPagamento", {
                Parametro_VFP("ChaveRequisicao", retornarValorConsulta(Of String)(String.Format("SELECT DS_CHAVE_REQUISICAO FROM TBL_POS WHERE DS_SERIE = '{0}'", Replace(serialPosMfe, "'", "''")), "", False)),
                Parametro_VFP("IdPagamento", idPagamento),
                Parametro_VFP("ValorPagamento", dado.vlPagamentoMFE),
                Parametro_VFP("NumeroDocumento", cdCupom)})
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Cancels the last sale straight on the MF-e equipment (CancelarUltimaVenda) with the
    ''' cancellation data, and leaves its pipe-separated reply as &lt;retorno&gt; in the Output folder.
    ''' </summary>
    Public Sub CancelarXmlIntegrador(ByVal dadosCancelamento As String, ByVal numeroSessao As Integer, ByVal cdCupom As Integer)
        Try
            Dim Chave As String = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", "NR_CHAVE_NFE", "TBL_PDV", "CD_PDV = " & cdCupom, "", "", False).Replace("CFe", "")
            Dim Ativacao As String = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", "CD_ATIVACAO", "TBL_SAT_ATIVACAO", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)

            Dim Retorno() As String = Variaveis.EquipamentoSAT.CancelarUltimaVenda(numeroSessao, Ativacao, Chave, dadosCancelamento.Replace(Environment.NewLine, ""))

            Using xmlRetorno As New XmlTextWriter(String.Format("C:\Integrador\Output\cancelamento_{0}.xml", cdCupom), System.Text.Encoding.UTF8)
                xmlRetorno.WriteStartDocument()
                xmlRetorno.WriteStartElement("Integrador")
                xmlRetorno.WriteStartElement("Resposta")
                xmlRetorno.WriteElementString("retorno", String.Join("|", Retorno))
                xmlRetorno.WriteEndElement()
                xmlRetorno.WriteEndElement()
            End Using
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

End Module

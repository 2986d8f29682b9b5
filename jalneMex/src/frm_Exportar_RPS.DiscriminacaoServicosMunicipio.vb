' Builds the service-description text for an RPS export in two municipal layouts, and writes the
' foreign-taker fields into the RPS XML. Each description builder reads the service rows of one
' billing entry through a client-side ADODB recordset on the shared Variaveis.CnBanco connection
' and joins them with pipe separators. The joined text then goes to ObterDiscriminacaoServicos,
' with numeric arguments that differ per layout.
Imports System.Text
Imports System.Xml
Imports ADODB

Partial Public Class frm_Exportar_RPS
    Inherits System.Windows.Forms.Form

    Private Function ObterDiscriminacaoServicosMunicipioBarueri(ByVal CodigoLancamento As Long) As String
        Dim servicos As New StringBuilder()
        Dim comando As String = String.Format("SELECT DS_SERVICO, DS_INFO_ADICIONAL_NFE FROM dbo.TBL_NOTAS_FATURAMENTO_SERVICOS WHERE CD_LANCAMENTO = {0}", CodigoLancamento)
        Dim TbServicos As New ADODB.Recordset
        Try
            TbServicos.ActiveConnection = Variaveis.CnBanco
            TbServicos.CursorLocation = CursorLocationEnum.adUseClient
            TbServicos.Open(comando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            While Not TbServicos.EOF
                Dim descricao As String = TbServicos.Fields("DS_SERVICO").Value.ToString()
                ' DBNull.ToString() yields an empty string, so a null note takes the shorter
                ' branch. Line breaks become extra segments: service "X" with note "A" + CrLf +
                ' "B" gives "|X|A|B".
                Dim informacaoAdicional As String = TbServicos.Fields("DS_INFO_ADICIONAL_NFE").Value.ToString().Replace(vbCrLf, "|")
                If (String.IsNullOrEmpty(informacaoAdicional)) Then
                    servicos.Append(String.Format("|{0}", descricao))
                Else
                    servicos.Append(String.Format("|{0}|{1}", descricao, informacaoAdicional))
                End If

                TbServicos.MoveNext()
            End While
        Finally
            ' Open may throw before the recordset opens, so Close is called only when it is
            ' actually open.
            If TbServicos.State = ObjectStateEnum.adStateOpen Then
                TbServicos.Close()
            End If
            TbServicos = Nothing
        End Try

        ' The Barueri text goes to the shared formatter with 100, 13 and 1000, while São Paulo
        ' passes different values.
        Return Me.ObterDiscriminacaoServicos(servicos.ToString(), 100, 13, 1000)
    End Function

    ''' <summary>
    ''' Monta a string de discriminação para nota de São Paulo de acordo com o Leiaute escolhido: HomologacaoSP20150310_Leiaute_NFSe_Layout.v2.pdf, pag.73 e 74
    ''' Informações do serviço: Descrição do serviço + Valor total + Observações (informações adicionais)
    ''' </summary>
    Private Function ObterDiscriminacaoServicosMunicipioSaoPaulo(ByVal CodigoLancamento As Long) As String

        '' consultar os serviços associados ao RPS
        Dim servicos As New StringBuilder()
        Dim comando As String = String.Format("SELECT DS_SERVICO, DS_INFO_ADICIONAL_NFE, VL_TOTAL FROM dbo.TBL_NOTAS_FATURAMENTO_SERVICOS WHERE CD_LANCAMENTO = {0}", CodigoLancamento)
        Dim TbServicos As New ADODB.Recordset
        Try
            TbServicos.ActiveConnection = Variaveis.CnBanco
            TbServicos.CursorLocation = CursorLocationEnum.adUseClient
            TbServicos.Open(comando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            While Not TbServicos.EOF
                Dim descricao As String = TbServicos.Fields("DS_SERVICO").Value.ToString()
                Dim informacaoAdicional As String = TbServicos.Fields("DS_INFO_ADICIONAL_NFE").Value.ToString().Replace(vbCrLf, "|")
                Dim valor As Double = CDbl(TbServicos.Fields("VL_TOTAL").Value)

                ' Format may produce a comma decimal separator under a Brazilian culture, so it is
                ' swapped for a point. For example, 1234.5 becomes "1234,50" and then
                ' "|Consultoria Valor Total: 1234.50".
                servicos.Append(String.Format("|{0} Valor Total: {1}", descricao, Replace(Format(valor, "##0.00"), ",", ".")))
                If Not String.IsNullOrEmpty(informacaoAdicional) Then
                    ' The note follows the value on the same segment, with no pipe between them.
                    servicos.Append(String.Format(" Observações: {0}", informacaoAdicional))
                End If

                TbServicos.MoveNext()
            End While
        Finally
            If TbServicos.State = ObjectStateEnum.adStateOpen Then
                TbServicos.Close()
            End If
            TbServicos = Nothing
        End Try

        Return Me.ObterDiscriminacaoServicos(servicos.ToString(), 95, 0, 0)
    End Function

    ''' <summary>
    ''' Writes five child elements in a fixed order into whatever element the caller has already
    ''' opened on the writer.
    ''' </summary>
    Private Function AdicionarInformacoesEntidadeEstrangeira(ByRef xml_RPS As XmlTextWriter, TbExportarItemNFse As ADODB.Recordset)

        xml_RPS.WriteElementString("tipo", "E")
        ' Strips "/", "-" and "." from the identifier, so "12.345-6/7" becomes "1234567".
        xml_RPS.WriteElementString("identificador", Replace(Replace(Replace(CStr(TbExportarItemNFse.Fields("Identificador_Tomador_Exterior").Value), "/", ""), "-", ""), ".", ""))
        xml_RPS.WriteElementString("estado", CStr(TbExportarItemNFse.Fields("Uf_Tomador").Value))
        ' The country name is looked up by the taker's Bacen country code.
        xml_RPS.WriteElementString("pais", Funcoes.Busca_Campo_Tabela(Name, "DS_PAIS", "TBL_ENDERECO_PAIS", CStr("CD_PAIS_BACEN = " & TbExportarItemNFse.Fields("CodigoPais_Tomador").Value), ""))
        ' A foreign taker gets an empty cpfcnpj element rather than no element.
        xml_RPS.WriteElementString("cpfcnpj", "")

    End Function

End Class

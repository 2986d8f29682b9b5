' Builds one XML integration document for a single Reduction Z entry and sends it to a SOAP web
' service. The data comes from four database views, in this order: printer, header, ICMS totals
' and ISSQN totals. The XML is written to redz.xml under the application folder, read back,
' parsed, and its root element is passed to Lancamentos_Reducao_Z. If the reply starts with "OK",
' the returned key is stored in TBL_PDV_REDUCAO_Z with status 2 and GravarMD5 is called. Any other
' reply is reported through Trata_Erros. Status-bar text plus DoEvents marks each stage, and
' Loading_Inicia/Loading_Fim bracket the work when no exception occurs.
Imports System.Xml

Partial Public Class Mivorio_Tributario

    ''' <summary>
    ''' Cd_Lancamento is concatenated into every query and into the final UPDATE. X_Exportacao_Unica
    ''' only decides whether a success message box is shown.
    ''' </summary>
    Sub LctoFisSai_Reducao_Z(Cd_Lancamento As Integer, X_Exportacao_Unica As Boolean)
        ' The writer is created outside the Try, so an error opening the file is not handled by
        ' the Catch below. Each run truncates and rewrites the same redz.xml that is read back
        ' later.
        Dim _xtw As New XmlTextWriter(My.Application.Info.DirectoryPath + "\WsMivorio\redz.xml", System.Text.Encoding.UTF8)
        ' Retorno_WS stays empty until the service answers, so the Catch message shows an empty
        ' reply for any failure before the call.
        Dim Retorno_WS As String = ""
        Dim _sql As String
        Try
            Dim _Ds_Dados As New Xml.XmlDocument

            Dim n_Qtd_Lanctos_Totais_Icms As Long = 0
            Dim n_Qtd_Lanctos_Totais_Issqn As Long = 0
            ' Stays "0" unless the header view returns a row, in which case it becomes, for
            ' example, "QEMP_REDZ_57" for entry 57. Both totals loops reuse it as CHAVEORIGEM.
            Dim ws_Chave_Lcto As String = "0"

            frm_Principal.st_Status.Text = "Aguarde... Gerando Impressoras."
            Application.DoEvents()

            Loading_Inicia()

            _xtw.WriteStartDocument()

            _xtw.WriteStartElement("MIVORIOEMPRESARIAL")
            _xtw.WriteAttributeString("ID", "INTEGRACAO")
            _xtw.WriteAttributeString("VERSAO", "1.0")

            Dim _rsn As New ADODB.Recordset
            With _rsn
                .ActiveConnection = cnBanco
                ' 3 is the client-side cursor location. It makes RecordCount usable in the checks
                ' further down.
                .CursorLocation = 3
                _sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_REDUCAO_Z_IMPRESSORAS WHERE CD_LANCAMENTO = " & Cd_Lancamento
                .Open(_sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                _sql = String.Empty

                ' Only the first printer row is read, and there is no RecordCount check, so an
                ' empty result raises on field access and ends in the Catch handler.
                _xtw.WriteStartElement("IMPRESSORAFISCAL")

                _xtw.WriteElementString("CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario)
                _xtw.WriteElementString("CODIGOESTAB", _rsn("CD_FILIAL_MIVORIO").Value)
                _xtw.WriteElementString("CODIGOIMPRESSORAFISCAL", _rsn("CD_IMPRESSORA").Value)
                ' Mid caps the description at 50 characters and the serial number at 20. Shorter
                ' values pass through unchanged.
                _xtw.WriteElementString("DESCRIMPRESSORAFISCAL", Mid(_rsn("DS_IMPRESSORA").Value, 1, 50))
                _xtw.WriteElementString("NUMEROSERIE", Mid(_rsn("NR_SERIE").Value, 1, 20))
                ' The type, the model code "2D" and the two "0" flags are fixed values and do not
                ' depend on the row.
                _xtw.WriteElementString("TIPOIMPRESSORAFISCAL", "2D")

                _xtw.WriteElementString("INCREMENTOREDUCAOZ", "0")
                _xtw.WriteElementString("DETALHAFORMAPGTO", "0")

                _xtw.WriteElementString("NRCAIXA", _rsn("NR_CAIXA").Value)
                _xtw.WriteElementString("CDMODELO", "2D")

                _xtw.WriteEndElement()

                .Close()
            End With
            _rsn = Nothing

            frm_Principal.st_Status.Text = "Aguarde... Gerando dados da Redução Z."
            Application.DoEvents()

            Dim _rs_Red_Z As New ADODB.Recordset
            With _rs_Red_Z
                .ActiveConnection = cnBanco
                .CursorLocation = 3
                _sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_REDUCAO_Z WHERE CD_LANCAMENTO = " & Cd_Lancamento
                .Open(_sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                _sql = String.Empty

                ' The REDUCAO_Z element is written only when the view returns rows, and only the
                ' first row is used.
                If _rs_Red_Z.RecordCount > 0 Then

                    ws_Chave_Lcto = "QEMP_REDZ_" & _rs_Red_Z("CD_LANCAMENTO").Value

                    _xtw.WriteStartElement("REDUCAO_Z") 'Inicia TAG REDUCAO_Z

                    _xtw.WriteElementString("CHAVEORIGEM", ws_Chave_Lcto)

                    _xtw.WriteElementString("CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario)
                    _xtw.WriteElementString("CODIGOESTAB", _rs_Red_Z("CD_FILIAL_MIVORIO").Value)

                    _xtw.WriteElementString("CODIGOIMPRESSORAFISCAL", _rs_Red_Z("CD_IMPRESSORA").Value)
                    _xtw.WriteElementString("DATALCTOFIS", _rs_Red_Z("DT_MOVIMENTO").Value)
                    _xtw.WriteElementString("CUPOMINICIAL", _rs_Red_Z("NR_DOCUMENTO_INICIAL").Value)
                    _xtw.WriteElementString("CUPOMFINAL", _rs_Red_Z("NR_DOCUMENTO_FINAL").Value)
                    _xtw.WriteElementString("CONTADORREDUCAOZ", _rs_Red_Z("NR_CONTADOR_REDUCAO_Z").Value)
                    _xtw.WriteElementString("CONTADORREINICIOOPERACAO", _rs_Red_Z("NR_CONTADOR_REINICIO").Value)

                    ' Each amount is converted with CDbl, so a null column raises and goes to the
                    ' Catch. Format "0.00" uses the current culture's decimal mark and no
                    ' thousands separator. Replace then turns a comma into a dot, e.g. 1234.5
                    ' gives "1234,50" and then "1234.50", so the output is the same whatever the
                    ' regional settings.
                    _xtw.WriteElementString("TOTALBRUTO", Replace(Format(CDbl(_rs_Red_Z("VL_TOTAL_BRUTO").Value), "0.00"), ",", "."))

                    _xtw.WriteElementString("TOTALGERAL", Replace(Format(CDbl(_rs_Red_Z("VL_TOTAL_GERAL").Value), "0.00"), ",", "."))
                    _xtw.WriteElementString("VENDALIQUIDA", Replace(Format(CDbl(_rs_Red_Z("VL_VENDA_LIQUIDA").Value), "0.00"), ",", "."))

                    _xtw.WriteElementString("VALORSUBTRIBUTICMS", Replace(Format(CDbl(_rs_Red_Z("VL_ICMS_SUBSTITUICAO_TRIBUTARIA").Value), "0.00"), ",", "."))
                    _xtw.WriteElementString("VALORISENTOICMS", Replace(Format(CDbl(_rs_Red_Z("VL_ICMS_ISENTO").Value), "0.00"), ",", "."))
                    _xtw.WriteElementString("VALORNAOINCIDENCIAICMS", Replace(Format(CDbl(_rs_Red_Z("VL_ICMS_NAO_INCIDENCIA").Value), "0.00"), ",", "."))
                    _xtw.WriteElementString("VALORCANCELADOICMS", Replace(Format(CDbl(_rs_Red_Z("VL_ICMS_CANCELADO").Value), "0.00"), ",", "."))
                    _xtw.WriteElementString("VALORDESCONTOICMS", Replace(Format(CDbl(_rs_Red_Z("VL_ICMS_DESCONTO").Value), "0.00"), ",", "."))
                    _xtw.WriteElementString("VALORACRESCIMOICMS", Replace(Format(CDbl(_rs_Red_Z("VL_ICMS_ACRESCIMO").Value), "0.00"), ",", "."))

                    _xtw.WriteElementString("VALORSUBTRIBUTISSQN", Replace(Format(CDbl(_rs_Red_Z("VL_ISSQN_SUBSTITUICAO_TRIBUTARIA").Value), "0.00"), ",", "."))
                    _xtw.WriteElementString("VALORISENTOISSQN", Replace(Format(CDbl(_rs_Red_Z("VL_ISSQN_ISENTO").Value), "0.00"), ",", "."))
                    _xtw.WriteElementString("VALORNAOINCIDENCIAISSQN", Replace(Format(CDbl(_rs_Red_Z("VL_ISSQN_NAO_ICIDENCIA").Value), "0.00"), ",", "."))
                    _xtw.WriteElementString("VALORCANCELADOISSQN", Replace(Format(CDbl(_rs_Red_Z("VL_ISSQN_CANCELADO").Value), "0.00"), ",", "."))
                    _xtw.WriteElementString("VALORDESCONTOISSQN", Replace(Format(CDbl(_rs_Red_Z("VL_ISSQN_DESCONTO").Value), "0.00"), ",", "."))
                    _xtw.WriteElementString("VALORACRESCIMOISSQN", Replace(Format(CDbl(_rs_Red_Z("VL_ISSQN_ACRESCIMO").Value), "0.00"), ",", "."))

                    _xtw.WriteElementString("OPNAOFIS", Replace(Format(CDbl(_rs_Red_Z("VL_TOTAL_OPERACAO_NAO_FISCAIS").Value), "0.00"), ",", "."))
                    _xtw.WriteElementString("OPNAOFISCANC", Replace(Format(CDbl(_rs_Red_Z("VL_TOTAL_OPERACAO_NAO_FISCAIS_CANCELADAS").Value), "0.00"), ",", "."))
                    _xtw.WriteElementString("OPNAOFISDESC", Replace(Format(CDbl(_rs_Red_Z("VL_TOTAL_OPERACAO_NAO_FISCAIS_DESCONTOS").Value), "0.00"), ",", "."))
                    _xtw.WriteElementString("OPNAOFISACRES", Replace(Format(CDbl(_rs_Red_Z("VL_TOTAL_OPERACAO_NAO_FISCAIS_ACRESCIMOS").Value), "0.00"), ",", "."))

                    _xtw.WriteElementString("TOTALIOF", Replace(Format(CDbl(_rs_Red_Z("VL_TOTAL_OPERACAO_NAO_FISCAIS_IOF").Value), "0.00"), ",", "."))

                    ' DS_OBS is the only field checked for null. A null observation becomes an
                    ' empty OBSERVREDUCAOZ element instead of an error.
                    If Not IsDBNull(_rs_Red_Z("DS_OBS").Value) Then
                        _xtw.WriteElementString("OBSERVREDUCAOZ", _rs_Red_Z("DS_OBS").Value)
                    Else
                        _xtw.WriteElementString("OBSERVREDUCAOZ", "")
                    End If


                    _xtw.WriteEndElement() 'Finaliza TAG REDUCAO_Z
                End If


                .Close()
            End With
            _rs_Red_Z = Nothing

            frm_Principal.st_Status.Text = "Aguarde... Gerando dados da Redução Z Totais ICMS."
            Application.DoEvents()

            Dim _rs_Red_Z_Totais_Icms As New ADODB.Recordset
            With _rs_Red_Z_Totais_Icms
                .ActiveConnection = cnBanco
                .CursorLocation = 3
                _sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_REDUCAO_Z_TOTAIS_ICMS WHERE CD_LANCAMENTO = " & Cd_Lancamento
                .Open(_sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                _sql = String.Empty
                ' Each row becomes its own REDUCAOZTOTAISICMS wrapper containing one TOTAISICMS.
                ' The ITEM attribute numbers the wrappers 1, 2, 3… in row order. No rows means no
                ' elements are written.
                If _rs_Red_Z_Totais_Icms.RecordCount > 0 Then
                    _rs_Red_Z_Totais_Icms.MoveFirst()

                    While Not _rs_Red_Z_Totais_Icms.EOF

                        n_Qtd_Lanctos_Totais_Icms += 1

                        _xtw.WriteStartElement("REDUCAOZTOTAISICMS") 'Inicia TAG REDUCAOZTOTAISICMS
                        ' The Long counter is converted to a string for the attribute.
                        _xtw.WriteAttributeString("ITEM", n_Qtd_Lanctos_Totais_Icms)

                        _xtw.WriteStartElement("TOTAISICMS") 'Inicia TAG TOTAISICMS

                        _xtw.WriteElementString("CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario)
                        _xtw.WriteElementString("CHAVEORIGEM", ws_Chave_Lcto)

                        ' The rate uses the same two-decimal, dot-separated format, e.g. 18
                        ' becomes "18.00".
                        _xtw.WriteElementString("ALIQICMS", Replace(Format(CDbl(_rs_Red_Z_Totais_Icms("NR_ALIQUOTA").Value), "0.00"), ",", "."))
                        _xtw.WriteElementString("BASECALCULOICMS", Replace(Format(CDbl(_rs_Red_Z_Totais_Icms("VL_BASE_ICMS").Value), "0.00"), ",", "."))
                        _xtw.WriteElementString("VALORICMS", Replace(Format(CDbl(_rs_Red_Z_Totais_Icms("VL_ICMS").Value), "0.00"), ",", "."))

                        _xtw.WriteEndElement() 'Finaliza TAG TOTAISICMS
                        _xtw.WriteEndElement() 'Finaliza TAG REDUCAOZTOTAISICMS

                        _rs_Red_Z_Totais_Icms.MoveNext()
                    End While
                End If

                .Close()
            End With
            ' The counter is reset after the loop. The ISSQN block keeps its own separate counter,
            ' so its ITEM numbering also starts at 1.
            n_Qtd_Lanctos_Totais_Icms = 0
            _rs_Red_Z_Totais_Icms = Nothing

            frm_Principal.st_Status.Text = "Aguarde... Gerando dados da Redução Z Totais ISSQN."
            Application.DoEvents()

            Dim _rs_Red_Z_Totais_Issqn As New ADODB.Recordset
            With _rs_Red_Z_Totais_Issqn
                .ActiveConnection = cnBanco
                .CursorLocation = 3
                _sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_REDUCAO_Z_TOTAIS_ISSQN WHERE CD_LANCAMENTO = " & Cd_Lancamento
                .Open(_sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                _sql = String.Empty

                ' Same structure as the ICMS loop, producing REDUCAOZTOTAISISSQN/TOTAISISSQN pairs
                ' numbered by ITEM.
                If _rs_Red_Z_Totais_Issqn.RecordCount > 0 Then
                    _rs_Red_Z_Totais_Issqn.MoveFirst()

                    While Not _rs_Red_Z_Totais_Issqn.EOF

                        n_Qtd_Lanctos_Totais_Issqn += 1

                        _xtw.WriteStartElement("REDUCAOZTOTAISISSQN") 'Inicia TAG REDUCAOZTOTAISISSQN
                        _xtw.WriteAttributeString("ITEM", n_Qtd_Lanctos_Totais_Issqn)

                        _xtw.WriteStartElement("TOTAISISSQN") 'Inicia TAG TOTAISISSQN

                        _xtw.WriteElementString("CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario)
                        _xtw.WriteElementString("CHAVEORIGEM", ws_Chave_Lcto)

                        _xtw.WriteElementString("ALIQISSQN", Replace(Format(CDbl(_rs_Red_Z_Totais_Issqn("NR_ALIQUOTA").Value), "0.00"), ",", "."))
                        _xtw.WriteElementString("BASECALCULOISSQN", Replace(Format(CDbl(_rs_Red_Z_Totais_Issqn("VL_BASE_CALCULO").Value), "0.00"), ",", "."))
                        _xtw.WriteElementString("VALORISSQN", Replace(Format(CDbl(_rs_Red_Z_Totais_Issqn("VL_ISSQN").Value), "0.00"), ",", "."))

                        _xtw.WriteEndElement() 'Finaliza TAG TOTAISISSQN
                        _xtw.WriteEndElement() 'Finaliza TAG REDUCAOZTOTAISISSQN

                        _rs_Red_Z_Totais_Issqn.MoveNext()
                    End While
                End If

                .Close()
            End With
            n_Qtd_Lanctos_Totais_Issqn = 0
            _rs_Red_Z_Totais_Issqn = Nothing

            ' Closes the root MIVORIOEMPRESARIAL element opened before the printer block.
            _xtw.WriteEndElement() 'Finaliza TAG MIVORIOEMPRESARIAL

            ' Closing flushes and releases redz.xml. This has to happen before the file is opened
            ' again for reading below.
            _xtw.Close()

            Dim Xml_Str As String = ""

            'Abre o arquivo texto para leitura 
            Dim sr As IO.StreamReader = IO.File.OpenText(My.Application.Info.DirectoryPath & "\WsMivorio\redz.xml")

            'Lê todo o arquivo texto para a variável string 
            Xml_Str = sr.ReadToEnd()

            'Fecha o arquivo texto 
            sr.Close()

            Dim XmlDoc__1 As New Xml.XmlDocument

            ' The file text is parsed into a new document, and only its DocumentElement (the root)
            ' is handed to the service.
            XmlDoc__1.LoadXml(Xml_Str)

            Dim nod As XmlNode = XmlDoc__1.DocumentElement

            ' The DevToken from CodTkWs travels in the SOAP header. The endpoint is set from
            ' Ds_Endereco_WebService on every call.
            Dim ValidationSoapHeaderValue As New nMivorioTributario.ValidationSoapHeader
            ValidationSoapHeaderValue.DevToken = CodTkWs
            Dim request__2 As New nMivorioTributario.Integracao_Mivorio_Tributario
            request__2.ValidationSoapHeaderValue = ValidationSoapHeaderValue
            request__2.Url = Ds_Endereco_WebService

            frm_Principal.st_Status.Text = "Aguarde... Web Service."
            Application.DoEvents()

            Retorno_WS = request__2.Lancamentos_Reducao_Z(nod)

            ' Success is judged only by the first two characters of the reply. On success the key
            ' is taken as characters 20 to 39 with Mid; a reply shorter than 20 characters yields
            ' an empty key.
            If Mid(Retorno_WS, 1, 2) = "OK" Then

                If X_Exportacao_Unica Then
                    MsgBox("Dados do WebService Validados com Sucesso. Chave Lançamento Saídas:" & Mid(Retorno_WS, 20, 20), MsgBoxStyle.Information, My.Application.Info.Title)
                End If

                frm_Principal.st_Status.Text = "Aguarde... Gravando Chave"

                Dim _cmd As New ADODB.Command
                _cmd.ActiveConnection = cnBanco
                ' The key is bound as a 20-character varchar parameter, while the entry number is
                ' concatenated. Status 2 is written together with the key in a single statement.
                _cmd.CommandText = "UPDATE DBO.TBL_PDV_REDUCAO_Z SET CD_CHAVE_MIVORIO_TRIBUTARIO = ?" & _
                                   ", CD_STATUS_INTEGRACAO_MIVORIO = 2" & _
                                   " WHERE CD_LANCAMENTO = " & Cd_Lancamento
                _cmd.Parameters.Append(_cmd.CreateParameter("CD_CHAVE", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 20, Mid(Retorno_WS, 20, 20)))
                _cmd.Execute()

                ' Runs only after the UPDATE, with a where clause such as "CD_LANCAMENTO = 57",
                ' the table name and an empty third argument.
                GravarMD5(String.Format("CD_LANCAMENTO = {0}", Cd_Lancamento),
                          "TBL_PDV_REDUCAO_Z", "")

            Else
                ' On a non-OK reply nothing is written to the table. The full reply text is
                ' included in the message, and execution continues to "Pronto." and Loading_Fim.
                Trata_Erros("Falha no WebService de Lançamentos Fiscais Redução Z!" & vbNewLine & Retorno_WS, "", Nothing)
            End If

            frm_Principal.st_Status.Text = "Pronto."
            Application.DoEvents()

            Loading_Fim()

        Catch ex As Exception
            ' The writer is closed to release redz.xml, and any error from that Close is ignored.
            ' Loading_Fim is not called on this path, so the status bar keeps the last stage's
            ' text.
            Try
                _xtw.Close()
                _xtw = Nothing
            Catch ex2 As Exception

            End Try
            ' The message combines the exception text, this method's name obtained through
            ' reflection, and whatever Retorno_WS held when the error occurred.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name & vbNewLine & "Retorno WebService: " & Retorno_WS, "", Nothing)
        End Try
    End Sub

End Class

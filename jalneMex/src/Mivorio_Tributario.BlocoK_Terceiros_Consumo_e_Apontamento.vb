' Both public routines record SPED Block K data for one item: K255 consumption by third-party
' production orders, and K280 stock corrections. Each first calls GravarProdutoBlocoK. If
' IntegracaoWebService is false, it then writes the record to a Firebird table, using a
' select-then-INSERT-or-UPDATE on the record's key columns. If it is true, it loads a fixed XML
' file from the application folder and posts its root element to the SOAP method
' Lancamento_Inventario. Progress is shown through the shared st_Status label, and every failure
' is routed to Trata_Erros rather than thrown to the caller.
Imports System.IO

Partial Public Class Mivorio_Tributario

    ''' <summary>
    ''' Writes one K255 consumption record or sends the consumption XML, chosen by
    ''' IntegracaoWebService; the record is keyed by company, the production and consumption dates
    ''' (both taken from Dt_Lacto), the produced product and the consumed input.
    ''' </summary>
    Public Sub BlocoK_Ordem_Producao_Terceiros_Consumo(ByVal parametrosBlocoKConsumo As ParametrosBlocoKConsumo)
        Dim retorno_metodo As String = ""

        Dim produtoCriadoGravado As String = String.Empty
        Try
            Dim sSql As String = ""

            Dim Lote As New System.Xml.XmlDocument
            ' Runs before either branch, so the product is handled whether the data goes to
            ' Firebird or to the web service.
            GravarProdutoBlocoK(parametrosBlocoKConsumo, produtoCriadoGravado, False)

            Dim CodigoFilialMivorioTributario As String = "0"

            If parametrosBlocoKConsumo.IntegracaoWebService = False Then

                ' These five columns form the lookup key; the UPDATE below filters on the same
                ' five, so a matching row is overwritten instead of duplicated.
                sSql = "SELECT * FROM SPEDFISK255 " & _
                       "WHERE CODIGOEMPRESA = @CODIGOEMPRESA " & _
                       "AND DATAPRODUCAO = @DATAPRODUCAO " & _
                       "AND CODIGOPRODUTO = @CODIGOPRODUTO " & _
                       "AND DATACONSUMO = @DATACONSUMO " & _
                       "AND CODIGOINSUMO = @CODIGOINSUMO"

                Dim AdapterSPEDFISK255 As System.Data.Common.DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(sSql)
                AdicionarParametroConsultaBlocoK(AdapterSPEDFISK255.SelectCommand, "@CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario)
                AdicionarParametroConsultaBlocoK(AdapterSPEDFISK255.SelectCommand, "@DATAPRODUCAO", Format(parametrosBlocoKConsumo.IntegracaoConsumo.Dt_Lacto, "yyyy-MM-dd"))
                ' The select and the later command must apply the same code mapping, otherwise the
                ' lookup would miss the row the UPDATE targets and an INSERT would follow. When
                ' SaidaProdutoReferencia is true, both pass codes through
                ' Get_Codigo_Produto_Firebird.
                If parametrosBlocoKConsumo.SaidaProdutoReferencia = False Then
                    AdicionarParametroConsultaBlocoK(AdapterSPEDFISK255.SelectCommand, "@CODIGOPRODUTO", parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir)
                Else
                    AdicionarParametroConsultaBlocoK(AdapterSPEDFISK255.SelectCommand, "@CODIGOPRODUTO", Get_Codigo_Produto_Firebird(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir))
                End If
                AdicionarParametroConsultaBlocoK(AdapterSPEDFISK255.SelectCommand, "@DATACONSUMO", Format(parametrosBlocoKConsumo.IntegracaoConsumo.Dt_Lacto, "yyyy-MM-dd"))
                If parametrosBlocoKConsumo.SaidaProdutoReferencia = False Then
                    AdicionarParametroConsultaBlocoK(AdapterSPEDFISK255.SelectCommand, "@CODIGOINSUMO", parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Consumo)
                Else
                    AdicionarParametroConsultaBlocoK(AdapterSPEDFISK255.SelectCommand, "@CODIGOINSUMO", Get_Codigo_Produto_Firebird(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Consumo))
                End If

                Dim DtsSPEDFISK255 As DataSet = New DataSet()
                ' FillSchema gives the table its source columns even when Fill returns no rows, so
                ' TbSPEDFISK255 always carries a schema when it is handed to AdicionarParametro
                ' below.
                AdapterSPEDFISK255.FillSchema(DtsSPEDFISK255, SchemaType.Source, "SPEDFISK255")
                AdapterSPEDFISK255.Fill(DtsSPEDFISK255, "SPEDFISK255")
                Dim TbSPEDFISK255 As DataTable = DtsSPEDFISK255.Tables("SPEDFISK255")

                ' Zero rows found means INSERT, otherwise UPDATE. CODIGOESTAB is written but is
                ' not part of the key, so a row found for another establishment is updated with
                ' this one's code.
                If TbSPEDFISK255.Rows.Count <= 0 Then sSql = "INSERT INTO SPEDFISK255 (CODIGOEMPRESA,  DATAPRODUCAO,  CODIGOPRODUTO,  DATACONSUMO,  CODIGOINSUMO,  QUANTIDADE,  CODIGOINSUMOSUBSTITUIDO, CODIGOESTAB) " & _
                                                                                           "VALUES                 (@CODIGOEMPRESA, @DATAPRODUCAO, @CODIGOPRODUTO, @DATACONSUMO, @CODIGOINSUMO, @QUANTIDADE, @CODIGOINSUMOSUBSTITUIDO, @CODIGOESTAB) " _
                Else sSql = "UPDATE SPEDFISK255 SET " & _
                                                    "CODIGOEMPRESA = @CODIGOEMPRESA, " & _
                                                    "DATAPRODUCAO = @DATAPRODUCAO, " & _
                                                    "CODIGOPRODUTO = @CODIGOPRODUTO, " & _
                                                    "DATACONSUMO = @DATACONSUMO, " & _
                                                    "CODIGOINSUMO = @CODIGOINSUMO, " & _
                                                    "QUANTIDADE = @QUANTIDADE, " & _
                                                    "CODIGOINSUMOSUBSTITUIDO = @CODIGOINSUMOSUBSTITUIDO, " & _
                                                    "CODIGOESTAB = @CODIGOESTAB " & _
                                                    "WHERE CODIGOEMPRESA = @CODIGOEMPRESA " & _
                                                    "AND DATAPRODUCAO = @DATAPRODUCAO " & _
                                                    "AND CODIGOPRODUTO = @CODIGOPRODUTO " & _
                                                    "AND DATACONSUMO = @DATACONSUMO " & _
                                                    "AND CODIGOINSUMO = @CODIGOINSUMO"

                ' The INSERT or UPDATE text is chosen before the command is built, and both use
                ' the same parameter names, so one set of parameters serves either statement.
                Dim cmdSPEDFISK255 As System.Data.Common.DbCommand = ConexaoBancoDadosFireBird.CriarComando(sSql)
                ConexaoBancoDadosFireBird.AdicionarParametro(cmdSPEDFISK255, "@CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario, TbSPEDFISK255)
                ConexaoBancoDadosFireBird.AdicionarParametro(cmdSPEDFISK255, "@DATAPRODUCAO", Format(parametrosBlocoKConsumo.IntegracaoConsumo.Dt_Lacto, "yyyy-MM-dd"), TbSPEDFISK255)

                If parametrosBlocoKConsumo.SaidaProdutoReferencia = False Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdSPEDFISK255, "@CODIGOPRODUTO", parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir, TbSPEDFISK255)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdSPEDFISK255, "@CODIGOINSUMO", parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Consumo, TbSPEDFISK255)

                    ' A substitute code of zero or less is stored as NULL, so only a positive code
                    ' marks the input as a substitution.
                    If parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Substituto > 0 Then
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSPEDFISK255, "@CODIGOINSUMOSUBSTITUIDO", parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Substituto, TbSPEDFISK255)
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSPEDFISK255, "@CODIGOINSUMOSUBSTITUIDO", DBNull.Value, TbSPEDFISK255)
                    End If
                Else
                    ' CodigoFilialMivorioTributario is reused here as a scratch holder for each
                    ' mapped product code in turn; it is not the establishment value, which comes
                    ' from the parameters object.
                    CodigoFilialMivorioTributario = Get_Codigo_Produto_Firebird(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdSPEDFISK255, "@CODIGOPRODUTO", CodigoFilialMivorioTributario, TbSPEDFISK255)

                    CodigoFilialMivorioTributario = Get_Codigo_Produto_Firebird(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Consumo)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdSPEDFISK255, "@CODIGOINSUMO", CodigoFilialMivorioTributario, TbSPEDFISK255)

                    If parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Substituto > 0 Then
                        CodigoFilialMivorioTributario = Get_Codigo_Produto_Firebird(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Substituto)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSPEDFISK255, "@CODIGOINSUMOSUBSTITUIDO", CodigoFilialMivorioTributario, TbSPEDFISK255)
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSPEDFISK255, "@CODIGOINSUMOSUBSTITUIDO", DBNull.Value, TbSPEDFISK255)
                    End If
                End If

                ConexaoBancoDadosFireBird.AdicionarParametro(cmdSPEDFISK255, "@DATACONSUMO", Format(parametrosBlocoKConsumo.IntegracaoConsumo.Dt_Lacto, "yyyy-MM-dd"), TbSPEDFISK255)
                ' Replace turns the quantity into text and swaps a decimal comma for a dot. For
                ' example, 12.5 rendered as "12,5" under a comma-decimal culture is sent as
                ' "12.5".
                ConexaoBancoDadosFireBird.AdicionarParametro(cmdSPEDFISK255, "@QUANTIDADE", Replace(parametrosBlocoKConsumo.IntegracaoConsumo.Nr_Quantidade, ",", "."), TbSPEDFISK255)
                ConexaoBancoDadosFireBird.AdicionarParametro(cmdSPEDFISK255, "@CODIGOESTAB", parametrosBlocoKConsumo.CodigoFilialMivorioTributario, TbSPEDFISK255)
                ConexaoBancoDadosFireBird.ExecutarComando(cmdSPEDFISK255)
            End If

            ' The parameter values play no part in this branch; the payload is whatever the XML
            ' file on disk contains.
            If parametrosBlocoKConsumo.IntegracaoWebService = True Then
                Dim conteudo As String = ""

                ' The file path is fixed relative to the executable folder; if the file is missing
                ' or unreadable, the exception lands in the Catch below.
                Dim xmlFile As StreamReader = File.OpenText(My.Application.Info.DirectoryPath & "\WsMivorio\blocoKordemprodtercon.xml")

                'Read the stream to a string
                conteudo = xmlFile.ReadToEnd
                xmlFile.Close()
                Dim d As New System.Xml.XmlDocument
                d.LoadXml(conteudo)
                Dim xn2 As System.Xml.XmlNode
                xn2 = d.DocumentElement


                ' The service checks the token carried in this SOAP header; the endpoint URL is
                ' taken from configuration, not from the proxy's default.
                Dim dsValid As New nMivorioTributario.ValidationSoapHeader
                dsValid.DevToken = Variaveis.CodTkWs

                Dim ws As New nMivorioTributario.Integracao_Mivorio_Tributario

                ws.ValidationSoapHeaderValue = dsValid
                ws.Url = Variaveis.Ds_Endereco_WebService

                ' DoEvents lets the status label repaint before the blocking web service call
                ' freezes the UI thread.
                st_Status.Text = "Aguarde... Web Service."
                Application.DoEvents()

                retorno_metodo = ws.Lancamento_Inventario(xn2)

                ' Success is judged only by the reply starting with "OK"; any other reply,
                ' including an empty one, goes to Trata_Erros.
                If Mid(retorno_metodo, 1, 2) = "OK" Then

                    If parametrosBlocoKConsumo.ExportacaoUnica Then
                        ' Appends up to 20 characters of the reply starting at character 20. When
                        ' ExportacaoUnica is false, success shows no message box.
                        MsgBox("Dados do WebService Validados com Sucesso." & Mid(retorno_metodo, 20, 20), MsgBoxStyle.Information, My.Application.Info.Title)
                    End If
                Else
                    Trata_Erros("Falha no WebService de Pessoa Conta Ctb.!" & Chr(13) & Chr(10) & retorno_metodo, "frm_Integracao_WS_Mivorio_Tributario")
                End If
            End If

            ' Reached on every path that does not throw, including after a web service reply that
            ' was not "OK".
            st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch ex As Exception
            ' retorno_metodo is still empty if the failure happened before the web service
            ' answered, so the report then shows a blank reply. GetCurrentMethod names this
            ' routine in the log.
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name & Chr(13) & Chr(10) & "Retorno WebService: " & retorno_metodo, "frm_Integracao_WS_Mivorio_Tributario")
        End Try
    End Sub

    ''' <summary>
    ''' Writes one K280 stock-correction record or sends the matching XML, following the same flow
    ''' as the K255 routine but keyed by company, establishment, correction sequence and posting
    ''' date.
    ''' </summary>
    Public Sub BlocoKEstoqueApontamento(ByVal parametrosBlocoKConsumo As ParametrosBlocoKConsumo)
        Dim retorno_metodo As String = ""
        Dim produtoCriadoGravado As String = String.Empty
        Try
            Dim sSql As String = ""
            Dim Lote As New System.Xml.XmlDocument

            GravarProdutoBlocoK(parametrosBlocoKConsumo, produtoCriadoGravado, False)

            If parametrosBlocoKConsumo.IntegracaoWebService = False Then
                ' Unlike K255, the establishment is part of the key here, so the same sequence and
                ' date can exist once per establishment.
                sSql = "SELECT * FROM SPEDFISK280 " & _
                       "WHERE CODIGOEMPRESA = @CODIGOEMPRESA " & _
                       "AND CODIGOESTAB = @CODIGOESTAB " & _
                       "AND SEQK280 = @SEQK280 " & _
                       "AND DATALCTOFIS = @DATALCTOFIS"

                Dim AdapterSPEDFISK280 As System.Data.Common.DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(sSql)
                AdicionarParametroConsultaBlocoK(AdapterSPEDFISK280.SelectCommand, "@CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario)
                AdicionarParametroConsultaBlocoK(AdapterSPEDFISK280.SelectCommand, "@CODIGOESTAB", parametrosBlocoKConsumo.CodigoFilialMivorioTributario)
                ' The sequence key SEQK280 is taken from CodigoCorrecao, so two corrections with
                ' the same code, date and establishment overwrite each other.
                AdicionarParametroConsultaBlocoK(AdapterSPEDFISK280.SelectCommand, "@SEQK280", parametrosBlocoKConsumo.IntegracaoConsumo.CodigoCorrecao)
                AdicionarParametroConsultaBlocoK(AdapterSPEDFISK280.SelectCommand, "@DATALCTOFIS", Format(parametrosBlocoKConsumo.IntegracaoConsumo.Dt_Lacto, "yyyy-MM-dd"))

                Dim DtsSPEDFISK280 As DataSet = New DataSet()
                AdapterSPEDFISK280.FillSchema(DtsSPEDFISK280, SchemaType.Source, "SPEDFISK280")
                AdapterSPEDFISK280.Fill(DtsSPEDFISK280, "SPEDFISK280")
                Dim TbSPEDFISK280 As DataTable = DtsSPEDFISK280.Tables("SPEDFISK280")


                ' Same rule as K255: no matching row means INSERT, otherwise UPDATE of every
                ' column, key columns included, with identical values.
                If TbSPEDFISK280.Rows.Count <= 0 Then
                    sSql = "INSERT INTO SPEDFISK280 (CODIGOEMPRESA,  DATALCTOFIS,  DATAESTOQUE,  INDICADORESTOQUE,  CODIGOPRODUTO, CODIGOPESSOA, CODIGOESTAB, QTDCORRECAOPOS, QTDCORRECAONEG, SEQK280) " & _
                           "VALUES                 (@CODIGOEMPRESA,  @DATALCTOFIS, @DATAESTOQUE, @INDICADORESTOQUE, @CODIGOPRODUTO, @CODIGOPESSOA, @CODIGOESTAB, @QTDCORRECAOPOS, @QTDCORRECAONEG, @SEQK280) "
                Else
                    sSql = "UPDATE SPEDFISK280 SET " & _
                                                   "CODIGOEMPRESA = @CODIGOEMPRESA, " & _
                                                   "DATALCTOFIS = @DATALCTOFIS, " & _
                                                   "DATAESTOQUE = @DATAESTOQUE, " & _
                                                   "INDICADORESTOQUE = @INDICADORESTOQUE, " & _
                                                   "CODIGOPRODUTO = @CODIGOPRODUTO, " & _
                                                   "CODIGOPESSOA = @CODIGOPESSOA, " & _
                                                   "QTDCORRECAOPOS = @QTDCORRECAOPOS, " & _
                                                   "QTDCORRECAONEG = @QTDCORRECAONEG, " & _
                                                   "SEQK280 = @SEQK280, " & _
                                                   "CODIGOESTAB = @CODIGOESTAB " & _
                                                   "WHERE CODIGOEMPRESA = @CODIGOEMPRESA " & _
                                                   "AND CODIGOESTAB = @CODIGOESTAB " & _
                                                   "AND SEQK280 = @SEQK280 " & _
                                                   "AND DATALCTOFIS = @DATALCTOFIS"
                End If

                Dim cmdSPEDFISK280 As System.Data.Common.DbCommand = ConexaoBancoDadosFireBird.CriarComando(sSql)
                ConexaoBancoDadosFireBird.AdicionarParametro(cmdSPEDFISK280, "@CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario, TbSPEDFISK280)
                ConexaoBancoDadosFireBird.AdicionarParametro(cmdSPEDFISK280, "@DATALCTOFIS", Format(parametrosBlocoKConsumo.IntegracaoConsumo.Dt_Lacto, "yyyy-MM-dd"), TbSPEDFISK280)
                ' The posting date comes from Dt_Lacto and the stock date from Dt_Lacto_Fim, so a
                ' correction posted in one period can refer to stock at another date.
                ConexaoBancoDadosFireBird.AdicionarParametro(cmdSPEDFISK280, "@DATAESTOQUE", Format(parametrosBlocoKConsumo.IntegracaoConsumo.Dt_Lacto_Fim, "yyyy-MM-dd"), TbSPEDFISK280)
                ConexaoBancoDadosFireBird.AdicionarParametro(cmdSPEDFISK280, "@INDICADORESTOQUE", parametrosBlocoKConsumo.IntegracaoConsumo.TipoEstoque, TbSPEDFISK280)

                If parametrosBlocoKConsumo.SaidaProdutoReferencia = False Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdSPEDFISK280, "@CODIGOPRODUTO", parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir, TbSPEDFISK280)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdSPEDFISK280, "@CODIGOPRODUTO", Get_Codigo_Produto_Firebird(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir), TbSPEDFISK280)
                End If

                ' An owner code of zero is stored as NULL; any other value, negatives included, is
                ' written as given.
                If parametrosBlocoKConsumo.IntegracaoConsumo.CodigoProprietario = 0 Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdSPEDFISK280, "@CODIGOPESSOA", DBNull.Value, TbSPEDFISK280)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmdSPEDFISK280, "@CODIGOPESSOA", parametrosBlocoKConsumo.IntegracaoConsumo.CodigoProprietario, TbSPEDFISK280)
                End If

                ConexaoBancoDadosFireBird.AdicionarParametro(cmdSPEDFISK280, "@CODIGOESTAB", parametrosBlocoKConsumo.CodigoFilialMivorioTributario, TbSPEDFISK280)
                ' The positive and negative correction quantities are passed as they are, with no
                ' comma-to-dot replacement as in K255, so their formatting is left to the
                ' provider.
                ConexaoBancoDadosFireBird.AdicionarParametro(cmdSPEDFISK280, "@QTDCORRECAOPOS", parametrosBlocoKConsumo.IntegracaoConsumo.QuantidadeCorrecaoPositiva, TbSPEDFISK280)
                ConexaoBancoDadosFireBird.AdicionarParametro(cmdSPEDFISK280, "@QTDCORRECAONEG", parametrosBlocoKConsumo.IntegracaoConsumo.QuantidadeCorrecaoNegativa, TbSPEDFISK280)
                ConexaoBancoDadosFireBird.AdicionarParametro(cmdSPEDFISK280, "@SEQK280", parametrosBlocoKConsumo.IntegracaoConsumo.CodigoCorrecao, TbSPEDFISK280)

                ConexaoBancoDadosFireBird.ExecutarComando(cmdSPEDFISK280)
            End If

            If parametrosBlocoKConsumo.IntegracaoWebService = True Then
                Dim conteudo As String = ""

                ' Uses a different XML file from the K255 routine but calls the same service
                ' method, Lancamento_Inventario.
                Dim xmlFile As StreamReader = File.OpenText(My.Application.Info.DirectoryPath & "\WsMivorio\blocoKordemprodcon.xml")

                'Read the stream to a string
                conteudo = xmlFile.ReadToEnd
                xmlFile.Close()

                Dim d As New System.Xml.XmlDocument
                d.LoadXml(conteudo)
                Dim xn2 As System.Xml.XmlNode
                xn2 = d.DocumentElement


                Dim dsValid As New nMivorioTributario.ValidationSoapHeader
                dsValid.DevToken = Variaveis.CodTkWs

                Dim ws As New nMivorioTributario.Integracao_Mivorio_Tributario

                ws.ValidationSoapHeaderValue = dsValid
                ws.Url = Variaveis.Ds_Endereco_WebService

                st_Status.Text = "Aguarde... Web Service."
                Application.DoEvents()

                retorno_metodo = ws.Lancamento_Inventario(xn2)

                If Mid(retorno_metodo, 1, 2) = "OK" Then

                    If parametrosBlocoKConsumo.ExportacaoUnica Then
                        MsgBox("Dados do WebService Validados com Sucesso." & Mid(retorno_metodo, 20, 20), MsgBoxStyle.Information, My.Application.Info.Title)
                    End If
                Else
                    Trata_Erros("Falha no WebService de Pessoa Conta Ctb.!" & Chr(13) & Chr(10) & retorno_metodo, "frm_Integracao_WS_Mivorio_Tributario")
                End If
            End If

            st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch ex As Exception
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name & Chr(13) & Chr(10) & "Retorno WebService: " & retorno_metodo, "frm_Integracao_WS_Mivorio_Tributario")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the parameter through the command's own CreateParameter, so it matches whatever
    ''' provider produced the adapter's SelectCommand. Only the name and value are set, and the type
    ''' is left for the provider to infer from the value.
    ''' </summary>
    Private Shared Sub AdicionarParametroConsultaBlocoK(ByVal comando As System.Data.Common.DbCommand, ByVal nome As String, ByVal valor As Object)
        Dim parametro As System.Data.Common.DbParameter = comando.CreateParameter()
        parametro.ParameterName = nome
        parametro.Value = valor
        comando.Parameters.Add(parametro)
    End Sub

End Class

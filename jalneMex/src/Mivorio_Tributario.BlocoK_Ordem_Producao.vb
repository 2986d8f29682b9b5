' Writes production-order records either into local Firebird tables or to a SOAP web service, for
' three kinds of record: orders (SPEDFISK230), the inputs an order consumes (SPEDFISK235) and
' production of a product on a date (SPEDFISK250). Each public method first calls
' GravarProdutoBlocoK, then takes one of two paths chosen by IntegracaoWebService. On the database
' path it selects the row matching the record's key, runs an INSERT when none exists or an UPDATE
' otherwise, and binds the values as parameters through Variaveis.ConexaoBancoDadosFireBird. On
' the web service path it loads an XML template file and sends its root element to
' Lancamento_Inventario. All three share the connection, company code, token, service address and
' status label held in Variaveis, and report exceptions and non-OK service replies through
' Trata_Erros instead of throwing.
Partial Public Class Mivorio_Tributario

    ''' <summary>
    ''' The SPEDFISK230 key is company, order code and product code, so calling this twice for the
    ''' same order and product overwrites the dates and quantity rather than adding a second row;
    ''' integrarProdutoPorReferencia is only forwarded to GravarProdutoBlocoK.
    ''' </summary>
    Public Sub BlocoK_Ordem_Producao(ByVal parametrosBlocoKConsumo As ParametrosBlocoKConsumo, Optional ByVal integrarProdutoPorReferencia As Boolean = False)
        ' Declared outside the Try so the Catch can append the service reply; it is still empty
        ' when the failure happens before the service call, which includes every failure on the
        ' database path.
        Dim retorno As [String] = ""
        Dim msgErroProd As String = String.Empty

        Try

            Dim sql As [String] = ""
            Dim xmlEnviar As New Xml.XmlDocument

            ' Runs on both paths, before anything is written or sent.
            GravarProdutoBlocoK(parametrosBlocoKConsumo, msgErroProd, integrarProdutoPorReferencia)

            Dim CodMercadoria As String = "0"

            ' This block and the one below test the same flag, so exactly one path runs: False
            ' writes only to the local database, True only calls the web service.
            If parametrosBlocoKConsumo.IntegracaoWebService = False Then

                ' With SaidaProdutoReferencia the incoming material code is translated by
                ' Get_Codigo_Produto_Firebird, otherwise it is used as given; the parameter bound
                ' further down follows the same choice, so the SELECT and the UPDATE use the same
                ' key.
                If parametrosBlocoKConsumo.SaidaProdutoReferencia = False Then
                    ' The order code is quoted with each apostrophe doubled, so A'1 becomes
                    ' 'A''1', while company and product codes are placed unquoted, as numbers.
                    sql = String.Format("SELECT * FROM SPEDFISK230 WHERE CODIGOEMPRESA = {0} AND CODIGOORDEMPRODUCAO = '{1}' AND CODIGOPRODUTO = {2}",
                                        Variaveis.Codigo_Empresa_Mivorio_Tributario, Replace(CStr(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Ordem_Producao), "'", "''"), parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir)
                Else

                    sql = String.Format("SELECT * FROM SPEDFISK230 WHERE CODIGOEMPRESA = {0} AND CODIGOORDEMPRODUCAO = '{1}' AND CODIGOPRODUTO = {2}",
                                        Variaveis.Codigo_Empresa_Mivorio_Tributario, Replace(CStr(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Ordem_Producao), "'", "''"), Funcoes_Firebird.Get_Codigo_Produto_Firebird(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir))
                End If

                Dim Cmd As Data.Common.DbDataAdapter
                Cmd = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(sql)
                Dim dataSet As New System.Data.DataSet()

                ' FillSchema loads the column definitions from the source first, so the table
                ' exists with its columns even when no row matches; that table is handed to every
                ' AdicionarParametro call.
                Cmd.FillSchema(dataSet, Data.SchemaType.Source, "SPEDFISK230")
                Cmd.Fill(dataSet, "SPEDFISK230")

                Dim dataRow As System.Data.DataTable
                dataRow = dataSet.Tables("SPEDFISK230")

                ' No matching row means INSERT; one or more rows means UPDATE of the rows with
                ' that key.
                If dataRow.Rows.Count <= 0 Then
                    sql = "INSERT INTO SPEDFISK230 (CODIGOEMPRESA,  CODIGOORDEMPRODUCAO,  CODIGOPRODUTO,  DATAINICIOORDEMPRODUCAO,  DATAFIMORDEMPRODUCAO,  QUANTIDADE, CODIGOESTAB, DATALCTOFIS) VALUES " &
                                "                (@CODIGOEMPRESA, @CODIGOORDEMPRODUCAO, @CODIGOPRODUTO, @DATAINICIOORDEMPRODUCAO, @DATAFIMORDEMPRODUCAO, @QUANTIDADE, @CODIGOESTAB, @DATALCTOFIS) "
                Else
                    ' The key columns are set to the same values the WHERE matches, so the key
                    ' never changes and only the dates, quantity and establishment are really
                    ' updated.
                    sql = "UPDATE SPEDFISK230 SET CODIGOEMPRESA = @CODIGOEMPRESA, CODIGOORDEMPRODUCAO = @CODIGOORDEMPRODUCAO, CODIGOPRODUTO = @CODIGOPRODUTO, DATAINICIOORDEMPRODUCAO = @DATAINICIOORDEMPRODUCAO, DATAFIMORDEMPRODUCAO = @DATAFIMORDEMPRODUCAO, DATALCTOFIS = @DATALCTOFIS, QUANTIDADE = @QUANTIDADE, CODIGOESTAB = @CODIGOESTAB " &
                                "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CODIGOORDEMPRODUCAO = @CODIGOORDEMPRODUCAO AND CODIGOPRODUTO = @CODIGOPRODUTO"
                End If
                Dim cmdInsert = Variaveis.ConexaoBancoDadosFireBird.CriarComando(sql)

                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario, dataRow)
                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@CODIGOORDEMPRODUCAO", parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Ordem_Producao, dataRow)
                If parametrosBlocoKConsumo.SaidaProdutoReferencia = False Then
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@CODIGOPRODUTO", parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir, dataRow)
                Else
                    ' Looked up with the same input as the SELECT above, so the stored code equals
                    ' the code that was searched for.
                    CodMercadoria = Funcoes_Firebird.Get_Codigo_Produto_Firebird(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir)
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@CODIGOPRODUTO", CodMercadoria, dataRow)
                End If
                ' Dates are passed as yyyy-MM-dd text rather than as date values.
                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@DATAINICIOORDEMPRODUCAO", Format(parametrosBlocoKConsumo.IntegracaoConsumo.Dt_Lacto, "yyyy-MM-dd"), dataRow)
                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@DATAFIMORDEMPRODUCAO", Format(parametrosBlocoKConsumo.IntegracaoConsumo.Dt_Lacto_Fim, "yyyy-MM-dd"), dataRow)
                ' DATALCTOFIS comes from DataEmissao here, whereas the consumption method fills it
                ' from Dt_Lacto.
                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@DATALCTOFIS", Format(parametrosBlocoKConsumo.IntegracaoConsumo.DataEmissao, "yyyy-MM-dd"), dataRow)
                ' The decimal comma becomes a point, so 12,5 is sent as 12.5.
                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@QUANTIDADE", Replace(parametrosBlocoKConsumo.IntegracaoConsumo.Nr_Quantidade, ",", "."), dataRow)
                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@CODIGOESTAB", parametrosBlocoKConsumo.CodigoFilialMivorioTributario, dataRow)
                Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(cmdInsert)
            End If

            If parametrosBlocoKConsumo.IntegracaoWebService = True Then
                Dim TextoXmlEnvio As String = ""
                ' The template is read from the WsMivorio folder under the application directory.
                ' A missing or malformed file raises an exception that the Catch reports.
                Dim File As System.IO.StreamReader = System.IO.File.OpenText(My.Application.Info.DirectoryPath & "\WsMivorio\blocoKordemprod.xml")
                TextoXmlEnvio = File.ReadToEnd
                File.Close()

                Dim xml As Xml.XmlDocument = New Xml.XmlDocument
                xml.LoadXml(TextoXmlEnvio)

                Dim xNode As Xml.XmlNode
                xNode = xml.DocumentElement

                ' The token from Variaveis.CodTkWs travels in the SOAP header, and the Url
                ' assignment points the proxy at Variaveis.Ds_Endereco_WebService; both are set
                ' before Lancamento_Inventario is called.
                Dim ValidationHeader As New nMivorioTributario.ValidationSoapHeader
                ValidationHeader.DevToken = Variaveis.CodTkWs

                Dim service As New nMivorioTributario.Integracao_Mivorio_Tributario
                service.ValidationSoapHeaderValue = ValidationHeader
                service.Url = Variaveis.Ds_Endereco_WebService
                ' The label is changed and DoEvents lets the form repaint before the blocking
                ' service call.
                Variaveis.st_Status.Text = "Aguarde... Web Service."
                Application.DoEvents()
                ' Only the root element is passed; all three methods call the same
                ' Lancamento_Inventario operation, each with its own template file.
                retorno = service.Lancamento_Inventario(xNode)
                ' Success is judged by the first two characters: a reply starting with OK counts
                ' as success, anything else, including an empty reply, goes to Trata_Erros.
                If Mid(retorno, 1, 2) = "OK" Then
                    If parametrosBlocoKConsumo.ExportacaoUnica = True Then
                        ' The message appears only for a single export; Mid(retorno, 20, 20)
                        ' appends characters 20 to 39 of the reply, or fewer or none when the
                        ' reply is shorter.
                        MsgBox("Dados do WebService Validados com Sucesso." & Mid(retorno, 20, 20), vbInformation, My.Application.Info.Title)
                    End If
                Else
                    ' Execution continues after the report and still sets the status to Pronto,
                    ' unlike BlocoK_Ordem_Producao_Terceiros, which returns at this point.
                    Trata_Erros("Falha no WebService de Pessoa Conta Ctb.!" & vbCrLf & retorno, "frm_Integracao_WS_Mivorio_Tributario")
                End If
            End If

            Variaveis.st_Status.Text = "Pronto."
            Application.DoEvents()
        Catch ex As Exception
            ' GetCurrentMethod.Name puts the method name in the report so it shows which of the
            ' three methods failed; nothing is rethrown, so the caller gets no exception from this
            ' call.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbCrLf & "Retorno WebService: " & retorno, "frm_Integracao_WS_Mivorio_Tributario")
        End Try

    End Sub

    ''' <summary>
    ''' Records one input consumed by an order; the SPEDFISK235 key adds DATASAIDA and CODIGOINSUMO
    ''' to company, order and product, so each input on each day gets its own row.
    ''' </summary>
    Public Sub BlocoK_Ordem_Producao_Consumo(ByVal parametrosBlocoKConsumo As ParametrosBlocoKConsumo, Optional ByVal integrarProdutoPorReferencia As Boolean = False)
        Dim retorno As [String] = ""
        Dim msgErroProd As String = String.Empty

        Try

            Dim sql As [String] = ""
            Dim xmlEnviar As New Xml.XmlDocument

            ' Same product step as in BlocoK_Ordem_Producao, with integrarProdutoPorReferencia
            ' forwarded unchanged.
            GravarProdutoBlocoK(parametrosBlocoKConsumo, msgErroProd, integrarProdutoPorReferencia)

            Dim CodMercadoria As String = "0"

            If parametrosBlocoKConsumo.IntegracaoWebService = False Then

                If parametrosBlocoKConsumo.SaidaProdutoReferencia = False Then
                    ' DATASAIDA is matched against Dt_Lacto formatted as yyyy-MM-dd text, the same
                    ' value later bound to @DATASAIDA, so a second call for the same day finds the
                    ' existing row.
                    sql = "SELECT * FROM SPEDFISK235 WHERE CODIGOEMPRESA = " & Variaveis.Codigo_Empresa_Mivorio_Tributario & " AND CODIGOORDEMPRODUCAO = '" & Replace(CStr(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Ordem_Producao), "'", "''") & "' AND CODIGOPRODUTO = " & parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir &
                        " AND DATASAIDA = '" & Format(parametrosBlocoKConsumo.IntegracaoConsumo.Dt_Lacto, "yyyy-MM-dd") & "' AND CODIGOINSUMO = " & parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Consumo
                Else

                    ' Both the produced material and the consumed input are translated here, and
                    ' the binding below translates them again the same way, so the stored key
                    ' matches the searched one.
                    sql = "SELECT * FROM SPEDFISK235 WHERE CODIGOEMPRESA = " & Variaveis.Codigo_Empresa_Mivorio_Tributario & " AND CODIGOORDEMPRODUCAO = '" & Replace(CStr(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Ordem_Producao), "'", "''") & "' AND CODIGOPRODUTO = " & Funcoes_Firebird.Get_Codigo_Produto_Firebird(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir) &
                         " AND DATASAIDA = '" & Format(parametrosBlocoKConsumo.IntegracaoConsumo.Dt_Lacto, "yyyy-MM-dd") & "' AND CODIGOINSUMO = " & Funcoes_Firebird.Get_Codigo_Produto_Firebird(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Consumo)
                End If

                Dim Cmd As Data.Common.DbDataAdapter
                Cmd = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(sql)
                Dim dataSet As New System.Data.DataSet()

                Cmd.FillSchema(dataSet, Data.SchemaType.Source, "SPEDFISK235")
                Cmd.Fill(dataSet, "SPEDFISK235")

                Dim dataRow As System.Data.DataTable
                dataRow = dataSet.Tables("SPEDFISK235")

                If dataRow.Rows.Count <= 0 Then
                    sql = "INSERT INTO SPEDFISK235 (CODIGOEMPRESA,  CODIGOORDEMPRODUCAO,  CODIGOPRODUTO,  DATASAIDA,  CODIGOINSUMO,  QUANTIDADE, CODIGOINSUMOSUBSTITUIDO, CODIGOESTAB, DATALCTOFIS) VALUES " &
                                "                (@CODIGOEMPRESA, @CODIGOORDEMPRODUCAO, @CODIGOPRODUTO, @DATASAIDA, @CODIGOINSUMO, @QUANTIDADE, @CODIGOINSUMOSUBSTITUIDO, @CODIGOESTAB, @DATALCTOFIS) "
                Else
                    ' Key columns appear in both SET and WHERE with the same values, so only the
                    ' quantity, the substitute input, the posting date and the establishment
                    ' change.
                    sql = "UPDATE SPEDFISK235 SET CODIGOEMPRESA = @CODIGOEMPRESA, CODIGOORDEMPRODUCAO = @CODIGOORDEMPRODUCAO, CODIGOPRODUTO = @CODIGOPRODUTO, DATASAIDA = @DATASAIDA, CODIGOINSUMO = @CODIGOINSUMO, QUANTIDADE = @QUANTIDADE, CODIGOINSUMOSUBSTITUIDO = @CODIGOINSUMOSUBSTITUIDO, DATALCTOFIS = @DATALCTOFIS, CODIGOESTAB = @CODIGOESTAB " &
                                "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CODIGOORDEMPRODUCAO = @CODIGOORDEMPRODUCAO AND CODIGOPRODUTO = @CODIGOPRODUTO AND DATASAIDA = @DATASAIDA AND CODIGOINSUMO = @CODIGOINSUMO"
                End If
                Dim cmdInsert = Variaveis.ConexaoBancoDadosFireBird.CriarComando(sql)

                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario, dataRow)
                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@CODIGOORDEMPRODUCAO", parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Ordem_Producao, dataRow)
                If parametrosBlocoKConsumo.SaidaProdutoReferencia = False Then
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@CODIGOPRODUTO", parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir, dataRow)
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@CODIGOINSUMO", parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Consumo, dataRow)
                    ' A substitute code of zero or below is stored as NULL: 0 gives DBNull, while
                    ' 57 is stored as 57.
                    If parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Substituto > 0 Then
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@CODIGOINSUMOSUBSTITUIDO", parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Substituto, dataRow)
                    Else
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@CODIGOINSUMOSUBSTITUIDO", DBNull.Value, dataRow)
                    End If

                Else
                    ' CodMercadoria is reused for up to three lookups; each result is bound before
                    ' the next lookup assigns the variable again.
                    CodMercadoria = Funcoes_Firebird.Get_Codigo_Produto_Firebird(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir)
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@CODIGOPRODUTO", CodMercadoria, dataRow)
                    CodMercadoria = Funcoes_Firebird.Get_Codigo_Produto_Firebird(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Consumo)
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@CODIGOINSUMO", CodMercadoria, dataRow)
                    If parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Substituto > 0 Then
                        CodMercadoria = Funcoes_Firebird.Get_Codigo_Produto_Firebird(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Substituto)
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@CODIGOINSUMOSUBSTITUIDO", CodMercadoria, dataRow)
                    Else
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@CODIGOINSUMOSUBSTITUIDO", DBNull.Value, dataRow)
                    End If

                End If
                ' DATALCTOFIS and DATASAIDA both take Dt_Lacto in this method.
                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@DATALCTOFIS", Format(parametrosBlocoKConsumo.IntegracaoConsumo.Dt_Lacto, "yyyy-MM-dd"), dataRow)
                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@DATASAIDA", Format(parametrosBlocoKConsumo.IntegracaoConsumo.Dt_Lacto, "yyyy-MM-dd"), dataRow)
                ' Same comma-to-point conversion of the quantity as in the order method.
                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@QUANTIDADE", Replace(parametrosBlocoKConsumo.IntegracaoConsumo.Nr_Quantidade, ",", "."), dataRow)
                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@CODIGOESTAB", parametrosBlocoKConsumo.CodigoFilialMivorioTributario, dataRow)
                Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(cmdInsert)
            End If


            If parametrosBlocoKConsumo.IntegracaoWebService = True Then
                Dim TextoXmlEnvio As String = ""
                ' Same template-and-send sequence as the order method, using
                ' blocoKordemprodcon.xml; a missing or malformed file ends up in the Catch.
                Dim File As System.IO.StreamReader = System.IO.File.OpenText(My.Application.Info.DirectoryPath & "\WsMivorio\blocoKordemprodcon.xml")
                TextoXmlEnvio = File.ReadToEnd
                File.Close()

                Dim xml As Xml.XmlDocument = New Xml.XmlDocument
                xml.LoadXml(TextoXmlEnvio)

                Dim xNode As Xml.XmlNode
                xNode = xml.DocumentElement

                Dim ValidationHeader As New nMivorioTributario.ValidationSoapHeader
                ValidationHeader.DevToken = Variaveis.CodTkWs

                Dim service As New nMivorioTributario.Integracao_Mivorio_Tributario
                service.ValidationSoapHeaderValue = ValidationHeader
                service.Url = Variaveis.Ds_Endereco_WebService
                Variaveis.st_Status.Text = "Aguarde... Web Service."
                Application.DoEvents()
                retorno = service.Lancamento_Inventario(xNode)
                ' As in the order method, a reply that is not OK is reported and execution still
                ' continues to the Pronto status.
                If Mid(retorno, 1, 2) = "OK" Then
                    If parametrosBlocoKConsumo.ExportacaoUnica = True Then
                        MsgBox("Dados do WebService Validados com Sucesso." & Mid(retorno, 20, 20), vbInformation, My.Application.Info.Title)
                    End If
                Else
                    Trata_Erros("Falha no WebService de Pessoa Conta Ctb.!" & vbCrLf & retorno, "frm_Integracao_WS_Mivorio_Tributario")
                End If
            End If
            Variaveis.st_Status.Text = "Pronto."
            Application.DoEvents()
        Catch ex As Exception
            ' The exception is reported, not rethrown; retorno holds the reply only when the
            ' failure came after the service call.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbCrLf & "Retorno WebService: " & retorno, "frm_Integracao_WS_Mivorio_Tributario")
        End Try

    End Sub

    ''' <summary>
    ''' Records production of a product on a date in SPEDFISK250; no order code is involved, so the
    ''' key is company, DATAPRODUCAO and product, and all calls for one product on one day share one
    ''' row.
    ''' </summary>
    Public Sub BlocoK_Ordem_Producao_Terceiros(ByVal parametrosBlocoKConsumo As ParametrosBlocoKConsumo)
        Dim retorno As [String] = ""

        Dim msgErroProd As String = String.Empty

        Try

            Dim sql As [String] = ""
            Dim xmlEnviar As New Xml.XmlDocument


            ' Called with two arguments only, because this method has no reference flag to
            ' forward.
            GravarProdutoBlocoK(parametrosBlocoKConsumo, msgErroProd)

            Dim CodMercadoria As String = "0"

            If parametrosBlocoKConsumo.IntegracaoWebService = False Then

                If parametrosBlocoKConsumo.SaidaProdutoReferencia = False Then

                    ' The date literal and the numeric product code are concatenated into the
                    ' SELECT; the write below binds the same date string to @DATAPRODUCAO.
                    sql = "SELECT * FROM SPEDFISK250 WHERE CODIGOEMPRESA = " & Variaveis.Codigo_Empresa_Mivorio_Tributario & " AND DATAPRODUCAO = '" & Format(parametrosBlocoKConsumo.IntegracaoConsumo.Dt_Lacto, "yyyy-MM-dd") & "' AND CODIGOPRODUTO = " & parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir
                Else

                    sql = "SELECT * FROM SPEDFISK250 WHERE CODIGOEMPRESA = " & Variaveis.Codigo_Empresa_Mivorio_Tributario & " AND DATAPRODUCAO = '" & Format(parametrosBlocoKConsumo.IntegracaoConsumo.Dt_Lacto, "yyyy-MM-dd") & "' AND CODIGOPRODUTO = " & Funcoes_Firebird.Get_Codigo_Produto_Firebird(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir)
                End If

                Dim Cmd As Data.Common.DbDataAdapter
                Cmd = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(sql)
                Dim dataSet As New System.Data.DataSet()

                Cmd.FillSchema(dataSet, Data.SchemaType.Source, "SPEDFISK250")
                Cmd.Fill(dataSet, "SPEDFISK250")

                Dim dataRow As System.Data.DataTable
                dataRow = dataSet.Tables("SPEDFISK250")

                If dataRow.Rows.Count <= 0 Then
                    sql = "INSERT INTO SPEDFISK250 (CODIGOEMPRESA,  DATAPRODUCAO,  CODIGOPRODUTO,  QUANTIDADE, CODIGOESTAB) VALUES " &
                                "                (@CODIGOEMPRESA, @DATAPRODUCAO, @CODIGOPRODUTO, @QUANTIDADE, @CODIGOESTAB) "
                Else
                    ' Only QUANTIDADE and CODIGOESTAB really change, since the other SET columns
                    ' equal the WHERE values; a second call for the same product and day replaces
                    ' the quantity rather than adding to it.
                    sql = "UPDATE SPEDFISK250 SET CODIGOEMPRESA = @CODIGOEMPRESA, DATAPRODUCAO = @DATAPRODUCAO, CODIGOPRODUTO = @CODIGOPRODUTO, QUANTIDADE = @QUANTIDADE, CODIGOESTAB = @CODIGOESTAB " &
                                "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND DATAPRODUCAO = @DATAPRODUCAO AND CODIGOPRODUTO = @CODIGOPRODUTO"
                End If
                Dim cmdInsert = Variaveis.ConexaoBancoDadosFireBird.CriarComando(sql)

                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario, dataRow)
                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@DATAPRODUCAO", Format(parametrosBlocoKConsumo.IntegracaoConsumo.Dt_Lacto, "yyyy-MM-dd"), dataRow)
                If parametrosBlocoKConsumo.SaidaProdutoReferencia = False Then
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@CODIGOPRODUTO", parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir, dataRow)
                Else
                    CodMercadoria = Funcoes_Firebird.Get_Codigo_Produto_Firebird(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir)
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@CODIGOPRODUTO", CodMercadoria, dataRow)
                End If
                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@QUANTIDADE", Replace(parametrosBlocoKConsumo.IntegracaoConsumo.Nr_Quantidade, ",", "."), dataRow)
                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdInsert, "@CODIGOESTAB", parametrosBlocoKConsumo.CodigoFilialMivorioTributario, dataRow)
                Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(cmdInsert)
            End If

            If parametrosBlocoKConsumo.IntegracaoWebService = True Then
                Dim TextoXmlEnvio As String = ""
                ' Uses the blocoKordemprodter.xml template, read in full and closed before it is
                ' parsed.
                Dim File As System.IO.StreamReader = System.IO.File.OpenText(My.Application.Info.DirectoryPath & "\WsMivorio\blocoKordemprodter.xml")
                TextoXmlEnvio = File.ReadToEnd
                File.Close()

                Dim xml As Xml.XmlDocument = New Xml.XmlDocument
                xml.LoadXml(TextoXmlEnvio)

                Dim xNode As Xml.XmlNode
                xNode = xml.DocumentElement

                Dim ValidationHeader As New nMivorioTributario.ValidationSoapHeader
                ValidationHeader.DevToken = Variaveis.CodTkWs

                Dim service As New nMivorioTributario.Integracao_Mivorio_Tributario
                service.ValidationSoapHeaderValue = ValidationHeader
                service.Url = Variaveis.Ds_Endereco_WebService
                Variaveis.st_Status.Text = "Aguarde... Web Service."
                Application.DoEvents()
                retorno = service.Lancamento_Inventario(xNode)
                If Mid(retorno, 1, 2) = "OK" Then
                    If parametrosBlocoKConsumo.ExportacaoUnica = True Then
                        MsgBox("Dados do WebService Validados com Sucesso." & Mid(retorno, 20, 20), vbInformation, My.Application.Info.Title)
                    End If
                Else
                    Trata_Erros("Falha no WebService de Pessoa Conta Ctb.!" & vbCrLf & retorno, "frm_Integracao_WS_Mivorio_Tributario")
                    ' Leaves the method on a web service failure, before the status is set to
                    ' Pronto.
                    Exit Sub
                End If
            End If

            ' Not reached when the service reply is not OK, because of the Exit Sub above, so in
            ' that case the label keeps its Aguarde text.
            Variaveis.st_Status.Text = "Pronto."
            Application.DoEvents()
        Catch ex As Exception
            ' As in the other methods, the exception is reported and not rethrown, and retorno is
            ' included only if the service call had already returned.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbCrLf & "Retorno WebService: " & retorno, "frm_Integracao_WS_Mivorio_Tributario")
        End Try

    End Sub

End Class

' Writes records for one material movement into the Firebird tables SPEDFIS0210, SPEDFISK200 and
' SPEDFISK220, or sends a prepared XML document to a web service instead. Each public routine
' first calls GravarProdutoBlocoK. When IntegracaoWebService is False, it looks for an existing
' row using parameters built by AdicionarParametroConsulta, then runs an INSERT if nothing matched
' or an UPDATE keyed on the same columns. When the flag is True, it loads a fixed XML file from
' the WsMivorio folder and submits its root element through Lancamento_Inventario. The status
' label st_Status, the token CodTkWs, the address Ds_Endereco_WebService and
' Codigo_Empresa_Mivorio_Tributario are class state shared by all three routines, and every
' exception is caught and handed to Trata_Erros instead of propagating.
Imports System.Xml
Imports jalneMex.nMivorioTributario

Partial Public Class Mivorio_Tributario

    ''' <summary>
    ''' Stores one product/input pair with its quantity and loss in SPEDFIS0210, or in web service
    ''' mode posts the consumption XML; the caller never sees an exception, because failures are
    ''' reported through Trata_Erros.
    ''' </summary>
    Public Sub BlocoK_Consumo_Especifico(ByVal parametrosBlocoKConsumo As ParametrosBlocoKConsumo)

        ' Declared outside the Try so the Catch can include whatever reply the service gave; it is
        ' still empty if the failure happens before the service call.
        Dim Ds_Retorno_WS As String = ""
        Dim Ds_Erro As String = String.Empty

        Try

            ' Runs before either branch, so the product step has already happened even when the
            ' later write or service call fails.
            GravarProdutoBlocoK(parametrosBlocoKConsumo, Ds_Erro, False)

            Dim doc As XmlDocument = New XmlDocument
            Dim Comando_Aux_Firebird As String = "0"

            Dim Ds_Sql As String = ""

            ' Local path: a select-then-write upsert on SPEDFIS0210; the web service block further
            ' down handles the True case.
            If parametrosBlocoKConsumo.IntegracaoWebService = False Then

                Dim Cd_Produto_Consulta As Object
                Dim Cd_Insumo_Consulta As Object

                ' With SaidaProdutoReferencia set, both codes are translated through
                ' Get_Codigo_Produto_Firebird, so the lookup searches by translated codes rather
                ' than the raw material codes.
                If parametrosBlocoKConsumo.SaidaProdutoReferencia = False Then
                    Cd_Produto_Consulta = parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir
                    Cd_Insumo_Consulta = parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Consumo
                Else

                    Cd_Produto_Consulta = Funcoes_Firebird.Get_Codigo_Produto_Firebird(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir)
                    Cd_Insumo_Consulta = Funcoes_Firebird.Get_Codigo_Produto_Firebird(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Consumo)

                End If

                Ds_Sql = "SELECT * FROM SPEDFIS0210 WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CODIGOPRODUTO = @CODIGOPRODUTO AND CODIGOINSUMO = @CODIGOINSUMO"


                Dim adpTributario As System.Data.Common.DbDataAdapter
                Dim cmbTributario As System.Data.Common.DbCommand
                Dim dataSet_Tributario As New DataSet
                Dim dtTributario As DataTable

                ' Lookup parameters pass through AdicionarParametroConsulta, which turns Nothing
                ' into DBNull; in SQL "= NULL" matches no row, so such a lookup finds nothing and
                ' leads to the INSERT branch.
                adpTributario = ConexaoBancoDadosFireBird.ObterAdapter(Ds_Sql)
                AdicionarParametroConsulta(adpTributario.SelectCommand, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                AdicionarParametroConsulta(adpTributario.SelectCommand, "@CODIGOPRODUTO", Cd_Produto_Consulta)
                AdicionarParametroConsulta(adpTributario.SelectCommand, "@CODIGOINSUMO", Cd_Insumo_Consulta)

                ' FillSchema loads the source column definitions and key before Fill adds data;
                ' the resulting dtTributario is later handed to every AdicionarParametro call.
                adpTributario.FillSchema(dataSet_Tributario, SchemaType.Source, "SPEDFIS0210")
                adpTributario.Fill(dataSet_Tributario, "SPEDFIS0210")

                dtTributario = dataSet_Tributario.Tables("SPEDFIS0210")

                ' Zero rows means the pair is new for this company and is inserted; otherwise the
                ' UPDATE rewrites every row matching the same three key columns.
                If dtTributario.Rows.Count <= 0 Then
                    Ds_Sql = "INSERT INTO SPEDFIS0210 " & _
                        "(CODIGOEMPRESA, " & _
                        " CODIGOPRODUTO, " & _
                        " CODIGOINSUMO, " & _
                        " QUANTIDADE, " & _
                        " PERDA, " & _
                        " CODIGOESTAB)" & _
                        "VALUES " & _
                        "                (@CODIGOEMPRESA, @CODIGOPRODUTO, @CODIGOINSUMO, @QUANTIDADE, @PERDA, @CODIGOESTAB" & _
                        ")"
                Else
                    ' The SET list writes the key columns back with the same parameters used in
                    ' WHERE, so on an existing row only QUANTIDADE, PERDA and CODIGOESTAB really
                    ' change.
                    Ds_Sql = "UPDATE SPEDFIS0210 SET " & _
                        "CODIGOEMPRESA = @CODIGOEMPRESA, " & _
                        "CODIGOPRODUTO = @CODIGOPRODUTO, " & _
                        "CODIGOINSUMO = @CODIGOINSUMO, " & _
                        "QUANTIDADE = @QUANTIDADE, " & _
                        "PERDA = @PERDA, " & _
                        "CODIGOESTAB = @CODIGOESTAB " & _
                        "WHERE CODIGOEMPRESA = @CODIGOEMPRESA " & _
                        "AND CODIGOPRODUTO = @CODIGOPRODUTO " & _
                        "AND CODIGOINSUMO = @CODIGOINSUMO "
                End If

                ' INSERT and UPDATE share one parameter list, so every name bound below must
                ' appear in both statements.
                cmbTributario = ConexaoBancoDadosFireBird.CriarComando(Ds_Sql)

                ' The company code written comes from parametrosBlocoKConsumo, while the lookup
                ' above used the Codigo_Empresa_Mivorio_Tributario field.
                ConexaoBancoDadosFireBird.AdicionarParametro(cmbTributario, "@CODIGOEMPRESA", parametrosBlocoKConsumo.CodigoEmpresaMivorioTributario, dtTributario)
                ' Same translation rule as the lookup: raw codes when the flag is False,
                ' Get_Codigo_Produto_Firebird results otherwise, so the product and input keys
                ' written match those searched for.
                If parametrosBlocoKConsumo.SaidaProdutoReferencia = False Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmbTributario, "@CODIGOPRODUTO", parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir, dtTributario)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmbTributario, "@CODIGOINSUMO", parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Consumo, dtTributario)
                Else
                    ' Comando_Aux_Firebird only holds each translated code long enough to bind it;
                    ' assigning the next code to the variable does not alter the string already
                    ' passed.
                    Comando_Aux_Firebird = Funcoes_Firebird.Get_Codigo_Produto_Firebird(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmbTributario, "@CODIGOPRODUTO", Comando_Aux_Firebird, dtTributario)
                    Comando_Aux_Firebird = Funcoes_Firebird.Get_Codigo_Produto_Firebird(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Consumo)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmbTributario, "@CODIGOINSUMO", Comando_Aux_Firebird, dtTributario)
                End If

                ' Decimal commas become dots before binding; for example, a quantity of "12,5" is
                ' sent as "12.5". Replace returns a String, so both values reach the command as
                ' text.
                ConexaoBancoDadosFireBird.AdicionarParametro(cmbTributario, "@QUANTIDADE", Replace(parametrosBlocoKConsumo.IntegracaoConsumo.Nr_Quantidade, ",", "."), dtTributario)
                ConexaoBancoDadosFireBird.AdicionarParametro(cmbTributario, "@PERDA", Replace(parametrosBlocoKConsumo.IntegracaoConsumo.Pr_Perda, ",", "."), dtTributario)
                ConexaoBancoDadosFireBird.AdicionarParametro(cmbTributario, "@CODIGOESTAB", parametrosBlocoKConsumo.CodigoFilialMivorioTributario, dtTributario)

                ' Runs whichever statement was chosen; a database error jumps to the Catch and
                ' skips the "Pronto." status.
                ConexaoBancoDadosFireBird.ExecutarComando(cmbTributario)

            End If

            ' Web service path: the XML is sent exactly as read from disk, and nothing from
            ' parametrosBlocoKConsumo is merged into it here.
            If parametrosBlocoKConsumo.IntegracaoWebService = True Then

                Dim Ds_Arquivo_xml As String = ""
                Dim objReader As System.IO.StreamReader
                ' The path is built from the application folder; a missing or unreadable file
                ' raises an exception that the Catch reports.
                objReader = System.IO.File.OpenText(My.Application.Info.DirectoryPath & "\WsMivorio\blocoKconsumo.xml")
                Ds_Arquivo_xml = objReader.ReadToEnd
                objReader.Close()

                Dim xmlDoc As XmlDocument = New XmlDocument
                ' LoadXml throws on malformed content; only the document's root element is passed
                ' to the service.
                xmlDoc.LoadXml(Ds_Arquivo_xml)
                Dim Node As XmlNode = xmlDoc.DocumentElement

                ' The header carries the class-level CodTkWs, and the proxy URL comes from
                ' Ds_Endereco_WebService on every call, so changing either field affects the next
                ' submission.
                Dim validationHeader As New nMivorioTributario.ValidationSoapHeader
                validationHeader.DevToken = CodTkWs
                Dim wsSubstituicaoTributaria As New nMivorioTributario.Integracao_Mivorio_Tributario
                wsSubstituicaoTributaria.ValidationSoapHeaderValue = validationHeader
                wsSubstituicaoTributaria.Url = Ds_Endereco_WebService

                ' Setting the label and calling DoEvents lets the form repaint before the blocking
                ' service call.
                st_Status.Text = "Aguarde... Web Service."

                Application.DoEvents()

                Ds_Retorno_WS = wsSubstituicaoTributaria.Lancamento_Inventario(Node)

                ' Success depends only on the first two characters: a reply starting with "OK" is
                ' accepted, and any other reply is reported in full through Trata_Erros.
                If Mid(Ds_Retorno_WS, 1, 2) = "OK" Then

                    ' The confirmation box appears only for single exports, so batch runs are not
                    ' stopped after every record; it appends up to 20 characters of the reply,
                    ' starting at position 20.
                    If parametrosBlocoKConsumo.ExportacaoUnica = True Then
                        MsgBox("Dados do WebService Validados com Sucesso." & Mid(Ds_Retorno_WS, 20, 20), MsgBoxStyle.Information, My.Application.Info.Title)
                    End If

                Else

                    Trata_Erros("Falha no WebService de Pessoa Conta Ctb.!" & vbNewLine & Ds_Retorno_WS, "frm_Integracao_WS_Mivorio_Tributario")

                End If

            End If

            ' Reached only when no exception occurred, whichever branch ran.
            st_Status.Text = "Pronto."

            Application.DoEvents()

        Catch ex As Exception

            ' Reflection supplies the running method's name, so the same message template
            ' identifies which of the three routines failed.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & "Retorno WebService: " & Ds_Retorno_WS, "frm_Integracao_WS_Mivorio_Tributario")

        End Try

    End Sub

    ''' <summary>
    ''' Keeps a single stock row per company, date and product in SPEDFISK200, always with SEQ 1 and
    ''' INDICADORESTOQUE 0, or sends the stock XML to the web service.
    ''' </summary>
    Public Sub BlocoK_Estoque_Escriturado(ByVal parametrosBlocoKConsumo As ParametrosBlocoKConsumo)

        Dim Ds_Retorno_WS As String = ""
        Dim Ds_Erro As String = String.Empty
        Try

            Dim Ds_Sql As String = ""

            Dim Comando_Aux_Firebird As String = "0"

            ' As in the consumption routine, this runs before the branch test, so it is not undone
            ' by a later failure.
            GravarProdutoBlocoK(parametrosBlocoKConsumo, Ds_Erro, False)

            If parametrosBlocoKConsumo.IntegracaoWebService = False Then

                Dim Cd_Produto_Consulta As Object

                ' Only the produced material matters here; Cod_Material_Consumo is not read by
                ' this routine.
                If parametrosBlocoKConsumo.SaidaProdutoReferencia = False Then
                    Cd_Produto_Consulta = parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir
                Else
                    Cd_Produto_Consulta = Funcoes_Firebird.Get_Codigo_Produto_Firebird(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir)
                End If

                ' SEQ and INDICADORESTOQUE are fixed in the query, so rows holding other values in
                ' those columns are never read or changed by this routine.
                Ds_Sql = "SELECT * FROM SPEDFISK200 WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND DATALCTOFIS = @DATALCTOFIS AND CODIGOPRODUTO = @CODIGOPRODUTO AND SEQ = 1 AND INDICADORESTOQUE = 0"

                Dim adpTributario As System.Data.Common.DbDataAdapter
                Dim cmbTributario As System.Data.Common.DbCommand
                Dim dataSet_Tributario As New DataSet
                Dim dtTributario As DataTable

                adpTributario = ConexaoBancoDadosFireBird.ObterAdapter(Ds_Sql)
                AdicionarParametroConsulta(adpTributario.SelectCommand, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                ' The date is bound as yyyy-MM-dd text, the same format used for the write below,
                ' so the lookup and the UPDATE compare identical values.
                AdicionarParametroConsulta(adpTributario.SelectCommand, "@DATALCTOFIS", Format(parametrosBlocoKConsumo.IntegracaoConsumo.Dt_Lacto, "yyyy-MM-dd"))
                AdicionarParametroConsulta(adpTributario.SelectCommand, "@CODIGOPRODUTO", Cd_Produto_Consulta)

                adpTributario.FillSchema(dataSet_Tributario, SchemaType.Source, "SPEDFISK200")
                adpTributario.Fill(dataSet_Tributario, "SPEDFISK200")

                dtTributario = dataSet_Tributario.Tables("SPEDFISK200")

                ' No match produces a new row; any match leads to an UPDATE restricted by the same
                ' filters.
                If dtTributario.Rows.Count <= 0 Then

                    Ds_Sql = "INSERT INTO SPEDFISK200 " & _
                        "(CODIGOEMPRESA, " & _
                        " DATALCTOFIS, " & _
                        " CODIGOPRODUTO, " & _
                        " INDICADORESTOQUE, " & _
                        " SEQ, " & _
                        " QUANTIDADE, " & _
                        "CODIGOESTAB) " & _
                        "VALUES " & _
                        "                (@CODIGOEMPRESA, @DATALCTOFIS, @CODIGOPRODUTO, @INDICADORESTOQUE, @SEQ, @QUANTIDADE, @CODIGOESTAB) "

                Else

                    ' The WHERE repeats SEQ = 1 and INDICADORESTOQUE = 0, so the UPDATE touches
                    ' exactly the rows the lookup could have found.
                    Ds_Sql = "UPDATE SPEDFISK200 SET " & _
                    "CODIGOEMPRESA = @CODIGOEMPRESA, " & _
                    "DATALCTOFIS = @DATALCTOFIS, " & _
                    "CODIGOPRODUTO = @CODIGOPRODUTO, " & _
                    "INDICADORESTOQUE = @INDICADORESTOQUE, " & _
                    "SEQ = @SEQ, " & _
                    "QUANTIDADE = @QUANTIDADE, " & _
                    "CODIGOESTAB = @CODIGOESTAB " & _
                    "WHERE CODIGOEMPRESA = @CODIGOEMPRESA " & _
                    "AND CODIGOPRODUTO = @CODIGOPRODUTO " & _
                    "AND DATALCTOFIS = @DATALCTOFIS AND INDICADORESTOQUE = 0 AND SEQ = 1"

                End If

                cmbTributario = ConexaoBancoDadosFireBird.CriarComando(Ds_Sql)

                ' Here the lookup and the write both use the class field
                ' Codigo_Empresa_Mivorio_Tributario for the company.
                ConexaoBancoDadosFireBird.AdicionarParametro(cmbTributario, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, dtTributario)
                ConexaoBancoDadosFireBird.AdicionarParametro(cmbTributario, "@DATALCTOFIS", Format(parametrosBlocoKConsumo.IntegracaoConsumo.Dt_Lacto, "yyyy-MM-dd"), dtTributario)

                ' The product code written here is chosen by SaidaProdutoReferencia, the same flag
                ' the lookup above used, so the UPDATE reaches the row that was found.
                If parametrosBlocoKConsumo.SaidaProdutoReferencia = False Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmbTributario, "@CODIGOPRODUTO", parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir, dtTributario)
                Else
                    Comando_Aux_Firebird = Funcoes_Firebird.Get_Codigo_Produto_Firebird(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmbTributario, "@CODIGOPRODUTO", Comando_Aux_Firebird, dtTributario)
                End If

                ' These literals match the query's fixed filters, so a row inserted now is found
                ' by the next call for the same day and product, which then updates it instead of
                ' adding a second row.
                ConexaoBancoDadosFireBird.AdicionarParametro(cmbTributario, "@INDICADORESTOQUE", 0, dtTributario)
                ConexaoBancoDadosFireBird.AdicionarParametro(cmbTributario, "@SEQ", 1, dtTributario)
                ' Only a quantity is stored for this table, with decimal commas changed to dots as
                ' in the other routines.
                ConexaoBancoDadosFireBird.AdicionarParametro(cmbTributario, "@QUANTIDADE", Replace(parametrosBlocoKConsumo.IntegracaoConsumo.Nr_Quantidade, ",", "."), dtTributario)
                ConexaoBancoDadosFireBird.AdicionarParametro(cmbTributario, "@CODIGOESTAB", parametrosBlocoKConsumo.CodigoFilialMivorioTributario, dtTributario)

                ConexaoBancoDadosFireBird.ExecutarComando(cmbTributario)

            End If

            If parametrosBlocoKConsumo.IntegracaoWebService = True Then

                Dim Ds_Arquivo_xml As String = ""
                Dim objReader As System.IO.StreamReader
                ' A different file from the other routines, but the same Lancamento_Inventario
                ' service method receives it.
                objReader = System.IO.File.OpenText(My.Application.Info.DirectoryPath & "\WsMivorio\blocoKestoqueesc.xml")
                Ds_Arquivo_xml = objReader.ReadToEnd
                objReader.Close()

                Dim xmlDoc As XmlDocument = New XmlDocument
                xmlDoc.LoadXml(Ds_Arquivo_xml)
                Dim Node As XmlNode = xmlDoc.DocumentElement

                Dim validationHeader As New nMivorioTributario.ValidationSoapHeader
                validationHeader.DevToken = CodTkWs
                Dim wsSubstituicaoTributaria As New nMivorioTributario.Integracao_Mivorio_Tributario
                wsSubstituicaoTributaria.ValidationSoapHeaderValue = validationHeader
                wsSubstituicaoTributaria.Url = Ds_Endereco_WebService

                ' Repaints the form before the blocking call, as in the consumption routine.
                st_Status.Text = "Aguarde... Web Service."

                Application.DoEvents()

                Ds_Retorno_WS = wsSubstituicaoTributaria.Lancamento_Inventario(Node)

                ' Only an "OK" prefix counts as success; any other reply goes to Trata_Erros.
                If Mid(Ds_Retorno_WS, 1, 2) = "OK" Then

                    If parametrosBlocoKConsumo.ExportacaoUnica = True Then
                        MsgBox("Dados do WebService Validados com Sucesso." & Mid(Ds_Retorno_WS, 20, 20), MsgBoxStyle.Information, My.Application.Info.Title)
                    End If

                Else

                    Trata_Erros("Falha no WebService de Pessoa Conta Ctb.!" & vbNewLine & Ds_Retorno_WS, "frm_Integracao_WS_Mivorio_Tributario")

                End If

            End If

            ' Skipped when an exception was raised.
            st_Status.Text = "Pronto."

            Application.DoEvents()

        Catch ex As Exception

            ' The message includes this method's name and any service reply captured before the
            ' failure.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & "Retorno WebService: " & Ds_Retorno_WS, "frm_Integracao_WS_Mivorio_Tributario")

        End Try

    End Sub

    ''' <summary>
    ''' Stores a movement from an origin product to a destination product in SPEDFISK220, keyed by
    ''' company, date, origin and destination, or sends the internal movement XML to the web
    ''' service.
    ''' </summary>
    Public Sub BlocoK_Fracionamento_Mov_Interna(ByVal parametrosBlocoKConsumo As ParametrosBlocoKConsumo)

        Dim Ds_Retorno_WS As String = ""
        Dim Ds_Erro As String = String.Empty
        Try

            Dim Ds_Sql As String = ""


            Dim doc As XmlDocument = New XmlDocument
            GravarProdutoBlocoK(parametrosBlocoKConsumo, Ds_Erro, False)

            Dim Comando_Aux_Firebird As String = "0"

            ' Local path only; the web service block below runs when the flag is True.
            If parametrosBlocoKConsumo.IntegracaoWebService = False Then

                Dim Cd_Produto_Ori_Consulta As Object
                Dim Cd_Produto_Dest_Consulta As Object

                ' Here Cod_Material_Produzir serves as the origin product and Cod_Material_Consumo
                ' as the destination, translated when SaidaProdutoReferencia is set.
                If parametrosBlocoKConsumo.SaidaProdutoReferencia = False Then
                    Cd_Produto_Ori_Consulta = parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir
                    Cd_Produto_Dest_Consulta = parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Consumo
                Else
                    Cd_Produto_Ori_Consulta = Funcoes_Firebird.Get_Codigo_Produto_Firebird(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir)
                    Cd_Produto_Dest_Consulta = Funcoes_Firebird.Get_Codigo_Produto_Firebird(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Consumo)
                End If

                ' Four columns identify a movement, so the same origin and destination on
                ' different dates yield separate rows.
                Ds_Sql = "SELECT * FROM SPEDFISK220 WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND DATALCTOFIS = @DATALCTOFIS AND CODIGOPRODUTOORI = @CODIGOPRODUTOORI AND CODIGOPRODUTODEST = @CODIGOPRODUTODEST"

                Dim adpTributario As System.Data.Common.DbDataAdapter
                Dim cmbTributario As System.Data.Common.DbCommand
                Dim dataSet_Tributario As New DataSet
                Dim dtTributario As DataTable

                adpTributario = ConexaoBancoDadosFireBird.ObterAdapter(Ds_Sql)
                AdicionarParametroConsulta(adpTributario.SelectCommand, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                AdicionarParametroConsulta(adpTributario.SelectCommand, "@DATALCTOFIS", Format(parametrosBlocoKConsumo.IntegracaoConsumo.Dt_Lacto, "yyyy-MM-dd"))
                AdicionarParametroConsulta(adpTributario.SelectCommand, "@CODIGOPRODUTOORI", Cd_Produto_Ori_Consulta)
                AdicionarParametroConsulta(adpTributario.SelectCommand, "@CODIGOPRODUTODEST", Cd_Produto_Dest_Consulta)

                adpTributario.FillSchema(dataSet_Tributario, SchemaType.Source, "SPEDFISK220")
                adpTributario.Fill(dataSet_Tributario, "SPEDFISK220")

                dtTributario = dataSet_Tributario.Tables("SPEDFISK220")

                ' Zero matches inserts a new movement; otherwise the UPDATE below rewrites the
                ' matching rows' quantities and establishment.
                If dtTributario.Rows.Count <= 0 Then

                    Ds_Sql = "INSERT INTO SPEDFISK220 " & _
                        "(CODIGOEMPRESA, " & _
                        " DATALCTOFIS, " & _
                        " CODIGOPRODUTOORI, " & _
                        " CODIGOPRODUTODEST, " & _
                        " QUANTIDADE, " & _
                        "CODIGOESTAB, " & _
                        "QUANTIDADEDEST) " & _
                        "VALUES " & _
                        "                (@CODIGOEMPRESA, @DATALCTOFIS, @CODIGOPRODUTOORI, @CODIGOPRODUTODEST, @QUANTIDADE, @CODIGOESTAB, @QUANTIDADEDEST) "
                Else

                    ' The key columns are written back with the values they were matched on, so in
                    ' practice only QUANTIDADE, QUANTIDADEDEST and CODIGOESTAB change.
                    Ds_Sql = "UPDATE SPEDFISK220 SET " & _
                    "CODIGOEMPRESA = @CODIGOEMPRESA, " & _
                    "DATALCTOFIS = @DATALCTOFIS, " & _
                    "CODIGOPRODUTOORI = @CODIGOPRODUTOORI, " & _
                    "CODIGOPRODUTODEST = @CODIGOPRODUTODEST, " & _
                    "QUANTIDADE = @QUANTIDADE, " & _
                    "QUANTIDADEDEST = @QUANTIDADEDEST, " & _
                    "CODIGOESTAB = @CODIGOESTAB " & _
                    "WHERE CODIGOEMPRESA = @CODIGOEMPRESA " & _
                    "AND DATALCTOFIS = @DATALCTOFIS " & _
                    "AND CODIGOPRODUTOORI = @CODIGOPRODUTOORI " & _
                    "AND CODIGOPRODUTODEST = @CODIGOPRODUTODEST"
                End If

                cmbTributario = ConexaoBancoDadosFireBird.CriarComando(Ds_Sql)

                ConexaoBancoDadosFireBird.AdicionarParametro(cmbTributario, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, dtTributario)
                ' The date format matches the lookup's, so the UPDATE's WHERE reaches the same
                ' rows.
                ConexaoBancoDadosFireBird.AdicionarParametro(cmbTributario, "@DATALCTOFIS", Format(parametrosBlocoKConsumo.IntegracaoConsumo.Dt_Lacto, "yyyy-MM-dd"), dtTributario)

                ' Both codes follow the same translation rule as the lookup, keeping the write
                ' aligned with the row that was searched for.
                If parametrosBlocoKConsumo.SaidaProdutoReferencia = False Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmbTributario, "@CODIGOPRODUTOORI", parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir, dtTributario)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmbTributario, "@CODIGOPRODUTODEST", parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Consumo, dtTributario)
                Else
                    Comando_Aux_Firebird = Funcoes_Firebird.Get_Codigo_Produto_Firebird(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Produzir)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmbTributario, "@CODIGOPRODUTOORI", Comando_Aux_Firebird, dtTributario)
                    Comando_Aux_Firebird = Funcoes_Firebird.Get_Codigo_Produto_Firebird(parametrosBlocoKConsumo.IntegracaoConsumo.Cod_Material_Consumo)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmbTributario, "@CODIGOPRODUTODEST", Comando_Aux_Firebird, dtTributario)
                End If

                ConexaoBancoDadosFireBird.AdicionarParametro(cmbTributario, "@QUANTIDADE", Replace(parametrosBlocoKConsumo.IntegracaoConsumo.Nr_Quantidade, ",", "."), dtTributario)
                ' QUANTIDADEDEST is bound from the same Nr_Quantidade as QUANTIDADE, so rows
                ' written here always hold equal origin and destination quantities.
                ConexaoBancoDadosFireBird.AdicionarParametro(cmbTributario, "@QUANTIDADEDEST", Replace(parametrosBlocoKConsumo.IntegracaoConsumo.Nr_Quantidade, ",", "."), dtTributario)
                ConexaoBancoDadosFireBird.AdicionarParametro(cmbTributario, "@CODIGOESTAB", parametrosBlocoKConsumo.CodigoFilialMivorioTributario, dtTributario)

                ConexaoBancoDadosFireBird.ExecutarComando(cmbTributario)

            End If

            If parametrosBlocoKConsumo.IntegracaoWebService = True Then

                Dim Ds_Arquivo_xml As String = ""
                Dim objReader As System.IO.StreamReader
                ' Reads the internal movement XML from the application folder; any file error is
                ' reported by the Catch.
                objReader = System.IO.File.OpenText(My.Application.Info.DirectoryPath & "\WsMivorio\blocoKmovinterna.xml")
                Ds_Arquivo_xml = objReader.ReadToEnd
                objReader.Close()

                Dim xmlDoc As XmlDocument = New XmlDocument
                xmlDoc.LoadXml(Ds_Arquivo_xml)
                Dim Node As XmlNode = xmlDoc.DocumentElement

                Dim validationHeader As New nMivorioTributario.ValidationSoapHeader
                validationHeader.DevToken = CodTkWs
                Dim wsSubstituicaoTributaria As New nMivorioTributario.Integracao_Mivorio_Tributario
                wsSubstituicaoTributaria.ValidationSoapHeaderValue = validationHeader
                wsSubstituicaoTributaria.Url = Ds_Endereco_WebService

                st_Status.Text = "Aguarde... Web Service."

                Application.DoEvents()

                ' The same service method is called as in the other two routines; only the XML
                ' content differs.
                Ds_Retorno_WS = wsSubstituicaoTributaria.Lancamento_Inventario(Node)

                ' A reply is accepted only when its first two characters are "OK".
                If Mid(Ds_Retorno_WS, 1, 2) = "OK" Then

                    If parametrosBlocoKConsumo.ExportacaoUnica = True Then
                        MsgBox("Dados do WebService Validados com Sucesso." & Mid(Ds_Retorno_WS, 20, 20), MsgBoxStyle.Information, My.Application.Info.Title)
                    End If

                Else

                    Trata_Erros("Falha no WebService de Pessoa Conta Ctb.!" & vbNewLine & Ds_Retorno_WS, "frm_Integracao_WS_Mivorio_Tributario")

                End If

            End If

            ' Shown only after a run without exceptions.
            st_Status.Text = "Pronto."

            Application.DoEvents()

        Catch ex As Exception

            ' Reports the error with the method name and any reply already received.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & "Retorno WebService: " & Ds_Retorno_WS, "frm_Integracao_WS_Mivorio_Tributario")

        End Try

    End Sub

    ''' <summary>
    ''' Builds a lookup parameter with the command's own CreateParameter, so its type matches the
    ''' provider behind the adapter from ObterAdapter; it is Shared because it uses no instance
    ''' state.
    ''' </summary>
    Private Shared Sub AdicionarParametroConsulta(ByVal comando As System.Data.Common.DbCommand, ByVal nome As String, ByVal valor As Object)
        Dim parametro As System.Data.Common.DbParameter = comando.CreateParameter()
        parametro.ParameterName = nome
        ' Any non-Nothing value passes through unchanged, even a boxed zero; Nothing becomes
        ' DBNull.Value, which is sent as SQL NULL.
        parametro.Value = If(valor, DBNull.Value)
        comando.Parameters.Add(parametro)
    End Sub



End Class

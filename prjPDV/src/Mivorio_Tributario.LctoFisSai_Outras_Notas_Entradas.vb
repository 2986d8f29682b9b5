' Builds an XML integration document for one incoming-invoice posting, writes it to
' WsMivorio\comp.xml under the application folder, and sends it to a SOAP web service. The method
' first reads the company's export configuration. Its flags decide which optional sections are
' emitted: person, product register, billing, items, PIS/COFINS, tax substitution and cost
' centres. The header and per-CFOP totals are always queried. Each section comes from a database
' view filtered by the posting code and goes straight into one XmlTextWriter, so elements appear
' in the file in the order the code runs. The header recordset stays open until the end because
' later sections read its dates, status and origin state, and on an "OK" reply the returned key is
' stored on the note row.
Partial Public Class Mivorio_Tributario

    ''' <summary>
    ''' Cd_Lancamento is concatenated into every view query as a bare number. It also becomes part
    ''' of the origin key and the WHERE clause of the final UPDATE. X_Exportacao_Unica only decides
    ''' whether a success dialog is shown after the service accepts the document.
    ''' </summary>
    Public Sub LctoFisSai_Outras_Notas_Entradas(ByVal Cd_Lancamento As Integer, ByVal X_Exportacao_Unica As Boolean)
        ' The writer is created before the Try, so a failure to create comp.xml reaches the caller
        ' instead of Trata_Erros. Opening the path this way recreates the file, so each run
        ' replaces the previous export, and WriteStartDocument later declares UTF-8.
        Dim xmlDoc = New System.Xml.XmlTextWriter(My.Application.Info.DirectoryPath & "\WsMivorio\comp.xml", System.Text.Encoding.UTF8)
        ' Declared outside the Try so the Catch can append whatever the service returned to its
        ' message. It stays empty when the failure happens before the call.
        Dim Var_Retorno_WebService As String = ""
        ' Scratch value rebuilt from scratch for every CFOP, item and PIS/COFINS row, so nothing
        ' carries over between rows or sections.
        Dim Cd_Cfop As String = ""
        Try
            Dim xmlRequest = New System.Xml.XmlDocument
            Dim Ds_Sql As String
            ' Per-section counters that start at zero and are incremented before each element, so
            ' the first ITEM attribute written is 1. Rw_Pessoa is reused as the product-register
            ' counter.
            Dim Rw_Pessoa As Int64 = 0
            Dim Rw_Itens As Int64 = 0
            Dim Rw_SubsTributaria As Int64 = 0
            Dim Rw_Cfop As Int64 = 0
            Dim Rw_PisCofins As Int64 = 0
            Dim Rw_Centro_Custo As Int64 = 0

            Dim Rs_Pessoa As New ADODB.Recordset
            Dim Rs_Produtos As New ADODB.Recordset
            Dim Rs_Cobranca As New ADODB.Recordset
            Dim Rs_Itens As New ADODB.Recordset
            Dim Rs_PisCofins As New ADODB.Recordset
            Dim Rs_SubsTributaria As New ADODB.Recordset
            Dim Rs_CentroCusto As New ADODB.Recordset

            ' Each status update is followed by DoEvents so the label repaints while the export
            ' runs without otherwise yielding to the form.
            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações."
            System.Windows.Forms.Application.DoEvents()

            Dim Rs_Cfg_Exportacao As New ADODB.Recordset
            With Rs_Cfg_Exportacao
                ' A client-side cursor is used here and for every other recordset so that
                ' RecordCount returns the real row count that the emptiness checks depend on.
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            ' Only the first configuration row is read, and all the section flags below come from
            ' it, so its Recordset stays open until after the last section.
            Ds_Sql = "SELECT * FROM DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB " & _
                     "WHERE (CD_EMPRESA = " & Codigo_Empresa & ")"
            Rs_Cfg_Exportacao.Open(Ds_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            Ds_Sql = String.Empty

            ' Without a configuration row no flag can be read. The user is told where to configure
            ' it, and the method returns before Loading_Inicia with the writer closed and nothing
            ' written, so comp.xml is left empty and the service is not called.
            If Rs_Cfg_Exportacao.RecordCount <= 0 Then
                MsgBox("Nenhuma Configuração de Exportação Localizada!" & vbCrLf & _
                       "Verifique as Configurações de Exportação da Empresa Atual" & vbCrLf & _
                       "[Menu / Gerenciador Empresa / Configuração Exportação Contábil].", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Rs_Cfg_Exportacao.Close()
                Rs_Cfg_Exportacao = Nothing
                xmlDoc.Close()
                Return
            End If

            ' Root element with fixed ID and VERSAO attributes. Every section below is written as
            ' its child, and it is closed only after the last optional section.
            xmlDoc.WriteStartDocument()
            xmlDoc.WriteStartElement("MIVORIOEMPRESARIAL")
            xmlDoc.WriteAttributeString("ID", "INTEGRACAO")
            xmlDoc.WriteAttributeString("VERSAO", "1.0")

            ' Paired with Loading_Fim near the end of the Try.
            Loading_Inicia()

            ' Person section: a single PESSOA element built from the recordset's current row, with
            ' no loop and no empty check. It depends on the view returning the row for this
            ' posting.
            If (Rs_Cfg_Exportacao.Fields("X_WEBSERVICE_ENTRADA_PESSOA").Value = True) Then

                frm_Principal.st_Status.Text = "Aguarde... Gerando Pessoas."
                System.Windows.Forms.Application.DoEvents()

                With Rs_Pessoa
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With

                Ds_Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_PESSOAS " &
                         "WHERE CD_LANCAMENTO = " & Cd_Lancamento
                Rs_Pessoa.Open(Ds_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                Ds_Sql = String.Empty

                xmlDoc.WriteStartElement("PESSOA")
                ' Columns treated as always filled are written as they are, through implicit
                ' string conversion. Columns that may be Null are tested with IsDBNull and
                ' replaced by an empty element, so every tag is present.
                xmlDoc.WriteElementString("NOME", Rs_Pessoa.Fields("DS_ENTIDADE").Value)
                xmlDoc.WriteElementString("CNPJCPF", Rs_Pessoa.Fields("NR_CPFCNPJ").Value)
                xmlDoc.WriteElementString("SEQUENCIAL", Rs_Pessoa.Fields("NR_SEQUENCIAL").Value)
                xmlDoc.WriteElementString("ENDERECO", Rs_Pessoa.Fields("DS_ENDERECO").Value)
                xmlDoc.WriteElementString("NUMERO", Rs_Pessoa.Fields("NR_NUMERO").Value)

                If Not IsDBNull(Rs_Pessoa.Fields("DS_COMPLEMENTO").Value) Then
                    xmlDoc.WriteElementString("COMPLEMENTO", Rs_Pessoa.Fields("DS_COMPLEMENTO").Value)
                Else
                    xmlDoc.WriteElementString("COMPLEMENTO", "")
                End If

                xmlDoc.WriteElementString("BAIRRO", Rs_Pessoa.Fields("DS_BAIRRO").Value)
                xmlDoc.WriteElementString("UF", Rs_Pessoa.Fields("DS_UF").Value)
                xmlDoc.WriteElementString("CEP", Rs_Pessoa.Fields("NR_CEP").Value)

                If Not IsDBNull(Rs_Pessoa.Fields("NR_DDD").Value) Then
                    xmlDoc.WriteElementString("DDD", Rs_Pessoa.Fields("NR_DDD").Value)
                Else
                    xmlDoc.WriteElementString("DDD", "")
                End If

                If Not IsDBNull(Rs_Pessoa.Fields("NR_TELEFONE").Value) Then
                    xmlDoc.WriteElementString("TELEFONE", Rs_Pessoa.Fields("NR_TELEFONE").Value)
                Else
                    xmlDoc.WriteElementString("TELEFONE", "")
                End If

                xmlDoc.WriteElementString("INSCRICAOESTADUAL", Rs_Pessoa.Fields("NR_IE").Value)

                If Not IsDBNull(Rs_Pessoa.Fields("NR_INSCMUNICIPAL").Value) Then
                    xmlDoc.WriteElementString("INSCRICAOMUNICIPAL", Rs_Pessoa.Fields("NR_INSCMUNICIPAL").Value)
                Else
                    xmlDoc.WriteElementString("INSCRICAOMUNICIPAL", "")
                End If

                ' The Boolean converts implicitly to "True" or "False". When it is True, the state
                ' registration NR_IE is repeated as the producer registration; otherwise that
                ' element is empty.
                xmlDoc.WriteElementString("XPRODUTOR", Rs_Pessoa.Fields("X_PRODUTOR_RURAL").Value)
                If Rs_Pessoa.Fields("X_PRODUTOR_RURAL").Value = True Then
                    xmlDoc.WriteElementString("INSCRICAOPRODUTOR", Rs_Pessoa.Fields("NR_IE").Value)
                Else
                    xmlDoc.WriteElementString("INSCRICAOPRODUTOR", "")
                End If

                If Not IsDBNull(Rs_Pessoa.Fields("NR_IE_SUFRAMA").Value) Then
                    xmlDoc.WriteElementString("INSCRICAOSUFRAMA", Rs_Pessoa.Fields("NR_IE_SUFRAMA").Value)
                Else
                    xmlDoc.WriteElementString("INSCRICAOSUFRAMA", "")
                End If

                If Not IsDBNull(Rs_Pessoa.Fields("DS_EMAIL").Value) Then
                    xmlDoc.WriteElementString("EMAIL", Rs_Pessoa.Fields("DS_EMAIL").Value)
                Else
                    xmlDoc.WriteElementString("EMAIL", "")
                End If

                If Not IsDBNull(Rs_Pessoa.Fields("DS_HOME_PAGE").Value) Then
                    xmlDoc.WriteElementString("SITE", Rs_Pessoa.Fields("DS_HOME_PAGE").Value)
                Else
                    xmlDoc.WriteElementString("SITE", "")
                End If

                ' CODIGORAIS is written without a Null check, like NOME, CNPJCPF and the address
                ' fields above.
                xmlDoc.WriteElementString("CODIGORAIS", Rs_Pessoa.Fields("CD_RAIS").Value)
                xmlDoc.WriteEndElement()
                Rs_Pessoa.Close()
                Rs_Pessoa = Nothing

            End If

            'PRODUTOS
            '-----------------------------------------------------------------------------------------------------------------
            If (Rs_Cfg_Exportacao.Fields("X_WEBSERVICE_ENTRADA_PRODUTO").Value = True) Then

                ' Product register section: one CADASTROPRODUTOS element per distinct product on
                ' the posting, each wrapping a PRODUTOS element.
                frm_Principal.st_Status.Text = "Aguarde... Gerando Cadastro de Produtos - Itens."
                System.Windows.Forms.Application.DoEvents()

                With Rs_Produtos
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With

                ' The GROUP BY over the item view yields one row per distinct combination of these
                ' columns. A material that appears on several item lines of the note is therefore
                ' registered only once here, while the items section lists every line.
                Ds_Sql = "SELECT CD_MATERIAL, DS_MATERIAL, NR_CPFCNPJ_EMPRESA, CD_NCM, CD_GRUPO_MIVORIO_TRIBUTARIO, DS_UNIDADE, CD_TIPO_ITEM " & _
                         "FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ITENS " & _
                         "WHERE CD_LANCAMENTO = " & Cd_Lancamento & " " & _
                         "GROUP BY CD_MATERIAL, DS_MATERIAL, NR_CPFCNPJ_EMPRESA, CD_NCM, CD_GRUPO_MIVORIO_TRIBUTARIO, DS_UNIDADE, CD_TIPO_ITEM"
                Rs_Produtos.Open(Ds_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                Ds_Sql = String.Empty

                If Rs_Produtos.RecordCount > 0 Then

                    Rs_Produtos.MoveFirst()

                    While Rs_Produtos.EOF = False

                        ' Rw_Pessoa serves here as the product counter, numbering the ITEM
                        ' attribute 1, 2, 3 in the order the rows arrive.
                        Rw_Pessoa = Rw_Pessoa + 1

                        xmlDoc.WriteStartElement("CADASTROPRODUTOS")
                        xmlDoc.WriteAttributeString("ITEM", Rw_Pessoa)
                        xmlDoc.WriteStartElement("PRODUTOS")
                        xmlDoc.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                        ' CODIGO and REFERENCIA both carry CD_MATERIAL, and the same code is
                        ' written as CODIGOPRODUTO in the items, PIS/COFINS and substitution
                        ' sections.
                        xmlDoc.WriteElementString("CODIGO", Rs_Produtos.Fields("CD_MATERIAL").Value)
                        xmlDoc.WriteElementString("NOME", Rs_Produtos.Fields("DS_MATERIAL").Value)
                        xmlDoc.WriteElementString("REFERENCIA", Rs_Produtos.Fields("CD_MATERIAL").Value)

                        ' A non-numeric group code falls back to group "99". A Null group code
                        ' takes the same path, because IsNumeric returns False for DBNull.
                        If IsNumeric(Rs_Produtos.Fields("CD_GRUPO_MIVORIO_TRIBUTARIO").Value) Then
                            xmlDoc.WriteElementString("CODGRUPO", Rs_Produtos.Fields("CD_GRUPO_MIVORIO_TRIBUTARIO").Value)
                        Else
                            xmlDoc.WriteElementString("CODGRUPO", "99")
                        End If

                        If Not IsDBNull(Rs_Produtos.Fields("CD_NCM").Value) Then
                            ' Splits the stored NCM into 4-2-2 digits with dots; for example
                            ' "84713012" becomes "8471.30.12". A Null NCM writes an empty element.
                            xmlDoc.WriteElementString("NCM", Mid(Rs_Produtos.Fields("CD_NCM").Value, 1, 4) & "." & Mid(Rs_Produtos.Fields("CD_NCM").Value, 5, 2) & "." & Mid(Rs_Produtos.Fields("CD_NCM").Value, 7, 2))
                        Else
                            xmlDoc.WriteElementString("NCM", "")
                        End If

                        xmlDoc.WriteElementString("UNIDADE", Rs_Produtos.Fields("DS_UNIDADE").Value)
                        xmlDoc.WriteElementString("INDICADORTIPO", Rs_Produtos.Fields("CD_TIPO_ITEM").Value)

                        ' Two closes are needed, the first for PRODUTOS and the second for
                        ' CADASTROPRODUTOS, matching the two starts above.
                        xmlDoc.WriteEndElement()
                        xmlDoc.WriteEndElement()

                        Rs_Produtos.MoveNext()
                    End While
                End If

                Rs_Produtos.Close()
                Rs_Produtos = Nothing

                ' Reset after the product loop; no later section uses Rw_Pessoa.
                Rw_Pessoa = 0

            End If

            frm_Principal.st_Status.Text = "Aguarde... Gerando Cabeçalho do Lançamento."
            System.Windows.Forms.Application.DoEvents()

            ' Cd_Contas_Pagar becomes CHAVEORIGEM in the header and in every detail section that
            ' follows. It keeps "0" if the header view returns no row. The two IPI strings default
            ' to "0" for the same case.
            Dim Rs_Nota_Entrada As New ADODB.Recordset
            Dim Cd_Contas_Pagar As String = "0"
            Dim Vl_Icms_Isentos_Nota As String = "0"
            Dim Vl_Icms_Outros_Nota As String = "0"
            With Rs_Nota_Entrada
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Ds_Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ENTRADA " & _
                     "WHERE CD_LANCAMENTO = " & Cd_Lancamento
            Rs_Nota_Entrada.Open(Ds_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            Ds_Sql = String.Empty

            If Rs_Nota_Entrada.RecordCount > 0 Then

                ' Builds the origin key from the posting code; CD_LANCAMENTO 1234 gives
                ' "QEMP_COMP_OUT_1234". This single value ties every detail element to this
                ' header.
                Cd_Contas_Pagar = "QEMP_COMP_OUT_" & Rs_Nota_Entrada.Fields("CD_LANCAMENTO").Value
                ' With no IPI base, the whole VL_TOTAL is reported as "other" IPI, and the exempt
                ' amount stays "0".
                If Rs_Nota_Entrada.Fields("VL_BASE_IPI").Value = 0 Then
                    Vl_Icms_Outros_Nota = Rs_Nota_Entrada.Fields("VL_TOTAL").Value
                Else
                    Vl_Icms_Isentos_Nota = 0
                End If

                ' Status 4 overrides the step above and zeroes both IPI amounts, whatever the IPI
                ' base was.
                If Rs_Nota_Entrada.Fields("CD_STATUS").Value = 4 Then
                    Vl_Icms_Outros_Nota = 0
                    Vl_Icms_Isentos_Nota = 0
                End If

                ' Header element, always written when the header view has a row, independent of
                ' the configuration flags.
                xmlDoc.WriteStartElement("LCTOFISENTCABECALHO")
                xmlDoc.WriteElementString("CHAVEORIGEM", Cd_Contas_Pagar)
                xmlDoc.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                xmlDoc.WriteElementString("CODIGOFILIAL", Rs_Nota_Entrada.Fields("CD_FILIAL_MIVORIO").Value)
                xmlDoc.WriteElementString("CNPJCLIENTE", Rs_Nota_Entrada.Fields("NR_CPFCNPJ_FORNECEDOR").Value)

                ' DOCUMENTOINICIAL and DOCUMENTOFINAL both come from the same NR_DOCUMENTO, so the
                ' range covers one document.
                xmlDoc.WriteElementString("DOCUMENTOINICIAL", Trim(Rs_Nota_Entrada.Fields("NR_DOCUMENTO").Value))
                xmlDoc.WriteElementString("DOCUMENTOFINAL", Rs_Nota_Entrada.Fields("NR_DOCUMENTO").Value)

                xmlDoc.WriteElementString("ESPECIE", Rs_Nota_Entrada.Fields("DS_ESPECIE").Value)
                xmlDoc.WriteElementString("SERIE", Rs_Nota_Entrada.Fields("DS_SERIE").Value)

                If Not IsDBNull(Rs_Nota_Entrada.Fields("DS_SUBSERIE").Value) Then
                    xmlDoc.WriteElementString("SUBSERIE", Rs_Nota_Entrada.Fields("DS_SUBSERIE").Value)
                Else
                    xmlDoc.WriteElementString("SUBSERIE", "")
                End If

                ' Dates go through CDate and are written day-month-year with hyphens. The same
                ' pattern is used for DATALCTO below, but not for billing due dates.
                xmlDoc.WriteElementString("DATAEMISSAO", Format(CDate(Rs_Nota_Entrada.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"))
                xmlDoc.WriteElementString("DATAENTRADA", Format(CDate(Rs_Nota_Entrada.Fields("DT_ENTRADA").Value), "dd-MM-yyyy"))

                ' CD_STATUS 2 is the only status for which the accounting value, IPI base and IPI
                ' are exported. Any other status writes "0" here, and later CDSITUACAO "2" and
                ' CANCELADA "1".
                If Rs_Nota_Entrada.Fields("CD_STATUS").Value = 2 Then

                    ' Format uses the current culture's decimal separator, and Replace turns a
                    ' comma into a dot. Under a comma culture, 1234.5 formats to "1234,50" and is
                    ' written as "1234.50". The "0.00" pattern has no thousands separator, so the
                    ' only comma that can appear is the decimal one.
                    xmlDoc.WriteElementString("VALORCONTABIL", Replace(Format(CDbl(Rs_Nota_Entrada.Fields("VL_TOTAL").Value), "0.00"), ",", "."))
                Else
                    xmlDoc.WriteElementString("VALORCONTABIL", "0")
                End If

                If Rs_Nota_Entrada.Fields("CD_STATUS").Value = 2 Then

                    xmlDoc.WriteElementString("VALORBASEIPI", Replace(Format(CDbl(Rs_Nota_Entrada.Fields("VL_BASE_IPI").Value), "0.00"), ",", "."))
                Else
                    xmlDoc.WriteElementString("VALORBASEIPI", "0")
                End If

                If Rs_Nota_Entrada.Fields("CD_STATUS").Value = 2 Then

                    xmlDoc.WriteElementString("VALORIPI", Replace(Format(CDbl(Rs_Nota_Entrada.Fields("VL_IPI").Value), "0.00"), ",", "."))
                Else
                    xmlDoc.WriteElementString("VALORIPI", "0")
                End If

                xmlDoc.WriteElementString("VALORISENTASIPI", Vl_Icms_Isentos_Nota)
                ' The "other" value is a String filled by implicit conversion, so it carries no
                ' fixed decimals. A total of 150.5 becomes "150,5" under a comma culture and is
                ' written as "150.5". The exempt value is written without Replace because it only
                ' ever holds "0".
                xmlDoc.WriteElementString("VALOROUTRASIPI", Replace(Vl_Icms_Outros_Nota, ",", "."))

                'CONTRIBUINTE SIM NÃO
                If Rs_Nota_Entrada.Fields("NR_IE").Value = "ISENTO" Then
                    xmlDoc.WriteElementString("CONTRIBUINTE", "0")
                Else
                    xmlDoc.WriteElementString("CONTRIBUINTE", "1")
                End If

                xmlDoc.WriteElementString("VALORACRESCIMOFINANCEIRO", "0")
                xmlDoc.WriteElementString("SIGLAESTADOORIGEM", Rs_Nota_Entrada.Fields("DS_UF_ORIGEM").Value)
                xmlDoc.WriteElementString("CODRAIS", Rs_Nota_Entrada.Fields("CD_RAIS").Value)
                xmlDoc.WriteElementString("CODIGOHISTFIS", Rs_Nota_Entrada.Fields("CD_CODIGO_HIST_FIS").Value)
                xmlDoc.WriteElementString("COMPLHIST", Rs_Nota_Entrada.Fields("DS_CODIGO_HIST_FIS").Value)
                xmlDoc.WriteElementString("MODELOSINTEGRA", Rs_Nota_Entrada.Fields("CD_SINTEGRA").Value)

                ' When the note carries FUNRURAL, the header discount is forced to "0". The items
                ' section applies the same rule per line.
                If CDbl(Rs_Nota_Entrada.Fields("VL_FUNRURAL").Value) > 0 Then
                    xmlDoc.WriteElementString("VALORDESCONTO", "0")
                Else
                    xmlDoc.WriteElementString("VALORDESCONTO", Replace(Format(CDbl(Rs_Nota_Entrada.Fields("VL_DESCONTO").Value), "0.00"), ",", "."))
                End If

                xmlDoc.WriteElementString("VALORABATTRIBUTADO", Replace(Format(CDbl(Rs_Nota_Entrada.Fields("VL_ABTNAOTRIBUTADO").Value), "0.00"), ",", "."))
                xmlDoc.WriteElementString("VALORFRETE", Replace(Format(CDbl(Rs_Nota_Entrada.Fields("VL_FRETE").Value), "0.00"), ",", "."))
                xmlDoc.WriteElementString("VALOROUTRAS", Replace(Format(CDbl(Rs_Nota_Entrada.Fields("VL_OUTRAS").Value), "0.00"), ",", "."))
                xmlDoc.WriteElementString("VALORSEGURO", Replace(Format(CDbl(Rs_Nota_Entrada.Fields("VL_SEGURO").Value), "0.00"), ",", "."))
                xmlDoc.WriteElementString("EMITENTE", "P")

                If Not IsDBNull(Rs_Nota_Entrada.Fields("NR_CHAVE_NFE").Value) Then
                    xmlDoc.WriteElementString("CHAVENFE", Rs_Nota_Entrada.Fields("NR_CHAVE_NFE").Value)
                Else
                    xmlDoc.WriteElementString("CHAVENFE", "")
                End If

                If Not IsDBNull(Rs_Nota_Entrada.Fields("NR_CHAVE_NFE_REF").Value) Then
                    xmlDoc.WriteElementString("CHAVENFEREF", Rs_Nota_Entrada.Fields("NR_CHAVE_NFE_REF").Value)
                Else
                    xmlDoc.WriteElementString("CHAVENFEREF", "")
                End If

                ' The FUNRURAL base is the products value and the rate is the fixed literal "2.3",
                ' but only when VL_FUNRURAL is positive. VALORFUNRURAL itself is always written,
                ' giving "0.00" when there is none.
                If Rs_Nota_Entrada.Fields("VL_FUNRURAL").Value > 0 Then
                    xmlDoc.WriteElementString("BASECALCULOFUNRURAL", Replace(Format(CDbl(Rs_Nota_Entrada.Fields("VL_PRODUTOS").Value), "0.00"), ",", "."))
                Else
                    xmlDoc.WriteElementString("BASECALCULOFUNRURAL", "0")
                End If

                If Rs_Nota_Entrada.Fields("VL_FUNRURAL").Value > 0 Then
                    xmlDoc.WriteElementString("ALIQFUNRURAL", "2.3")
                Else
                    xmlDoc.WriteElementString("ALIQFUNRURAL", "0")
                End If

                'Tributo_Proprio_Produtor_Rural_PF
                xmlDoc.WriteElementString("VALORFUNRURAL", Replace(Format(CDbl(Rs_Nota_Entrada.Fields("VL_FUNRURAL").Value), "0.00"), ",", "."))
                xmlDoc.WriteElementString("FRETE", Rs_Nota_Entrada.Fields("CD_FRETE").Value)
                xmlDoc.WriteElementString("INDICADORPAGAMENTO", Rs_Nota_Entrada.Fields("CD_TIPO_PAGAMENTO").Value)

                ' Same status rule as the amounts: only status 2 reports CDSITUACAO "0" and
                ' CANCELADA "0".
                If Rs_Nota_Entrada.Fields("CD_STATUS").Value = 2 Then
                    xmlDoc.WriteElementString("CDSITUACAO", "0")
                Else
                    xmlDoc.WriteElementString("CDSITUACAO", "2")
                End If

                If Rs_Nota_Entrada.Fields("CD_STATUS").Value = 2 Then
                    xmlDoc.WriteElementString("CANCELADA", "0")
                Else
                    xmlDoc.WriteElementString("CANCELADA", "1")
                End If

                ' Fixed values the service expects in every header; they never come from the
                ' database.
                xmlDoc.WriteElementString("CONCILIADA", "0")
                xmlDoc.WriteElementString("DESFEITONEGOCIO", "0")
                xmlDoc.WriteElementString("ADICIONALISS", Rs_Nota_Entrada.Fields("DS_ADICIONALISS").Value)
                xmlDoc.WriteElementString("CODIGOREDUCAOZ", "")
                xmlDoc.WriteElementString("CODIGOUSUARIO", "0")
                xmlDoc.WriteElementString("ORIGEMDADO", "3")
                xmlDoc.WriteEndElement()

            End If

            frm_Principal.st_Status.Text = "Aguarde... Gerando Totais por Natureza - CFOP."
            System.Windows.Forms.Application.DoEvents()

            ' Per-CFOP totals are always queried, without a configuration flag. This view is
            ' filtered on CD_NOTA with the same posting code.
            Dim Rs_Cfop_Natureza As New ADODB.Recordset
            Dim Vl_Isentas As String = "0"
            Dim Vl_Outros As String = "0"
            With Rs_Cfop_Natureza
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Ds_Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ENTRADA_CFOP " & _
                     "WHERE CD_NOTA = " & Cd_Lancamento
            Rs_Cfop_Natureza.Open(Ds_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            Ds_Sql = String.Empty

            If Rs_Cfop_Natureza.RecordCount > 0 Then

                Rs_Cfop_Natureza.MoveFirst()

                While Rs_Cfop_Natureza.EOF = False

                    ' When the ICMS base equals the accounting value, both exempt and other
                    ' amounts are zero. Otherwise the difference plus FUNRURAL goes to exempt when
                    ' CD_INTF_BASE_ICMS is 1, and to other in any other case. For example,
                    ' accounting 1000, base 800, FUNRURAL 0 and flag 1 give exempt "200" and other
                    ' "0". Every row sets both values, so nothing leaks from the previous row.
                    If Rs_Cfop_Natureza.Fields("VL_BASE_ICMS").Value = Rs_Cfop_Natureza.Fields("VL_CONTABIL").Value Then
                        Vl_Isentas = 0
                        Vl_Outros = 0
                    End If

                    If Rs_Cfop_Natureza.Fields("VL_BASE_ICMS").Value <> Rs_Cfop_Natureza.Fields("VL_CONTABIL").Value Then
                        If Rs_Cfop_Natureza.Fields("CD_INTF_BASE_ICMS").Value = 1 Then
                            Vl_Isentas = (Rs_Cfop_Natureza.Fields("VL_CONTABIL").Value - Rs_Cfop_Natureza.Fields("VL_BASE_ICMS").Value) + Rs_Cfop_Natureza.Fields("VL_FUNRURAL").Value
                            Vl_Outros = 0
                        Else
                            Vl_Outros = (Rs_Cfop_Natureza.Fields("VL_CONTABIL").Value - Rs_Cfop_Natureza.Fields("VL_BASE_ICMS").Value) + Rs_Cfop_Natureza.Fields("VL_FUNRURAL").Value
                            Vl_Isentas = 0
                        End If
                    End If

                    ' The CFOP counter numbers the LCTOFISENTCFOP ITEM attribute from 1.
                    Rw_Cfop += 1

                    xmlDoc.WriteStartElement("LCTOFISENTCFOP")
                    xmlDoc.WriteAttributeString("ITEM", Rw_Cfop)
                    xmlDoc.WriteStartElement("CFOP")
                    xmlDoc.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                    xmlDoc.WriteElementString("CODIGOFILIAL", Rs_Cfop_Natureza.Fields("CD_FILIAL_MIVORIO").Value)
                    xmlDoc.WriteElementString("CHAVEORIGEM", Cd_Contas_Pagar)

                    ' Removes dots from the CFOP and then appends the accounting extension chosen
                    ' by payment type. Type 0 uses the cash extension; types 1 and 2 use the
                    ' regular one; any other type appends nothing. Spaces are stripped last, so
                    ' "1.102" with extension " 01" becomes "110201".
                    Cd_Cfop = Replace(Rs_Cfop_Natureza.Fields("DS_CFOP").Value, ".", "")

                    Select Case Rs_Cfop_Natureza.Fields("CD_TIPO_PAGAMENTO").Value
                        Case 0 : Cd_Cfop = Cd_Cfop & Rs_Cfop_Natureza.Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                        Case 1 : Cd_Cfop = Cd_Cfop & Rs_Cfop_Natureza.Fields("DS_EXTENSAO_CONTABIL").Value
                        Case 2 : Cd_Cfop = Cd_Cfop & Rs_Cfop_Natureza.Fields("DS_EXTENSAO_CONTABIL").Value
                    End Select

                    Cd_Cfop = Replace(Cd_Cfop, " ", "")

                    xmlDoc.WriteElementString("CODIGOCFOP", Cd_Cfop)


                    'ICMS

                    '0 = BAIXAS
                    '1 = ICMS
                    '2 = CONTABEIS
                    '3 = OPERAÇÕES ESPECIAIS
                    xmlDoc.WriteElementString("TIPOIMPOSTO", "1")
                    ' Reads the date and status from the header recordset, not from the CFOP row.
                    ' The header must therefore have been read before this loop and stay open
                    ' until the end.
                    xmlDoc.WriteElementString("DATALCTO", Format(CDate(Rs_Nota_Entrada.Fields("DT_ENTRADA").Value), "dd-MM-yyyy"))

                    If Rs_Nota_Entrada.Fields("CD_STATUS").Value = 2 Then
                        xmlDoc.WriteElementString("ALIQUOTAIMPOSTO", Replace(Format(CDbl(Rs_Cfop_Natureza.Fields("AL_ICMS").Value), "0.00"), ",", "."))
                        ' The accounting value sent is VL_CONTABIL plus VL_FUNRURAL; for example
                        ' 1000 and 15 give "1015.00". FUNRURAL is also added into the exempt or
                        ' other difference above.
                        xmlDoc.WriteElementString("VALORCONTABILIMPOSTO", Replace(Format(CDbl(Rs_Cfop_Natureza.Fields("VL_CONTABIL").Value + Rs_Cfop_Natureza.Fields("VL_FUNRURAL").Value), "0.00"), ",", "."))
                        xmlDoc.WriteElementString("BASECALCULOIMPOSTO", Replace(Format(CDbl(Rs_Cfop_Natureza.Fields("VL_BASE_ICMS").Value), "0.00"), ",", "."))
                        xmlDoc.WriteElementString("VALORIMPOSTO", Replace(Format(CDbl(Rs_Cfop_Natureza.Fields("VL_ICMS").Value), "0.00"), ",", "."))
                        xmlDoc.WriteElementString("ISENTAS", Replace(Vl_Isentas, ",", "."))
                        xmlDoc.WriteElementString("OUTRAS", Replace(Vl_Outros, ",", "."))
                    Else
                        ' For any header status other than 2, every amount of the CFOP line is
                        ' zero, matching the header's cancelled values.
                        xmlDoc.WriteElementString("ALIQUOTAIMPOSTO", "0")
                        xmlDoc.WriteElementString("VALORCONTABILIMPOSTO", "0")
                        xmlDoc.WriteElementString("BASECALCULOIMPOSTO", "0")
                        xmlDoc.WriteElementString("VALORIMPOSTO", "0")
                        xmlDoc.WriteElementString("ISENTAS", "0")
                        xmlDoc.WriteElementString("OUTRAS", "0")
                    End If

                    xmlDoc.WriteElementString("VALOREXVALORADICIONAL", "0")
                    xmlDoc.WriteElementString("CODIGOTABCTBFIS", "")
                    xmlDoc.WriteEndElement()

                    xmlDoc.WriteEndElement()

                    Rs_Cfop_Natureza.MoveNext()
                End While
            End If

            ' Closed without a flag check because this section is always opened.
            Rs_Cfop_Natureza.Close()
            Rs_Cfop_Natureza = Nothing

            ''''''PARCELAS

            If (Rs_Cfg_Exportacao.Fields("X_WEBSERVICE_ENTRADA_COBRANCA").Value = True) Then

                ' Billing section: one COBRANCA element holding one FATURA and one DUPLICATA per
                ' instalment row. It is skipped entirely when the view returns no rows.
                frm_Principal.st_Status.Text = "Aguarde... Gerando Dados da Cobrança."
                System.Windows.Forms.Application.DoEvents()

                With Rs_Cobranca
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With

                Ds_Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_PARCELAS " & _
                         "WHERE CD_LANCAMENTO = " & Cd_Lancamento
                Rs_Cobranca.Open(Ds_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                Ds_Sql = String.Empty

                If Rs_Cobranca.RecordCount > 0 Then

                    Rs_Cobranca.MoveFirst()

                    'LOOP DA COBRANÇA
                    xmlDoc.WriteStartElement("COBRANCA")

                    'LOOP DE FATURAMENTO / CONTAS A RECEBER
                    xmlDoc.WriteStartElement("FATURA")
                    ' The invoice number and net value come from the first instalment row only.
                    ' They are written once, before the instalment loop starts.
                    xmlDoc.WriteElementString("NUMERO", Rs_Cobranca.Fields("nFat").Value)
                    xmlDoc.WriteElementString("VALOR", Replace(Format(CDbl(Rs_Cobranca.Fields("vLiq").Value), "0.00"), ",", "."))
                    xmlDoc.WriteEndElement()

                    While Rs_Cobranca.EOF = False

                        'LOOP DE PARCELAS ou DUPLICATA
                        xmlDoc.WriteStartElement("DUPLICATA")
                        ' Each duplicate number is the instalment number followed by a hyphen and
                        ' the total row count. With three rows, instalment 1 is written as "1-3".
                        xmlDoc.WriteElementString("NUMERO", Rs_Cobranca.Fields("nDup").Value & "-" & Rs_Cobranca.RecordCount)
                        ' Due dates are written year-month-day, unlike the day-month-year dates
                        ' elsewhere in the document.
                        xmlDoc.WriteElementString("DATAVENCIMENTO", Format(CDate(Rs_Cobranca.Fields("dVenc").Value), "yyyy-MM-dd"))
                        xmlDoc.WriteElementString("VALOR", Replace(Format(CDbl(Rs_Cobranca.Fields("vDup").Value), "0.00"), ",", "."))
                        xmlDoc.WriteEndElement()

                        Rs_Cobranca.MoveNext()

                    End While

                    ' Closes COBRANCA after all DUPLICATA elements, so they stay its children
                    ' alongside FATURA.
                    xmlDoc.WriteEndElement()

                End If

                Rs_Cobranca.Close()
                Rs_Cobranca = Nothing
            End If

            'ITENS
            If (Rs_Cfg_Exportacao.Fields("X_WEBSERVICE_ENTRADA_ITENS").Value = True) Then

                frm_Principal.st_Status.Text = "Aguarde... Gerando Detalhamento Itens."
                System.Windows.Forms.Application.DoEvents()

                ' Declared as String and initialised from 0, so each starts as "0". Amounts
                ' assigned later also become strings by implicit conversion.
                Dim Vl_Isentas_Icms As String = 0
                Dim Vl_Outros_Icms As String = 0
                Dim Vl_Isentas_Ipi As String = 0
                Dim Vl_Outros_Ipi As String = 0

                With Rs_Itens
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With

                Ds_Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ITENS " & _
                         "WHERE CD_LANCAMENTO = " & Cd_Lancamento & " ORDER BY CD_MATERIAL"
                Rs_Itens.Open(Ds_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                Ds_Sql = String.Empty

                If Rs_Itens.RecordCount > 0 Then

                    Rs_Itens.MoveFirst()

                    While Rs_Itens.EOF = False

                        ' Item-level ICMS split. When base and total differ, the difference goes
                        ' to exempt if CD_INTF_BASE_ICMS is 1 and to other if not, but only when
                        ' the base does not exceed the total. A base larger than the total leaves
                        ' both at zero. For example, total 200, base 150 and flag 1 give exempt
                        ' "50". Unlike the CFOP totals, FUNRURAL is not added here.
                        If Rs_Itens.Fields("VL_BASE_ICMS").Value = Rs_Itens.Fields("VL_TOTAL").Value Then
                            Vl_Isentas_Icms = 0
                            Vl_Outros_Icms = 0
                        End If

                        If Rs_Itens.Fields("VL_BASE_ICMS").Value <> Rs_Itens.Fields("VL_TOTAL").Value Then

                            If Rs_Itens.Fields("CD_INTF_BASE_ICMS").Value = 1 Then
                                If Rs_Itens.Fields("VL_BASE_ICMS").Value <= Rs_Itens.Fields("VL_TOTAL").Value Then
                                    Vl_Isentas_Icms = Rs_Itens.Fields("VL_TOTAL").Value - Rs_Itens.Fields("VL_BASE_ICMS").Value
                                    Vl_Outros_Icms = 0
                                Else
                                    Vl_Isentas_Icms = 0
                                    Vl_Outros_Icms = 0
                                End If

                            Else
                                If Rs_Itens.Fields("VL_BASE_ICMS").Value <= Rs_Itens.Fields("VL_TOTAL").Value Then
                                    Vl_Outros_Icms = Rs_Itens.Fields("VL_TOTAL").Value - Rs_Itens.Fields("VL_BASE_ICMS").Value
                                    Vl_Isentas_Icms = 0
                                Else
                                    Vl_Isentas_Icms = 0
                                    Vl_Outros_Icms = 0
                                End If
                            End If

                        End If

                        ' Same IPI rule as the header: with no IPI base the whole line total is
                        ' "other" IPI, and otherwise both IPI amounts are zero.
                        If Rs_Itens.Fields("VL_BASE_IPI").Value = 0 Then
                            Vl_Outros_Ipi = Rs_Itens.Fields("VL_TOTAL").Value
                            Vl_Isentas_Ipi = 0
                        Else
                            Vl_Outros_Ipi = 0
                            Vl_Isentas_Ipi = 0
                        End If

                        ' The item counter provides both the ITEM attribute and SEQUENCIAL, so the
                        ' two always match.
                        Rw_Itens += 1

                        xmlDoc.WriteStartElement("LCTOFISENTITENS")
                        xmlDoc.WriteAttributeString("ITEM", Rw_Itens)
                        xmlDoc.WriteStartElement("PRODUTOSITENSNF")
                        xmlDoc.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                        xmlDoc.WriteElementString("CODIGOFILIAL", Rs_Itens.Fields("CD_FILIAL_MIVORIO").Value)
                        xmlDoc.WriteElementString("CHAVEORIGEM", Cd_Contas_Pagar)

                        ' Uses the item row's own entry date, while the PIS/COFINS and
                        ' substitution sections use the header's issue date.
                        xmlDoc.WriteElementString("DATALCTO", Format(CDate(Rs_Itens.Fields("DT_ENTRADA").Value), "dd-MM-yyyy"))

                        xmlDoc.WriteElementString("SEQUENCIAL", Rw_Itens)
                        xmlDoc.WriteElementString("CODIGOPRODUTO", Rs_Itens.Fields("CD_MATERIAL").Value)

                        Cd_Cfop = Replace(Rs_Itens.Fields("DS_CFOP").Value, ".", "")

                        Select Case Rs_Itens.Fields("CD_TIPO_PAGAMENTO").Value
                            Case 0 : Cd_Cfop = Cd_Cfop & Rs_Itens.Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                            Case 1 : Cd_Cfop = Cd_Cfop & Rs_Itens.Fields("DS_EXTENSAO_CONTABIL").Value
                            Case 2 : Cd_Cfop = Cd_Cfop & Rs_Itens.Fields("DS_EXTENSAO_CONTABIL").Value
                        End Select

                        Cd_Cfop = Replace(Cd_Cfop, " ", "")

                        ' Built the same way as the CFOP code in the totals section, so item and
                        ' total lines with the same CFOP and payment type match.
                        xmlDoc.WriteElementString("CFOP", Cd_Cfop)

                        xmlDoc.WriteElementString("SITUACAOTRITARIA", Rs_Itens.Fields("CD_SITTRIBUTARIA").Value)
                        xmlDoc.WriteElementString("UNIDADE", Rs_Itens.Fields("DS_UNIDADE").Value)
                        ' Item quantities and amounts use four decimals, against two in the header
                        ' and totals, with the same comma-to-dot conversion.
                        xmlDoc.WriteElementString("QUANTIDADE", Replace(Format(CDbl(Rs_Itens.Fields("NR_QUANTIDADE").Value), "0.0000"), ",", "."))
                        xmlDoc.WriteElementString("UNITARIO", Replace(Format(CDbl(Rs_Itens.Fields("VL_UNITARIO").Value), "0.0000"), ",", "."))
                        xmlDoc.WriteElementString("TOTAL", Replace(Format(CDbl(Rs_Itens.Fields("VL_TOTAL").Value), "0.0000"), ",", "."))
                        xmlDoc.WriteElementString("BASECALCULOICMS", Replace(Format(CDbl(Rs_Itens.Fields("VL_BASE_ICMS").Value), "0.0000"), ",", "."))
                        xmlDoc.WriteElementString("ALIQUOTAICMS", Replace(Format(CDbl(Rs_Itens.Fields("AL_ICMS").Value), "0.0000"), ",", "."))
                        xmlDoc.WriteElementString("VALORICMS", Replace(Format(CDbl(Rs_Itens.Fields("VL_ICMS").Value), "0.0000"), ",", "."))
                        ' Exempt and other values are strings from implicit conversion, so they
                        ' carry whatever decimals the subtraction produced, not a fixed four.
                        xmlDoc.WriteElementString("ISENTASICMS", Replace(Vl_Isentas_Icms, ",", "."))
                        xmlDoc.WriteElementString("OUTRASICMS", Replace(Vl_Outros_Icms, ",", "."))

                        xmlDoc.WriteElementString("BASECALCULOIPI", Replace(Format(CDbl(Rs_Itens.Fields("VL_BASE_IPI").Value), "0.0000"), ",", "."))
                        xmlDoc.WriteElementString("ALIQUOTAIPI", Replace(Format(CDbl(Rs_Itens.Fields("AL_IPI").Value), "0.0000"), ",", "."))
                        xmlDoc.WriteElementString("VALORIPI", Replace(Format(CDbl(Rs_Itens.Fields("VL_IPI").Value), "0.0000"), ",", "."))

                        xmlDoc.WriteElementString("ISENTASIPI", Replace(Vl_Isentas_Ipi, ",", "."))
                        xmlDoc.WriteElementString("OUTRASIPI", Replace(Vl_Outros_Ipi, ",", "."))

                        ' ISS is always sent as zero for these entries, and CSTISS below is always
                        ' empty.
                        xmlDoc.WriteElementString("BASECALCULOISS", "0")
                        xmlDoc.WriteElementString("ALIQUOTAISS", "0")
                        xmlDoc.WriteElementString("VALORISS", "0")
                        xmlDoc.WriteElementString("ISENTASISS", "0")
                        xmlDoc.WriteElementString("OUTRASISS", "0")

                        xmlDoc.WriteElementString("BASECALCULOSUBTRIBUT", Replace(Format(CDbl(Rs_Itens.Fields("VL_BASE_ICMS_SUBST").Value), "0.0000"), ",", "."))
                        xmlDoc.WriteElementString("ALIQSUBTRIBUT", Replace(Format(CDbl(Rs_Itens.Fields("AL_ICMS_SUBST").Value), "0.0000"), ",", "."))
                        xmlDoc.WriteElementString("VALORSUBTRIBUT", Replace(Format(CDbl(Rs_Itens.Fields("VL_ICMS_SUBST").Value), "0.0000"), ",", "."))

                        ' Same FUNRURAL rule as the header: a line with FUNRURAL sends a zero
                        ' discount.
                        If CDbl(Rs_Itens.Fields("VL_FUNRURAL").Value) > 0 Then
                            xmlDoc.WriteElementString("VALORDESCONTO", "0")
                        Else
                            xmlDoc.WriteElementString("VALORDESCONTO", Replace(Format(CDbl(Rs_Itens.Fields("VL_DESCONTO").Value), "0.0000"), ",", "."))
                        End If

                        xmlDoc.WriteElementString("VALORDESPESA", Replace(Format(CDbl(Rs_Itens.Fields("VL_OUTRAS").Value), "0.0000"), ",", "."))
                        xmlDoc.WriteElementString("TIPOESTOQUE", Rs_Itens.Fields("CD_TIPO_ESTOQUE").Value)
                        xmlDoc.WriteElementString("CSTIPI", Rs_Itens.Fields("CD_SITTRIBUTARIA_IPI_ENTRADA").Value)
                        xmlDoc.WriteElementString("CSTISS", "")

                        ' The substitution CST is only filled when the line has substituted ICMS;
                        ' otherwise it is sent empty.
                        If Rs_Itens.Fields("VL_ICMS_SUBST").Value = 0 Then
                            xmlDoc.WriteElementString("CSTSTICMS", "")
                        Else
                            xmlDoc.WriteElementString("CSTSTICMS", Rs_Itens.Fields("CD_SITTRIBUTARIA").Value)
                        End If

                        xmlDoc.WriteElementString("QTDESELOIPI", "")
                        ' Freight and insurance are converted implicitly, not formatted, so only
                        ' the decimal comma is swapped for a dot.
                        xmlDoc.WriteElementString("VLRFRETE", Replace(Rs_Itens.Fields("VL_FRETE").Value, ",", "."))
                        xmlDoc.WriteElementString("VLRSEGURO", Replace(Rs_Itens.Fields("VL_SEGURO").Value, ",", "."))

                        xmlDoc.WriteElementString("ABATNAOTRIB", "0")
                        xmlDoc.WriteElementString("OUTRASSUBTRIB", "0")
                        xmlDoc.WriteElementString("ISENTASSUBTRIB", "0")

                        ' A line flagged as moving stock sends movement indicator "1"; any other
                        ' value sends "0".
                        If Rs_Itens.Fields("X_ESTOQUE").Value = True Then
                            xmlDoc.WriteElementString("INDICADORMOVIMENTO", "1")
                        Else
                            xmlDoc.WriteElementString("INDICADORMOVIMENTO", "0")
                        End If

                        xmlDoc.WriteEndElement()

                        xmlDoc.WriteEndElement()

                        Rs_Itens.MoveNext()

                    End While

                End If

                Rs_Itens.Close() : Rs_Produtos = Nothing

            End If

            'PIS COFINS

            If (Rs_Cfg_Exportacao.Fields("X_WEBSERVICE_ENTRADA_PIS_COFINS").Value = True) Then

                ' PIS/COFINS section: one LCTOFISENTPISCOFINS element per row of its view, ordered
                ' by material like the items section.
                frm_Principal.st_Status.Text = "Aguarde... Gerando Detalhamento Itens PIS E COFINS"
                System.Windows.Forms.Application.DoEvents()

                With Rs_PisCofins
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With

                Ds_Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_PISCOFINS " & _
                         "WHERE CD_LANCAMENTO = " & Cd_Lancamento & " ORDER BY CD_MATERIAL"
                Rs_PisCofins.Open(Ds_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                Ds_Sql = String.Empty

                If Rs_PisCofins.RecordCount > 0 Then

                    Rs_PisCofins.MoveFirst()

                    While Rs_PisCofins.EOF = False

                        Rw_PisCofins += 1

                        xmlDoc.WriteStartElement("LCTOFISENTPISCOFINS")
                        xmlDoc.WriteAttributeString("ITEM", Rw_PisCofins)
                        xmlDoc.WriteStartElement("PISCOFINSPRODUTO")
                        xmlDoc.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                        xmlDoc.WriteElementString("CODIGOFILIAL", Rs_PisCofins.Fields("CD_FILIAL_MIVORIO").Value)
                        xmlDoc.WriteElementString("CHAVEORIGEM", Cd_Contas_Pagar)
                        ' The launch date here is the header's issue date, so the header recordset
                        ' must still be open.
                        xmlDoc.WriteElementString("DATALCTO", Format(CDate(Rs_Nota_Entrada.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"))
                        xmlDoc.WriteElementString("SEQUENCIAL", Rw_PisCofins)
                        xmlDoc.WriteElementString("CODIGOPRODUTO", Rs_PisCofins.Fields("CD_MATERIAL").Value)

                        ' The CFOP code is rebuilt with the same dot removal, payment-type
                        ' extension and space stripping used for items.
                        Cd_Cfop = Replace(Rs_PisCofins.Fields("DS_CFOP").Value, ".", "")

                        Select Case Rs_PisCofins.Fields("CD_TIPO_PAGAMENTO").Value
                            Case 0 : Cd_Cfop = Cd_Cfop & Rs_PisCofins.Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                            Case 1 : Cd_Cfop = Cd_Cfop & Rs_PisCofins.Fields("DS_EXTENSAO_CONTABIL").Value
                            Case 2 : Cd_Cfop = Cd_Cfop & Rs_PisCofins.Fields("DS_EXTENSAO_CONTABIL").Value
                        End Select

                        Cd_Cfop = Replace(Cd_Cfop, " ", "")

                        xmlDoc.WriteElementString("CFOP", Cd_Cfop)
                        ' Revenue and calculation base are both the line total formatted to four
                        ' decimals.
                        xmlDoc.WriteElementString("RECEITAPISCOFINS", Replace(Format(CDbl(Rs_PisCofins.Fields("VL_TOTAL").Value), "0.0000"), ",", "."))
                        xmlDoc.WriteElementString("BASECALCULOPISCOFINS", Replace(Format(CDbl(Rs_PisCofins.Fields("VL_TOTAL").Value), "0.0000"), ",", "."))

                        ' Quantity is only sent when the PIS/COFINS CST is 3; every other CST
                        ' sends "0".
                        If Rs_PisCofins.Fields("CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA").Value = 3 Then
                            xmlDoc.WriteElementString("QUANTIDADE", Replace(Format(CDbl(Rs_PisCofins.Fields("NR_QUANTIDADE").Value), "0.0000"), ",", "."))
                        Else
                            xmlDoc.WriteElementString("QUANTIDADE", "0")
                        End If

                        ' The same entry CST column is sent for both PIS and COFINS. The rates and
                        ' values are raw conversions with only the comma swapped.
                        xmlDoc.WriteElementString("CDSITUATRIBUTPIS", Rs_PisCofins.Fields("CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA").Value)
                        xmlDoc.WriteElementString("ALIQPIS", Replace(Rs_PisCofins.Fields("AL_PIS").Value, ",", "."))
                        xmlDoc.WriteElementString("VALORPIS", Replace(Rs_PisCofins.Fields("VL_PIS").Value, ",", "."))
                        xmlDoc.WriteElementString("CDSITUATRIBUTCOFINS", Rs_PisCofins.Fields("CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA").Value)
                        xmlDoc.WriteElementString("ALIQCOFINS", Replace(Rs_PisCofins.Fields("AL_COFINS").Value, ",", "."))
                        xmlDoc.WriteElementString("VALORCOFINS", Replace(Rs_PisCofins.Fields("VL_COFINS").Value, ",", "."))
                        xmlDoc.WriteElementString("PISSUBSTRIB", "0")
                        xmlDoc.WriteElementString("COFINSSUBSTRIB", "0")

                        ' A Null credit type sends an empty element instead of failing on the
                        ' conversion.
                        If Not IsDBNull(Rs_PisCofins.Fields("CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS").Value) Then
                            xmlDoc.WriteElementString("TIPOCREDITO", Rs_PisCofins.Fields("CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS").Value)
                        Else
                            xmlDoc.WriteElementString("TIPOCREDITO", "")
                        End If

                        xmlDoc.WriteEndElement()

                        xmlDoc.WriteEndElement()

                        Rs_PisCofins.MoveNext()

                    End While
                End If

                Rs_PisCofins.Close() : Rs_PisCofins = Nothing

            End If

            'SUBSTITUIÇÃO TRIBUTÁRIA
            If (Rs_Cfg_Exportacao.Fields("X_WEBSERVICE_ENTRADA_ST").Value = True) Then

                ' Tax substitution section: one LCTOFISENTSUBSTRIBUTARIA element per row of its
                ' view.
                frm_Principal.st_Status.Text = "Aguarde... Gerando Detalhamento Susb. Tributária "
                System.Windows.Forms.Application.DoEvents()

                With Rs_SubsTributaria
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With

                Ds_Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_SAIDAS_SUBSTITUICAO_TRIBUTARIA " & _
                         "WHERE CD_LANCAMENTO = " & Cd_Lancamento
                Rs_SubsTributaria.Open(Ds_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                Ds_Sql = String.Empty

                If Rs_SubsTributaria.RecordCount > 0 Then

                    Rs_SubsTributaria.MoveFirst()

                    While Rs_SubsTributaria.EOF = False

                        Rw_SubsTributaria += 1

                        xmlDoc.WriteStartElement("LCTOFISENTSUBSTRIBUTARIA")
                        xmlDoc.WriteAttributeString("ITEM", Rw_SubsTributaria)
                        xmlDoc.WriteStartElement("SUBSTTRIBUTARIA")
                        xmlDoc.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                        xmlDoc.WriteElementString("CODIGOFILIAL", Rs_SubsTributaria.Fields("CD_FILIAL_MIVORIO").Value)
                        xmlDoc.WriteElementString("CHAVEORIGEM", Cd_Contas_Pagar)
                        xmlDoc.WriteElementString("DATALCTO", Format(CDate(Rs_Nota_Entrada.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"))
                        xmlDoc.WriteElementString("SEQUENCIAL", Rw_SubsTributaria)
                        xmlDoc.WriteElementString("CODIGOPRODUTO", Rs_SubsTributaria.Fields("CD_MATERIAL").Value)
                        ' Here the CFOP only has its dots removed; no accounting extension is
                        ' appended, unlike the items and PIS/COFINS sections.
                        xmlDoc.WriteElementString("CFOP", Replace(Rs_SubsTributaria.Fields("DS_CFOP").Value, ".", ""))
                        xmlDoc.WriteElementString("VALORDESPESA", Replace(Format(CDbl(Rs_SubsTributaria.Fields("VL_DESPESAS_ACESSORIAS").Value), "0.00"), ",", "."))
                        xmlDoc.WriteElementString("CODIGOANTECIPACAO", Rs_SubsTributaria.Fields("CD_ANTECIPACAO").Value)
                        ' The rate is converted implicitly, not formatted, so only the decimal
                        ' comma is swapped for a dot.
                        xmlDoc.WriteElementString("ALIQIMPOSTOCFOP", Replace(Rs_SubsTributaria.Fields("Al_ICMS").Value, ",", "."))
                        xmlDoc.WriteElementString("CODIGOOPERACAOFIS", Rs_SubsTributaria.Fields("CD_OPERACAO_FISCAL").Value)
                        xmlDoc.WriteElementString("BASECALCULOSUBTRIBUT", Replace(Format(CDbl(Rs_SubsTributaria.Fields("VL_BASE_ICMS_SUBST").Value), "0.00"), ",", "."))
                        xmlDoc.WriteElementString("VALORSUBTRIBUT", Replace(Format(CDbl(Rs_SubsTributaria.Fields("Vl_ICMS_SUBST").Value), "0.00"), ",", "."))
                        xmlDoc.WriteElementString("BASECALCICMSPROP", "0")
                        xmlDoc.WriteElementString("VALORICMSPROP", "0")
                        ' The state comes from the header's origin state, not from the
                        ' substitution row.
                        xmlDoc.WriteElementString("SIGLAESTADO", Rs_Nota_Entrada.Fields("DS_UF_ORIGEM").Value)
                        xmlDoc.WriteElementString("CODIGOOBS", "")
                        xmlDoc.WriteElementString("COMPLOBS", "")
                        xmlDoc.WriteEndElement()

                        xmlDoc.WriteEndElement()

                        Rs_SubsTributaria.MoveNext()

                    End While

                End If

                Rs_SubsTributaria.Close() : Rs_SubsTributaria = Nothing

            End If

            If (Rs_Cfg_Exportacao.Fields("X_WEBSERVICE_ENTRADA_CENTRO_CUSTO").Value = True) Then

                ' Cost centre section: one LCTOCENTROCUSTO element per apportionment row, each
                ' with its centre code and percentage.
                frm_Principal.st_Status.Text = "Aguarde... Gerando Centro de Custo "
                System.Windows.Forms.Application.DoEvents()

                With Rs_CentroCusto
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With

                Ds_Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_CENTRO_CUSTO " & _
                         "WHERE CD_LANCAMENTO = " & Cd_Lancamento
                Rs_CentroCusto.Open(Ds_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                Ds_Sql = String.Empty

                If Rs_CentroCusto.RecordCount > 0 Then

                    Rs_CentroCusto.MoveFirst()

                    While Rs_CentroCusto.EOF = False

                        Rw_Centro_Custo += 1

                        xmlDoc.WriteStartElement("LCTOCENTROCUSTO")
                        xmlDoc.WriteAttributeString("ITEM", Rw_Centro_Custo)
                        xmlDoc.WriteStartElement("CENTROCUSTO")
                        xmlDoc.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                        xmlDoc.WriteElementString("CHAVEORIGEM", Cd_Contas_Pagar)
                        xmlDoc.WriteElementString("CODIGOCENTROCUSTO", Rs_CentroCusto.Fields("CD_CENTRO_CUSTO").Value)
                        ' Percentages are formatted to two decimals with a dot, so 33.333 becomes
                        ' "33.33". They are not checked to add up to any total.
                        xmlDoc.WriteElementString("PERCENTUAL", Replace(Format(CDbl(Rs_CentroCusto.Fields("NR_PERCENTUAL").Value), "0.00"), ",", "."))

                        xmlDoc.WriteEndElement()

                        xmlDoc.WriteEndElement()

                        Rs_CentroCusto.MoveNext()

                    End While

                End If

                Rs_CentroCusto.Close() : Rs_CentroCusto = Nothing

            End If

            ' Closes the MIVORIOEMPRESARIAL root, which must happen after the last section so all
            ' of them remain its children.
            xmlDoc.WriteEndElement()

            ' Closing flushes and releases comp.xml; it must come before the file is reopened for
            ' reading below.
            xmlDoc.Close()

            ' The header recordset is closed only now, because the CFOP, PIS/COFINS and
            ' substitution sections read from it.
            Rs_Nota_Entrada.Close()
            Rs_Nota_Entrada = Nothing

            ' State 1 is the ADO open state, so the configuration recordset is only closed if it
            ' is still open.
            If Rs_Cfg_Exportacao.State = 1 Then
                Rs_Cfg_Exportacao.Close()
            End If

            Rs_Cfg_Exportacao = Nothing

            Dim xmlText As String = ""
            Dim objStreamReader As IO.StreamReader
            ' Reads the whole written file back as text, then closes the reader before parsing.
            objStreamReader = IO.File.OpenText(My.Application.Info.DirectoryPath & "\WsMivorio\comp.xml")
            xmlText = objStreamReader.ReadToEnd()
            objStreamReader.Close()

            Dim xmlDocWs = New System.Xml.XmlDocument
            ' LoadXml parses the text, and the root element is what gets passed to the service. A
            ' malformed document fails here and goes to the Catch.
            xmlDocWs.LoadXml(xmlText)

            Dim myNode As System.Xml.XmlNode = xmlDocWs.DocumentElement

            ' The SOAP header carries CodTkWs as DevToken on the proxy for this call.
            Dim xmlHeaderTributario As nMivorioTributario.ValidationSoapHeader
            xmlHeaderTributario = New nMivorioTributario.ValidationSoapHeader()
            xmlHeaderTributario.DevToken = CodTkWs

            Dim ws_mivorio_tributario As New nMivorioTributario.Integracao_Mivorio_Tributario
            ws_mivorio_tributario.ValidationSoapHeaderValue = xmlHeaderTributario
            ' The proxy's address is replaced by Ds_Endereco_WebService, so the configured
            ' endpoint is used rather than the proxy's built-in URL.
            ws_mivorio_tributario.Url = Ds_Endereco_WebService

            frm_Principal.st_Status.Text = "Aguarde... Web Service."
            System.Windows.Forms.Application.DoEvents()

            ' Synchronous call that blocks until the service answers. Its text reply drives
            ' everything that follows and is kept for the error message.
            Var_Retorno_WebService = ws_mivorio_tributario.Lancamentos_Fiscal_Entradas(myNode)

            ' A reply is a success only when its first two characters are "OK"; any other reply
            ' goes to Trata_Erros with the full text.
            If Mid(Var_Retorno_WebService, 1, 2) = "OK" Then
                If X_Exportacao_Unica = True Then
                    ' The posting key is read as the 20 characters from position 20 of the reply.
                    ' When X_Exportacao_Unica is False, success shows no dialog, so repeated
                    ' exports run without user interaction.
                    MsgBox("Dados do WebService Validados com Sucesso. Chave Lançamento Entrada:" & Mid(Var_Retorno_WebService, 20, 20), MsgBoxStyle.Information, My.Application.Info.Title)
                End If

                ' The key is written back only when that substring is numeric, because it is
                ' concatenated unquoted into the UPDATE. The note row then gets the key and
                ' integration status 2.
                If IsNumeric(Mid(Var_Retorno_WebService, 20, 20)) Then
                    frm_Principal.st_Status.Text = "Aguarde... Gravando Chave"
                    CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET CD_CHAVE_MIVORIO_TRIBUTARIO = " & Mid(Var_Retorno_WebService, 20, 20) & ", CD_STATUS_INTEGRACAO_MIVORIO = 2 WHERE CD_NOTA = " & Cd_Lancamento)
                End If


            Else
                ' The failure is reported through Trata_Erros with the service's reply. No key or
                ' status is written to the note in this case.
                Call Trata_Erros("Falha no WebService de Lançamentos Fiscais Entradas!" & vbCrLf & Var_Retorno_WebService, "", Nothing)
            End If

            ' GravarMD5 runs after both the success and failure branches, for the note row
            ' identified by CD_NOTA.
            GravarMD5(String.Format("CD_NOTA = {0}", Cd_Lancamento), "TBL_NOTAS_EMITIDAS", "")

            frm_Principal.st_Status.Text = "Pronto."
            System.Windows.Forms.Application.DoEvents()

            ' The final status text and this call are only reached when nothing above threw.
            Loading_Fim()
        Catch ex As Exception
            ' The writer may already be closed or partly written, so any error from closing it
            ' here is ignored to keep the original exception the one reported.
            Try
                xmlDoc.Close()
                xmlDoc = Nothing
            Catch
            End Try

            ' The reported message combines the exception text, the method name from reflection
            ' and the service reply. The reply is empty if the failure happened before the call.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name & vbCrLf & "Retorno WebService: " & Var_Retorno_WebService, "", Nothing)
        End Try
    End Sub



End Class

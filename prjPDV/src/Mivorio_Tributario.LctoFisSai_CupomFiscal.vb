' Builds a fiscal-output XML file for one point-of-sale sale, or for all rows under one reduction
' Z code when X_Agrupado is set, then sends it to a SOAP web service and stores the key it
' returns. LctoFisSai_CupomFiscal runs a fixed sequence of ADODB queries. Each query feeds one
' section written straight to fat.xml through an XmlTextWriter: person, emitter, product catalog,
' header, CFOP totals, billing, item detail, PIS/COFINS and tax substitution. The header recordset
' stays open until the end because later sections read its emission date and origin state. Once
' the root element is closed, the file is read back and parsed, and its root is posted to the
' service; for an ungrouped export an "OK" reply writes the key back to TBL_PDV.
Imports System.Xml

Partial Public Class Mivorio_Tributario
    ''' <summary>
    ''' When X_Agrupado is False, Cd_Lancamento is matched against CD_PDV or CD_LANCAMENTO; when it
    ''' is True, it is matched against CD_REDUCAO_Z. Cod_Entidade is only used in grouped mode, to
    ''' pick the person row by CD_CLIENTE. X_Exportacao_Unica only decides whether the success
    ''' message box appears. Results reach the user through the status bar, MsgBox and Trata_Erros,
    ''' and reach the database through the UPDATE on TBL_PDV.
    ''' </summary>
    Public Sub LctoFisSai_CupomFiscal(ByVal Cd_Lancamento As Integer, ByVal X_Exportacao_Unica As Boolean, ByVal X_Agrupado As Boolean, ByVal Cod_Entidade As String)
        ' The writer opens a fixed path under the application folder, so each run overwrites the
        ' previous fat.xml, and the same path is read back after Close. It is declared outside the
        ' Try so that the Catch block can still reach it and close it.
        Dim Arquivo_XML = New XmlTextWriter(My.Application.Info.DirectoryPath & "\WsMivorio\fat.xml", System.Text.Encoding.UTF8)

        ' Retorno keeps the web-service reply. It starts empty, so the error text built in the
        ' Catch shows an empty reply when the failure happens before the call.
        Dim Retorno As String = ""
        ' The CFOP, item, PIS/COFINS and substitution sections all reuse this variable, and each
        ' assigns it afresh from DS_CFOP on every row before appending to it.
        Dim CFOP As String = ""

        Try
            Dim Documento As New XmlDocument()
            Dim SQL As String
            Dim Rst_LctoFisSai As ADODB.Recordset
            Dim Chave_LctoFisSai_ECF As String
            Dim ValorNegativoIsentas As String
            Dim ValorNegativoOutras As String
            Dim ValorNegativoIsentasIPI As String
            Dim ValorNegativoOutrasIPI As String
            ' Each counter numbers the ITEM attribute of one repeated section. Contador_Pessoas is
            ' shared by the product catalog and the item detail, and it is reset to 0 between
            ' them. Contador_Itens numbers the CFOP totals, and the other two number the
            ' PIS/COFINS and substitution rows.
            Dim Contador_Pessoas As Long = 0
            Dim Contador_PISCOFINS As Long = 0
            Dim Contador_Subst_Tributaria As Long = 0
            Dim Contador_Itens As Long = 0

            ' WriteStartDocument emits the XML declaration with the UTF-8 encoding given to the
            ' constructor. The root element opened next stays open until the final
            ' WriteEndElement, so every section below becomes one of its children.
            Arquivo_XML.WriteStartDocument()
            Arquivo_XML.WriteStartElement("MIVORIOEMPRESARIAL")
            Arquivo_XML.WriteAttributeString("ID", "INTEGRACAO")
            Arquivo_XML.WriteAttributeString("VERSAO", "1.0")

            ' Setting the status text and then calling DoEvents lets the form repaint while this
            ' long method runs on the UI thread; the same pair is repeated before each section.
            frm_Principal.st_Status.Text = "Aguarde... Gerando Pessoas."
            Application.DoEvents()

            Call Loading_Inicia()

            Dim Rst_Pessoas As New ADODB.Recordset

            Rst_Pessoas.ActiveConnection = ConexaoBd.CnBanco
            ' Every recordset here uses a client-side cursor because ADO then reports a real
            ' RecordCount. The RecordCount > 0 tests below rely on that, since server-side
            ' forward-only cursors can report -1.
            Rst_Pessoas.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            If Not X_Agrupado Then
                ' In ungrouped mode the person row is the one linked to the sale's CD_PDV.
                SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_PESSOAS WHERE CD_PDV = " & Cd_Lancamento
            Else
                ' Grouped mode uses the branch itself as the person. TOP 1 takes one row for the
                ' client code, and the _FILIAL columns are aliased to the names the ungrouped view
                ' returns, so the writing code below reads either shape unchanged. Single quotes
                ' in Cod_Entidade are doubled so the value stays inside the SQL string literal.
                SQL = "SELECT TOP 1 DS_FILIAL AS DS_ENTIDADE, NR_CPFCNPJ_FILIAL AS NR_CPFCNPJ, NR_SEQUENCIAL, NR_IE_FILIAL AS NR_IE, " _
                    & "DS_ENDERECO_FILIAL AS DS_ENDERECO, DS_COMPLEMENTO_FILIAL AS DS_COMPLEMENTO, DS_BAIRRO_FILIAL AS DS_BAIRRO, DS_LETRA_FILIAL AS DS_LETRA, NR_CEP_FILIAL AS NR_CEP, " _
                    & "NR_NUMERO_FILIAL AS NR_NUMERO, DS_HOME_PAGE_FILIAL AS DS_HOME_PAGE, DS_EMAIL_FILIAL AS DS_EMAIL, NR_DDD_FILIAL AS NR_DDD, NR_TELEFONE_FILIAL AS NR_TELEFONE, " _
                    & "NR_IE_SUFRAMA_FILIAL AS NR_IE_SUFRAMA, NR_INSCMUNICIPAL_FILIAL AS NR_INSCMUNICIPAL, NR_IE_PRODUTOR_RURAL_FILIAL AS NR_IE_PRODUTOR_RURAL_FILIAL, " _
                    & "CD_RAIS_FILIAL AS CD_RAIS, DS_CIDADE_FILIAL AS DS_CIDADE, DS_UF_FILIAL AS DS_UF, DS_COMPLEMENTO_FILIAL AS DS_COMPLEMENTO FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_PESSOAS WHERE CD_CLIENTE = '" & Replace(Cod_Entidade, "'", "''") & "'"
            End If
            Rst_Pessoas.Open(SQL)
            SQL = String.Empty

            ' PESSOA reads the current row right after Open without an EOF test, so the query is
            ' expected to return a row. Columns that may be NULL are tested with IsDBNull and
            ' written as empty elements, which keeps every tag present.
            Arquivo_XML.WriteStartElement("PESSOA")                                  '<PESSOA>
            Arquivo_XML.WriteElementString("NOME", Rst_Pessoas!DS_ENTIDADE)
            Arquivo_XML.WriteElementString("CNPJCPF", Rst_Pessoas!NR_CPFCNPJ)
            Arquivo_XML.WriteElementString("SEQUENCIAL", Rst_Pessoas!NR_SEQUENCIAL)
            Arquivo_XML.WriteElementString("ENDERECO", Rst_Pessoas!DS_ENDERECO)
            Arquivo_XML.WriteElementString("NUMERO", Rst_Pessoas!NR_NUMERO)
            If Not IsDBNull(Rst_Pessoas!DS_COMPLEMENTO) Then
                Arquivo_XML.WriteElementString("COMPLEMENTO", Rst_Pessoas!DS_COMPLEMENTO)
            Else
                Arquivo_XML.WriteElementString("COMPLEMENTO", "")
            End If
            Arquivo_XML.WriteElementString("BAIRRO", Rst_Pessoas!DS_BAIRRO)
            Arquivo_XML.WriteElementString("UF", Rst_Pessoas!DS_UF)
            Arquivo_XML.WriteElementString("CEP", Rst_Pessoas!NR_CEP)
            If Not IsDBNull(Rst_Pessoas!NR_DDD) Then
                Arquivo_XML.WriteElementString("DDD", Rst_Pessoas!NR_DDD)
            Else
                Arquivo_XML.WriteElementString("DDD", "")
            End If
            If Not IsDBNull(Rst_Pessoas!NR_TELEFONE) Then
                Arquivo_XML.WriteElementString("TELEFONE", Rst_Pessoas!NR_TELEFONE)
            Else
                Arquivo_XML.WriteElementString("TELEFONE", "")
            End If
            Arquivo_XML.WriteElementString("INSCRICAOESTADUAL", Rst_Pessoas!NR_IE)
            If Not IsDBNull(Rst_Pessoas!NR_INSCMUNICIPAL) Then
                Arquivo_XML.WriteElementString("INSCRICAOMUNICIPAL", Rst_Pessoas!NR_INSCMUNICIPAL)
            Else
                Arquivo_XML.WriteElementString("INSCRICAOMUNICIPAL", "")
            End If
            ' The grouped query does not select X_PRODUTOR_RURAL, so grouped mode writes a fixed
            ' "0" instead of reading that column.
            If Not X_Agrupado Then
                Arquivo_XML.WriteElementString("XPRODUTOR", Rst_Pessoas!X_PRODUTOR_RURAL)
            Else
                Arquivo_XML.WriteElementString("XPRODUTOR", "0")
            End If
            ' For a rural producer, the state registration NR_IE is repeated as the producer
            ' registration. Otherwise, and always in grouped mode, the tag is empty.
            If Not X_Agrupado Then
                If Rst_Pessoas!X_PRODUTOR_RURAL = True Then
                    Arquivo_XML.WriteElementString("INSCRICAOPRODUTOR", Rst_Pessoas!NR_IE)
                Else
                    Arquivo_XML.WriteElementString("INSCRICAOPRODUTOR", "")
                End If
            Else
                Arquivo_XML.WriteElementString("INSCRICAOPRODUTOR", "")
            End If
            If Not IsDBNull(Rst_Pessoas!NR_IE_SUFRAMA) Then
                Arquivo_XML.WriteElementString("INSCRICAOSUFRAMA", Rst_Pessoas!NR_IE_SUFRAMA)
            Else
                Arquivo_XML.WriteElementString("INSCRICAOSUFRAMA", "")
            End If
            If Not IsDBNull(Rst_Pessoas!DS_EMAIL) Then
                Arquivo_XML.WriteElementString("EMAIL", Rst_Pessoas!DS_EMAIL)
            Else
                Arquivo_XML.WriteElementString("EMAIL", "")
            End If
            If Not IsDBNull(Rst_Pessoas!DS_HOME_PAGE) Then
                Arquivo_XML.WriteElementString("SITE", Rst_Pessoas!DS_HOME_PAGE)
            Else
                Arquivo_XML.WriteElementString("SITE", "")
            End If
            Arquivo_XML.WriteElementString("CODIGORAIS", Rst_Pessoas!CD_RAIS)
            Arquivo_XML.WriteEndElement()                                           '</PESSOA>

            ' Each recordset is closed and released as soon as its section is written. Only the
            ' header recordset is kept open, because later sections read from it.
            Rst_Pessoas.Close()
            Rst_Pessoas = Nothing

            frm_Principal.st_Status.Text = "Aguarde... Gerando dados do Emitente."
            Application.DoEvents()

            Dim Rst_Emitente As New ADODB.Recordset

            Rst_Emitente.ActiveConnection = ConexaoBd.CnBanco
            Rst_Emitente.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            If Not X_Agrupado Then
                ' The emitter is looked up by sale code or by reduction Z code, the same key every
                ' other section uses for the chosen mode.
                SQL = "SELECT CNPJ, XNOME FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_EMITENTE WHERE CD_PDV = " & Cd_Lancamento
            Else
                SQL = "SELECT CNPJ, XNOME FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_EMITENTE WHERE CD_REDUCAO_Z = " & Cd_Lancamento
            End If
            Rst_Emitente.Open(SQL)
            SQL = String.Empty

            Arquivo_XML.WriteStartElement("EMITENTE")                                  '<EMITENTE>
            Arquivo_XML.WriteElementString("CNPJ", Rst_Emitente!CNPJ)
            Arquivo_XML.WriteElementString("NOME", Rst_Emitente!xNome)
            Arquivo_XML.WriteEndElement()                                           '</EMITENTE>

            Rst_Emitente.Close()
            Rst_Emitente = Nothing

            frm_Principal.st_Status.Text = "Aguarde... Gerando Cadastro de Produtos - Itens."
            Application.DoEvents()

            Dim Rst_CadastroItens As New ADODB.Recordset

            Rst_CadastroItens.ActiveConnection = ConexaoBd.CnBanco
            Rst_CadastroItens.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            If Not X_Agrupado Then
                ' A GROUP BY over every selected column collapses item lines into one row per
                ' distinct product description. A material sold on many lines is therefore listed
                ' once in the catalog, as long as its descriptive columns agree across those
                ' lines.
                SQL = "SELECT CD_MATERIAL, DS_MATERIAL, NR_CPFCNPJ_EMPRESA, CD_NCM, CD_GRUPO_MIVORIO_TRIBUTARIO, DS_UNIDADE, CD_TIPO_ITEM FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_ITENS WHERE CD_LANCAMENTO = " & Cd_Lancamento & " GROUP BY CD_MATERIAL, DS_MATERIAL, NR_CPFCNPJ_EMPRESA, CD_NCM, CD_GRUPO_MIVORIO_TRIBUTARIO, DS_UNIDADE, CD_TIPO_ITEM"
            Else
                SQL = "SELECT CD_MATERIAL, DS_MATERIAL, NR_CPFCNPJ_EMPRESA, CD_NCM, CD_GRUPO_MIVORIO_TRIBUTARIO, DS_UNIDADE, CD_TIPO_ITEM FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_ITENS WHERE CD_REDUCAO_Z  = " & Cd_Lancamento & " GROUP BY CD_MATERIAL, DS_MATERIAL, NR_CPFCNPJ_EMPRESA, CD_NCM, CD_GRUPO_MIVORIO_TRIBUTARIO, DS_UNIDADE, CD_TIPO_ITEM"
            End If
            Rst_CadastroItens.Open(SQL)
            SQL = String.Empty

            ' An empty result writes no CADASTROPRODUTOS element at all, and MoveFirst is only
            ' reached when rows exist.
            If Rst_CadastroItens.RecordCount > 0 Then
                Rst_CadastroItens.MoveFirst()
                Do While Not Rst_CadastroItens.EOF
                    ' Each catalog entry gets the next ITEM number, 1, 2, 3 in the order the rows
                    ' are read.
                    Contador_Pessoas = Contador_Pessoas + 1

                    Arquivo_XML.WriteStartElement("CADASTROPRODUTOS")                                                               '<CADASTROPRODUTOS>
                    Arquivo_XML.WriteAttributeString("ITEM", Contador_Pessoas)

                    Arquivo_XML.WriteStartElement("PRODUTOS")                                                                       '<PRODUTOS>
                    ' The company code is a class-level value that this method does not set; the
                    ' same value goes into CODIGOEMPRESA in every section.
                    Arquivo_XML.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                    Arquivo_XML.WriteElementString("CODIGO", Rst_CadastroItens!CD_MATERIAL)
                    Arquivo_XML.WriteElementString("NOME", Rst_CadastroItens!DS_MATERIAL)
                    ' REFERENCIA repeats the material code because the query has no separate
                    ' reference column.
                    Arquivo_XML.WriteElementString("REFERENCIA", Rst_CadastroItens!CD_MATERIAL)
                    ' Any group value that IsNumeric does not accept falls back to group "99".
                    If IsNumeric(Rst_CadastroItens!CD_GRUPO_MIVORIO_TRIBUTARIO) Then
                        Arquivo_XML.WriteElementString("CODGRUPO", Rst_CadastroItens!CD_GRUPO_MIVORIO_TRIBUTARIO)
                    Else
                        Arquivo_XML.WriteElementString("CODGRUPO", "99")
                    End If
                    If Not IsDBNull(Rst_CadastroItens!CD_NCM) Then
                        ' The NCM is split 4-2-2 with dots, so "84713012" becomes "8471.30.12".
                        ' Mid returns empty pieces for a shorter code, so "8471" becomes "8471..".
                        Arquivo_XML.WriteElementString("NCM", Mid(Rst_CadastroItens!CD_NCM, 1, 4) & "." & Mid(Rst_CadastroItens!CD_NCM, 5, 2) & "." & Mid(Rst_CadastroItens!CD_NCM, 7, 2))
                    Else
                        Arquivo_XML.WriteElementString("NCM", "")
                    End If
                    Arquivo_XML.WriteElementString("UNIDADE", Rst_CadastroItens!DS_UNIDADE)
                    Arquivo_XML.WriteElementString("INDICADORTIPO", Rst_CadastroItens!CD_TIPO_ITEM)
                    Arquivo_XML.WriteEndElement()                                                                                   '</PRODUTOS>

                    Arquivo_XML.WriteEndElement()                                                                               '</CADASTROPRODUTOS>

                    Rst_CadastroItens.MoveNext()
                Loop
            End If

            Rst_CadastroItens.Close()

            ' Resetting here makes the item-detail section, which reuses this counter, number its
            ' ITEM and SEQUENCIAL values from 1 again.
            Contador_Pessoas = 0
            Rst_CadastroItens = Nothing

            frm_Principal.st_Status.Text = "Aguarde... Gerando Cabeçalho do Lançamento."
            Application.DoEvents()

            Rst_LctoFisSai = New ADODB.Recordset
            ' These defaults remain when the header query returns no rows. In that case no
            ' LCTOFISSAICABECALHO is written, and CHAVEORIGEM carries "0" in the later sections.
            Chave_LctoFisSai_ECF = "0"
            ValorNegativoOutrasIPI = "0"
            ValorNegativoIsentasIPI = "0"

            With Rst_LctoFisSai
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                If Not X_Agrupado Then
                    SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV WHERE CD_LANCAMENTO = " & Cd_Lancamento
                Else
                    ' Grouped mode sums the money columns across the reduction Z and groups by the
                    ' descriptive ones. Only the row the recordset sits on after Open, which is
                    ' the first, is written.
                    SQL = "SELECT " _
                        & "CD_FILIAL_MIVORIO, NR_CPFCNPJ_FILIAL, DS_ESPECIE_NF, DS_SERIE, DS_SUBSERIE, DT_EMISSAO, CD_STATUS, DS_UF_ORIGEM, " _
                        & "CD_RAIS, CD_CODIGO_HIST_FIS, DS_CODIGO_HIST_FIS, CD_SINTEGRA, NR_CHAVE_NFE, NR_CHAVE_NFE_REF, CD_FRETE, DS_ADICIONALISS, " _
                        & "NR_DOCUMENTO_FINAL, NR_DOCUMENTO_INICIAL, SUM(VL_SEGURO) AS VL_SEGURO, SUM(VL_OUTRAS) AS VL_OUTRAS, " _
                        & "SUM(VL_FRETE) AS VL_FRETE, SUM(VL_ABTNAOTRIBUTADO) AS VL_ABTNAOTRIBUTADO, SUM(VL_DESCONTO) AS VL_DESCONTO, SUM(VL_TOTAL) AS VL_TOTAL, " _
                        & "SUM(VL_BASE_IPI) AS VL_BASE_IPI, SUM(VL_IPI) AS VL_IPI FROM dbo.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV WHERE CD_REDUCAO_Z = " & Cd_Lancamento _
                        & " GROUP BY CD_FILIAL_MIVORIO, NR_CPFCNPJ_FILIAL, DS_ESPECIE_NF, DS_SERIE, DS_SUBSERIE, DT_EMISSAO, CD_STATUS, DS_UF_ORIGEM, " _
                        & "CD_RAIS, CD_CODIGO_HIST_FIS, DS_CODIGO_HIST_FIS, CD_SINTEGRA, NR_CHAVE_NFE, NR_CHAVE_NFE_REF, CD_FRETE, DS_ADICIONALISS, " _
                        & "NR_DOCUMENTO_FINAL, NR_DOCUMENTO_INICIAL"
                End If
                .Open(SQL)
                SQL = String.Empty

                If .RecordCount > 0 Then
                    If X_Agrupado = False Then
                        ' The origin key is "QEMP_ECF_" plus the sale's CD_LANCAMENTO, or plus the
                        ' reduction Z code when grouped, so code 1234 gives "QEMP_ECF_1234". The
                        ' CFOP, item, PIS/COFINS and substitution sections write the same key as
                        ' CHAVEORIGEM, which ties them to this header.
                        Chave_LctoFisSai_ECF = "QEMP_ECF_" & .Fields!CD_LANCAMENTO.Value
                    Else
                        Chave_LctoFisSai_ECF = "QEMP_ECF_" & Cd_Lancamento
                    End If

                    ' With no IPI base, the whole total counts as "other" for IPI. Assigning the
                    ' Double to a String variable converts it through the current culture, which
                    ' is why the output lines below swap a comma for a dot.
                    If .Fields!VL_BASE_IPI.Value = 0 Then
                        ValorNegativoOutrasIPI = .Fields!VL_TOTAL.Value
                    Else
                        ValorNegativoIsentasIPI = 0
                    End If

                    ' Status 4 overrides the branch above and sends both IPI amounts as zero.
                    If .Fields!CD_STATUS.Value = 4 Then
                        ValorNegativoOutrasIPI = 0
                        ValorNegativoIsentasIPI = 0
                    End If

                    Arquivo_XML.WriteStartElement("LCTOFISSAICABECALHO")                        '<LCTOFISSAICABECALHO>
                    Arquivo_XML.WriteElementString("CHAVEORIGEM", Chave_LctoFisSai_ECF)
                    Arquivo_XML.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                    Arquivo_XML.WriteElementString("CODIGOFILIAL", .Fields!CD_FILIAL_MIVORIO.Value)
                    If Not X_Agrupado Then
                        Arquivo_XML.WriteElementString("CNPJCLIENTE", .Fields!NR_CPFCNPJ_CLIENTE.Value)
                    Else
                        Arquivo_XML.WriteElementString("CNPJCLIENTE", .Fields!NR_CPFCNPJ_FILIAL.Value)
                    End If
                    If Not X_Agrupado Then
                        Arquivo_XML.WriteElementString("DOCUMENTOINICIAL", Trim(.Fields!NR_DOCUMENTO.Value))
                        Arquivo_XML.WriteElementString("DOCUMENTOFINAL", .Fields!NR_DOCUMENTO.Value)
                    Else
                        Arquivo_XML.WriteElementString("DOCUMENTOINICIAL", Trim(.Fields!NR_DOCUMENTO_INICIAL.Value))
                        Arquivo_XML.WriteElementString("DOCUMENTOFINAL", .Fields!NR_DOCUMENTO_FINAL.Value)
                    End If
                    ' The species "NF/NFE" is shortened to "NF"; any other value passes through
                    ' unchanged.
                    If .Fields!DS_ESPECIE_NF.Value = "NF/NFE" Then
                        Arquivo_XML.WriteElementString("ESPECIE", "NF")
                    Else
                        Arquivo_XML.WriteElementString("ESPECIE", .Fields!DS_ESPECIE_NF.Value)
                    End If
                    Arquivo_XML.WriteElementString("SERIE", .Fields!DS_SERIE.Value)
                    Arquivo_XML.WriteElementString("SUBSERIE", .Fields!DS_SUBSERIE.Value)
                    ' Header and per-section dates are written as dd-MM-yyyy; the billing due
                    ' dates further down use yyyy-MM-dd instead.
                    Arquivo_XML.WriteElementString("DATAEMISSAO", Format(CDate(.Fields!DT_EMISSAO.Value), "dd-MM-yyyy"))
                    ' Only status 2 carries the accounting, IPI base and IPI values. Any other
                    ' status writes "0" for all three and is flagged further down with CDSITUACAO
                    ' 2 and CANCELADA 1.
                    If .Fields!CD_STATUS.Value = 2 Then
                        ' These CDbl values become text through the current culture, and a comma
                        ' decimal separator is replaced with a dot.
                        Arquivo_XML.WriteElementString("VALORCONTABIL", Replace(CDbl(.Fields!VL_TOTAL.Value), ",", "."))
                    Else
                        Arquivo_XML.WriteElementString("VALORCONTABIL", "0")
                    End If
                    If .Fields!CD_STATUS.Value = 2 Then
                        Arquivo_XML.WriteElementString("VALORBASEIPI", Replace(CDbl(.Fields!Vl_BASE_IPI.Value), ",", "."))
                    Else
                        Arquivo_XML.WriteElementString("VALORBASEIPI", "0")
                    End If
                    If .Fields!CD_STATUS.Value = 2 Then
                        Arquivo_XML.WriteElementString("VALORIPI", Replace(CDbl(.Fields!Vl_IPI.Value), ",", "."))
                    Else
                        Arquivo_XML.WriteElementString("VALORIPI", "0")
                    End If
                    ' These strings hold either "0" or a total converted with the current culture,
                    ' so 150,75 becomes "150.75". No fixed number of decimals is applied here,
                    ' unlike the Format-based values.
                    Arquivo_XML.WriteElementString("VALORISENTASIPI", Replace(ValorNegativoIsentasIPI, ",", "."))
                    Arquivo_XML.WriteElementString("VALOROUTRASIPI", Replace(ValorNegativoOutrasIPI, ",", "."))
                    If Not X_Agrupado Then
                        ' A client whose state registration is exactly "ISENTO" is sent as
                        ' non-contributor 0. Any other value gives 1, and so does grouped mode,
                        ' where the branch is the client.
                        If .Fields!NR_IE_CLIENTE.Value = "ISENTO" Then
                            Arquivo_XML.WriteElementString("CONTRIBUINTE", "0")
                        Else
                            Arquivo_XML.WriteElementString("CONTRIBUINTE", "1")
                        End If
                    Else
                        Arquivo_XML.WriteElementString("CONTRIBUINTE", "1")
                    End If
                    Arquivo_XML.WriteElementString("VALORACRESCIMOFINANCEIRO", "0")
                    Arquivo_XML.WriteElementString("SIGLAESTADOORIGEM", .Fields!DS_UF_ORIGEM.Value)
                    Arquivo_XML.WriteElementString("CODRAIS", .Fields!CD_RAIS.Value)
                    Arquivo_XML.WriteElementString("CODIGOHISTFIS", .Fields!CD_CODIGO_HIST_FIS.Value)
                    Arquivo_XML.WriteElementString("COMPLHIST", .Fields!DS_CODIGO_HIST_FIS.Value)
                    Arquivo_XML.WriteElementString("MODELOSINTEGRA", .Fields!CD_SINTEGRA.Value)
                    ' Format "0.00" fixes two decimals before the separator swap, so 12.5 under a
                    ' comma culture becomes "12,50" and then "12.50".
                    Arquivo_XML.WriteElementString("VALORDESCONTO", Replace(Format(CDbl(.Fields!VL_DESCONTO.Value), "0.00"), ",", "."))
                    Arquivo_XML.WriteElementString("VALORABATTRIBUTADO", Replace(Format(CDbl(.Fields!VL_ABTNAOTRIBUTADO.Value), "0.00"), ",", "."))
                    Arquivo_XML.WriteElementString("VALORFRETE", Replace(Format(CDbl(.Fields!VL_FRETE.Value), "0.00"), ",", "."))
                    Arquivo_XML.WriteElementString("VALOROUTRAS", Replace(Format(CDbl(.Fields!VL_OUTRAS.Value), "0.00"), ",", "."))
                    Arquivo_XML.WriteElementString("VALORSEGURO", Replace(Format(CDbl(.Fields!VL_SEGURO.Value), "0.00"), ",", "."))
                    Arquivo_XML.WriteElementString("EMITENTE", "P")
                    If Not IsDBNull(.Fields!NR_CHAVE_NFE.Value) Then
                        Arquivo_XML.WriteElementString("CHAVENFE", .Fields!NR_CHAVE_NFE.Value)
                    Else
                        Arquivo_XML.WriteElementString("CHAVENFE", "")
                    End If
                    If Not IsDBNull(.Fields!NR_CHAVE_NFE_REF.Value) Then
                        Arquivo_XML.WriteElementString("CHAVENFEREF", .Fields!NR_CHAVE_NFE_REF.Value)
                    Else
                        Arquivo_XML.WriteElementString("CHAVENFEREF", "")
                    End If
                    Arquivo_XML.WriteElementString("FRETE", .Fields!CD_FRETE.Value)
                    If Not X_Agrupado Then
                        ' The grouped header query does not select CD_TIPO_PAGAMENTO, so grouped
                        ' mode writes "0" as the payment indicator.
                        Arquivo_XML.WriteElementString("INDICADORPAGAMENTO", .Fields!CD_TIPO_PAGAMENTO.Value)
                    Else
                        Arquivo_XML.WriteElementString("INDICADORPAGAMENTO", "0")
                    End If
                    ' Status 2 maps to situation 0 and not cancelled. Every other status,
                    ' including 4, maps to situation 2 and cancelled.
                    If .Fields!CD_STATUS.Value = 2 Then
                        Arquivo_XML.WriteElementString("CDSITUACAO", "0")
                    Else
                        Arquivo_XML.WriteElementString("CDSITUACAO", "2")
                    End If
                    If .Fields!CD_STATUS.Value = 2 Then
                        Arquivo_XML.WriteElementString("CANCELADA", "0")
                    Else
                        Arquivo_XML.WriteElementString("CANCELADA", "1")
                    End If
                    Arquivo_XML.WriteElementString("CONCILIADA", "0")
                    Arquivo_XML.WriteElementString("DESFEITONEGOCIO", "0")
                    Arquivo_XML.WriteElementString("ADICIONALISS", .Fields!DS_ADICIONALISS.Value)
                    ' CODIGOREDUCAOZ reuses the origin key rather than a separate reduction Z
                    ' number.
                    Arquivo_XML.WriteElementString("CODIGOREDUCAOZ", Chave_LctoFisSai_ECF)

                    Arquivo_XML.WriteElementString("CODIGOUSUARIO", "0")
                    Arquivo_XML.WriteElementString("ORIGEMDADO", "3")
                    Arquivo_XML.WriteEndElement()                                           '</LCTOFISSAICABECALHO>

                End If

            End With

            frm_Principal.st_Status.Text = "Aguarde... Gerando Totais por Natureza - CFOP."
            Application.DoEvents()

            Dim Rst_TotalCFOP As New ADODB.Recordset
            ValorNegativoIsentas = "0"
            ValorNegativoOutras = "0"

            Rst_TotalCFOP.ActiveConnection = ConexaoBd.CnBanco
            Rst_TotalCFOP.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            If Not X_Agrupado Then
                SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_CFOP WHERE CD_LANCAMENTO = " & Cd_Lancamento
            Else
                ' Grouped CFOP totals sum ICMS, ICMS base and accounting value across the
                ' reduction Z. Rows are grouped per CFOP, rate, payment type, extensions,
                ' accounting table, branch and base-interface code.
                SQL = "SELECT " _
                    & "CD_INTF_BASE_ICMS, CD_FILIAL_MIVORIO, CD_TIPO_PAGAMENTO, DS_EXTENSAO_CONTABIL_AVISTA, DS_EXTENSAO_CONTABIL, AL_ICMS, CD_TABELA_CONTABIL, DS_CFOP, " _
                    & "SUM(VL_ICMS) AS VL_ICMS, SUM(VL_BASE_ICMS) AS VL_BASE_ICMS, SUM(VL_CONTABIL) AS VL_CONTABIL FROM dbo.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_CFOP WHERE CD_REDUCAO_Z = " & Cd_Lancamento _
                    & " GROUP BY CD_INTF_BASE_ICMS, CD_FILIAL_MIVORIO, CD_TIPO_PAGAMENTO, DS_EXTENSAO_CONTABIL_AVISTA, DS_EXTENSAO_CONTABIL, AL_ICMS, CD_TABELA_CONTABIL, DS_CFOP"
            End If
            Rst_TotalCFOP.Open(SQL)
            SQL = String.Empty

            If Rst_TotalCFOP.RecordCount > 0 Then
                Rst_TotalCFOP.MoveFirst()
                Do While Not Rst_TotalCFOP.EOF
                    ' Each row sets isentas and outras afresh. When the base equals the accounting
                    ' value, both are 0. Otherwise the difference goes to isentas when
                    ' CD_INTF_BASE_ICMS is 1, and to outras for any other code. For example,
                    ' accounting 100 and base 60 with code 1 gives ISENTAS "40" and OUTRAS "0".
                    If Rst_TotalCFOP!VL_BASE_ICMS.Value = Rst_TotalCFOP!VL_CONTABIL.Value Then
                        ValorNegativoIsentas = 0
                        ValorNegativoOutras = 0
                    End If
                    If Rst_TotalCFOP!VL_BASE_ICMS.Value <> Rst_TotalCFOP!VL_CONTABIL.Value Then
                        If Rst_TotalCFOP!CD_INTF_BASE_ICMS.Value = 1 Then
                            ValorNegativoIsentas = Rst_TotalCFOP!VL_CONTABIL.Value - Rst_TotalCFOP!VL_BASE_ICMS.Value
                            ValorNegativoOutras = 0
                        Else
                            ValorNegativoOutras = Rst_TotalCFOP!VL_CONTABIL.Value - Rst_TotalCFOP!VL_BASE_ICMS.Value
                            ValorNegativoIsentas = 0
                        End If
                    End If
                    Contador_Itens = Contador_Itens + 1

                    Arquivo_XML.WriteStartElement("LCTOFISSAICFOP")                         '<LCTOFISSAICFOP>
                    Arquivo_XML.WriteAttributeString("ITEM", Contador_Itens)

                    Arquivo_XML.WriteStartElement("CFOP")                                   '<CFOP>
                    Arquivo_XML.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                    Arquivo_XML.WriteElementString("CODIGOFILIAL", Rst_TotalCFOP!CD_FILIAL_MIVORIO.Value)
                    Arquivo_XML.WriteElementString("CHAVEORIGEM", Chave_LctoFisSai_ECF)
                    ' The CFOP code is DS_CFOP with its dots removed, plus an accounting
                    ' extension, with spaces stripped last. Payment type 0 takes the cash
                    ' extension, types 1 and 2 take the other extension, and any other type adds
                    ' nothing. For example, "5.102" with extension "01" gives "510201". The item,
                    ' PIS/COFINS and substitution sections repeat this rule, so a change must be
                    ' made in all four.
                    CFOP = Replace(Rst_TotalCFOP!DS_CFOP.Value, ".", "")
                    Select Case Rst_TotalCFOP!CD_TIPO_PAGAMENTO.Value
                        Case 0
                            CFOP = CFOP & Rst_TotalCFOP!DS_EXTENSAO_CONTABIL_AVISTA.Value
                        Case 1
                            CFOP = CFOP & Rst_TotalCFOP!DS_EXTENSAO_CONTABIL.Value
                        Case 2
                            CFOP = CFOP & Rst_TotalCFOP!DS_EXTENSAO_CONTABIL.Value
                    End Select

                    CFOP = Replace(CFOP, " ", "")

                    Arquivo_XML.WriteElementString("CODIGOCFOP", CFOP)
                    Arquivo_XML.WriteElementString("TIPOIMPOSTO", "1")
                    Arquivo_XML.WriteElementString("ALIQUOTAIMPOSTO", Replace(Format(CDbl(Rst_TotalCFOP!AL_ICMS.Value), "0.00"), ",", "."))
                    ' The date comes from the header recordset, which is still open and positioned
                    ' on its first row. It is closed only after the last section, so moving that
                    ' Close earlier would break this section and the ones after it.
                    Arquivo_XML.WriteElementString("DATALCTO", Format(CDate(Rst_LctoFisSai!DT_EMISSAO.Value), "dd-MM-yyyy"))
                    Arquivo_XML.WriteElementString("VALORCONTABILIMPOSTO", Replace(Format(CDbl(Rst_TotalCFOP!VL_CONTABIL.Value), "0.00"), ",", "."))
                    Arquivo_XML.WriteElementString("BASECALCULOIMPOSTO", Replace(Format(CDbl(Rst_TotalCFOP!VL_BASE_ICMS.Value), "0.00"), ",", "."))
                    Arquivo_XML.WriteElementString("VALORIMPOSTO", Replace(Format(CDbl(Rst_TotalCFOP!VL_ICMS.Value), "0.00"), ",", "."))
                    Arquivo_XML.WriteElementString("ISENTAS", Replace(ValorNegativoIsentas, ",", "."))
                    Arquivo_XML.WriteElementString("OUTRAS", Replace(ValorNegativoOutras, ",", "."))
                    Arquivo_XML.WriteElementString("VALOREXVALORADICIONAL", "0")
                    If Not IsDBNull(Rst_TotalCFOP!CD_TABELA_CONTABIL.Value) Then
                        Arquivo_XML.WriteElementString("CODIGOTABCTBFIS", Rst_TotalCFOP!CD_TABELA_CONTABIL.value)
                    Else
                        Arquivo_XML.WriteElementString("CODIGOTABCTBFIS", "")
                    End If
                    Arquivo_XML.WriteEndElement()                                           '</CFOP>

                    Arquivo_XML.WriteEndElement()                                           '</LCTOFISSAICFOP>

                    Rst_TotalCFOP.MoveNext()
                Loop
            End If

            Rst_TotalCFOP.Close()

            Rst_TotalCFOP = Nothing

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados da Cobrança."
            Application.DoEvents()

            Dim Rst_Cobrança As New ADODB.Recordset

            Rst_Cobrança.ActiveConnection = ConexaoBd.CnBanco
            Rst_Cobrança.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            If Not X_Agrupado Then
                SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_PARCELAS WHERE CD_PDV = " & Cd_Lancamento
            Else
                SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_PARCELAS WHERE CD_REDUCAO_Z = " & Cd_Lancamento
            End If
            Rst_Cobrança.Open(SQL)
            SQL = String.Empty

            ' FATURA is written once from the first parcel row. The loop then starts on that same
            ' row, so every parcel, including the first, becomes a DUPLICATA. With no parcels, the
            ' whole COBRANCA element is omitted.
            If Rst_Cobrança.RecordCount > 0 Then
                Rst_Cobrança.MoveFirst()

                Arquivo_XML.WriteStartElement("COBRANCA")                                   '<COBRANCA>

                Arquivo_XML.WriteStartElement("FATURA")                                     '<FATURA>
                Arquivo_XML.WriteElementString("NUMERO", Rst_Cobrança!nFat.Value)
                Arquivo_XML.WriteElementString("VALOR", Replace(Format(CDbl(Rst_Cobrança!vLiq.Value), "0.00"), ",", "."))
                Arquivo_XML.WriteEndElement()                                               '</FATURA>

                Do While Not Rst_Cobrança.EOF

                    Arquivo_XML.WriteStartElement("DUPLICATA")                              '<DUPLICATA>
                    ' The duplicate number is nDup, a dash and the total parcel count, so parcel 2
                    ' of 3 gives "2-3".
                    Arquivo_XML.WriteElementString("NUMERO", Rst_Cobrança!nDup.Value & "-" & Rst_Cobrança.RecordCount)
                    Arquivo_XML.WriteElementString("DATAVENCIMENTO", Format(CDate(Rst_Cobrança!dVenc.Value), "yyyy-MM-dd"))
                    Arquivo_XML.WriteElementString("VALOR", Replace(Format(CDbl(Rst_Cobrança!vDup.Value), "0.00"), ",", "."))
                    Arquivo_XML.WriteEndElement()                                           '</DUPLICATA>
                    Rst_Cobrança.MoveNext()
                Loop

                Arquivo_XML.WriteEndElement()                                           '</COBRANCA>

            End If

            Rst_Cobrança.Close()
            Rst_Cobrança = Nothing

            frm_Principal.st_Status.Text = "Aguarde... Gerando Detalhamento Itens."
            Application.DoEvents()

            Dim Rst_LctoFisSaiItens As New ADODB.Recordset

            ' These are declared As String but initialised with 0, so they start as "0". The loop
            ' below overwrites all four on every item row.
            Dim Key_ISSIsentas As String = 0
            Dim Key_ISSOutras As String = 0

            Dim Key_ISSOutrasIPI As String = 0
            Dim Key_ISSIsentasIPI As String = 0

            With Rst_LctoFisSaiItens

                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                If Not X_Agrupado Then
                    SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_ITENS WHERE CD_LANCAMENTO = " & Cd_Lancamento & " ORDER BY CD_MATERIAL"
                Else
                    ' Grouped items are summed per material, CFOP, tax codes, rates and stock
                    ' flags. One row may therefore stand for many sale lines, with summed
                    ' quantities and totals.
                    SQL = "SELECT " _
                        & "CD_FILIAL_MIVORIO, CD_MATERIAL, DS_CFOP, CD_TIPO_PAGAMENTO, DS_EXTENSAO_CONTABIL_AVISTA, DS_EXTENSAO_CONTABIL, DS_SITTRIBUTARIA, " _
                        & "DS_UNIDADE, AL_ICMS, AL_IPI, Al_ICMS_SUBST, CD_TIPO_ESTOQUE, CD_SITTRIBUTARIA_IPI_SAIDA, CD_INTF_BASE_ICMS, X_ESTOQUE, SUM(VL_SEGURO) AS VL_SEGURO, " _
                        & "SUM(VL_FRETE) AS VL_FRETE, SUM(VL_OUTRAS) AS VL_OUTRAS, SUM(VL_ICMS_SUBST) AS VL_ICMS_SUBST, SUM(VL_BASE_ICMS_SUBST) AS VL_BASE_ICMS_SUBST, " _
                        & "SUM(VL_IPI) AS VL_IPI, SUM(VL_ICMS) AS VL_ICMS, SUM(VL_UNITARIO) AS VL_UNITARIO, SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, SUM(VL_BASE_IPI) AS VL_BASE_IPI, " _
                        & "SUM(VL_BASE_ICMS) AS VL_BASE_ICMS, SUM(VL_TOTAL) AS VL_TOTAL FROM dbo.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_ITENS " _
                        & "WHERE CD_REDUCAO_Z = " & Cd_Lancamento _
                        & " GROUP BY CD_FILIAL_MIVORIO, CD_MATERIAL, DS_CFOP, CD_TIPO_PAGAMENTO, DS_EXTENSAO_CONTABIL_AVISTA, DS_EXTENSAO_CONTABIL, DS_SITTRIBUTARIA, " _
                        & "DS_UNIDADE, AL_ICMS, AL_IPI, Al_ICMS_SUBST, CD_TIPO_ESTOQUE, CD_SITTRIBUTARIA_IPI_SAIDA, CD_INTF_BASE_ICMS, X_ESTOQUE"
                End If
                .Open(SQL)
                SQL = String.Empty

                If .RecordCount > 0 Then
                    .MoveFirst()
                    Do While Not .EOF

                        ' This is the same split as the CFOP totals, but measured against
                        ' VL_TOTAL. The part of the total outside the ICMS base goes to isentas
                        ' when CD_INTF_BASE_ICMS is 1, and to outras otherwise. For example, total
                        ' 50, base 0 and code 2 gives OUTRASICMS "50".
                        If .Fields!VL_BASE_ICMS.Value = .Fields!VL_TOTAL.Value Then
                            Key_ISSIsentas = 0
                            Key_ISSOutras = 0
                        End If

                        If .Fields!VL_BASE_ICMS.Value <> .Fields!VL_TOTAL.Value Then
                            If .Fields!CD_INTF_BASE_ICMS.Value = 1 Then
                                Key_ISSIsentas = .Fields!VL_TOTAL.Value - .Fields!VL_BASE_ICMS.Value
                                Key_ISSOutras = 0
                            Else
                                Key_ISSOutras = .Fields!VL_TOTAL.Value - .Fields!VL_BASE_ICMS.Value
                                Key_ISSIsentas = 0
                            End If
                        End If

                        ' IPI follows the header rule for each item. No IPI base puts the whole
                        ' total into outras IPI; a nonzero base leaves both at zero.
                        If .Fields!VL_BASE_IPI.Value = 0 Then
                            Key_ISSOutrasIPI = .Fields!VL_TOTAL.Value
                            Key_ISSIsentasIPI = 0
                        Else
                            Key_ISSIsentasIPI = 0
                            Key_ISSOutrasIPI = 0
                        End If

                        ' The count continues from the reset after the catalog, so both the ITEM
                        ' attribute and SEQUENCIAL run 1, 2, 3 across items.
                        Contador_Pessoas = Contador_Pessoas + 1

                        Arquivo_XML.WriteStartElement("LCTOFISSAIITENS")                                                                '<LCTOFISSAIITENS>
                        Arquivo_XML.WriteAttributeString("ITEM", Contador_Pessoas)

                        Arquivo_XML.WriteStartElement("PRODUTOSITENSNF")                                                                '<PRODUTOSITENSNF>
                        Arquivo_XML.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                        Arquivo_XML.WriteElementString("CODIGOFILIAL", .Fields!Cd_Filial_Mivorio.Value)
                        Arquivo_XML.WriteElementString("CHAVEORIGEM", Chave_LctoFisSai_ECF)
                        Arquivo_XML.WriteElementString("DATALCTO", Format(CDate(Rst_LctoFisSai!DT_EMISSAO.Value), "dd-MM-yyyy"))
                        Arquivo_XML.WriteElementString("SEQUENCIAL", Contador_Pessoas)
                        Arquivo_XML.WriteElementString("CODIGOPRODUTO", .Fields!CD_MATERIAL.Value)
                        CFOP = Replace(.Fields!DS_CFOP.Value, ".", "")
                        Select Case .Fields!CD_TIPO_PAGAMENTO.Value
                            Case 0
                                CFOP = CFOP & .Fields!DS_EXTENSAO_CONTABIL_AVISTA.Value
                            Case 1
                                CFOP = CFOP & .Fields!DS_EXTENSAO_CONTABIL.Value
                            Case 2
                                CFOP = CFOP & .Fields!DS_EXTENSAO_CONTABIL.Value
                        End Select

                        CFOP = Replace(CFOP, " ", "")

                        Arquivo_XML.WriteElementString("CFOP", CFOP)
                        Arquivo_XML.WriteElementString("SITUACAOTRITARIA", .Fields!DS_SITTRIBUTARIA.Value)
                        Arquivo_XML.WriteElementString("UNIDADE", .Fields!DS_UNIDADE.Value)
                        Arquivo_XML.WriteElementString("QUANTIDADE", Replace(Format(CDbl(.Fields!NR_QUANTIDADE.Value), "0.0000"), ",", "."))
                        ' The unit price is total divided by quantity, not the VL_UNITARIO column.
                        ' In grouped mode it is therefore the average over the summed lines. For
                        ' example, total 10 over quantity 4 gives "2.5000".
                        Arquivo_XML.WriteElementString("UNITARIO", Replace(Format(CDbl(.Fields!VL_TOTAL.Value) / CDbl(.Fields!NR_QUANTIDADE.Value), "0.0000"), ",", "."))
                        Arquivo_XML.WriteElementString("TOTAL", Replace(Format(CDbl(.Fields!VL_TOTAL.Value), "0.0000"), ",", "."))
                        Arquivo_XML.WriteElementString("BASECALCULOICMS", Replace(Format(CDbl(.Fields!VL_BASE_ICMS.Value), "0.0000"), ",", "."))
                        Arquivo_XML.WriteElementString("ALIQUOTAICMS", Replace(Format(CDbl(.Fields!AL_ICMS.Value), "0.0000"), ",", "."))
                        Arquivo_XML.WriteElementString("VALORICMS", Replace(Format(CDbl(.Fields!VL_ICMS.Value), "0.0000"), ",", "."))
                        Arquivo_XML.WriteElementString("ISENTASICMS", Replace(Key_ISSIsentas, ",", "."))
                        Arquivo_XML.WriteElementString("OUTRASICMS", Replace(Key_ISSOutras, ",", "."))
                        Arquivo_XML.WriteElementString("BASECALCULOIPI", Replace(Format(CDbl(.Fields!VL_BASE_IPI.Value), "0.0000"), ",", "."))
                        Arquivo_XML.WriteElementString("ALIQUOTAIPI", Replace(Format(CDbl(.Fields!AL_IPI.Value), "0.0000"), ",", "."))
                        Arquivo_XML.WriteElementString("VALORIPI", Replace(Format(CDbl(.Fields!VL_IPI.Value), "0.0000"), ",", "."))
                        Arquivo_XML.WriteElementString("ISENTASIPI", Replace(Key_ISSIsentasIPI, ",", "."))
                        Arquivo_XML.WriteElementString("OUTRASIPI", Replace(Key_ISSOutrasIPI, ",", "."))
                        ' ISS fields, the item discount and several substitution fields are fixed
                        ' at "0" or empty for every item.
                        Arquivo_XML.WriteElementString("BASECALCULOISS", "0")
                        Arquivo_XML.WriteElementString("ALIQUOTAISS", "0")
                        Arquivo_XML.WriteElementString("VALORISS", "0")
                        Arquivo_XML.WriteElementString("ISENTASISS", "0")
                        Arquivo_XML.WriteElementString("OUTRASISS", "0")
                        Arquivo_XML.WriteElementString("BASECALCULOSUBTRIBUT", Replace(Format(CDbl(.Fields!VL_BASE_ICMS_SUBST.Value), "0.0000"), ",", "."))
                        Arquivo_XML.WriteElementString("ALIQSUBTRIBUT", Replace(Format(CDbl(.Fields!Al_ICMS_SUBST.Value), "0.0000"), ",", "."))
                        Arquivo_XML.WriteElementString("VALORSUBTRIBUT", Replace(Format(CDbl(.Fields!VL_ICMS_SUBST.Value), "0.0000"), ",", "."))
                        Arquivo_XML.WriteElementString("VALORDESCONTO", "0")
                        Arquivo_XML.WriteElementString("VALORDESPESA", Replace(Format(CDbl(.Fields!VL_OUTRAS.Value), "0.0000"), ",", "."))
                        Arquivo_XML.WriteElementString("TIPOESTOQUE", .Fields!CD_TIPO_ESTOQUE.Value)
                        Arquivo_XML.WriteElementString("CSTIPI", .Fields!CD_SITTRIBUTARIA_IPI_SAIDA.Value)
                        Arquivo_XML.WriteElementString("CSTISS", "")
                        ' The substitution CST is filled only when the item carries substitution
                        ' ICMS, and then it repeats the ICMS situation code.
                        If .Fields!VL_ICMS_SUBST.Value = 0 Then
                            Arquivo_XML.WriteElementString("CSTSTICMS", "")
                        Else
                            Arquivo_XML.WriteElementString("CSTSTICMS", .Fields!DS_SITTRIBUTARIA.Value)
                        End If
                        Arquivo_XML.WriteElementString("QTDESELOIPI", "")
                        ' Freight and insurance skip Format, so their decimals follow the value's
                        ' own text: 5 gives "5" and 2,5 gives "2.5".
                        Arquivo_XML.WriteElementString("VLRFRETE", Replace(.Fields!VL_FRETE.Value, ",", "."))
                        Arquivo_XML.WriteElementString("VLRSEGURO", Replace(.Fields!VL_SEGURO.Value, ",", "."))
                        Arquivo_XML.WriteElementString("ABATNAOTRIB", "0")
                        Arquivo_XML.WriteElementString("OUTRASSUBTRIB", "0")
                        Arquivo_XML.WriteElementString("ISENTASSUBTRIB", "0")
                        ' Items flagged X_ESTOQUE are sent as stock movement 1; all others are
                        ' sent as 0.
                        If .Fields!X_ESTOQUE.Value = True Then
                            Arquivo_XML.WriteElementString("INDICADORMOVIMENTO", "1")
                        Else
                            Arquivo_XML.WriteElementString("INDICADORMOVIMENTO", "0")
                        End If
                        Arquivo_XML.WriteEndElement()                                                                               '</PRODUTOSITENSNF>

                        Arquivo_XML.WriteEndElement()                                                                           '</LCTOFISSAIITENS>

                        .MoveNext()
                    Loop
                End If

                .Close()

            End With

            frm_Principal.st_Status.Text = "Aguarde... Gerando Detalhamento Itens PIS E COFINS"
            Application.DoEvents()

            Dim Rst_PISCofins As New ADODB.Recordset

            Rst_PISCofins.ActiveConnection = ConexaoBd.CnBanco
            Rst_PISCofins.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            If Not X_Agrupado Then
                ' Ungrouped PIS/COFINS rows are filtered by CD_PDV and ordered by material.
                ' Grouped rows sum PIS, COFINS and total per material, CFOP, situation code, rates
                ' and debit type.
                SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_PIS_COFINS WHERE CD_PDV = " & Cd_Lancamento & " ORDER BY CD_MATERIAL"
            Else
                SQL = "SELECT " _
                    & "CD_FILIAL_MIVORIO, CD_MATERIAL, DS_CFOP, CD_TIPO_PAGAMENTO, DS_EXTENSAO_CONTABIL_AVISTA, DS_EXTENSAO_CONTABIL, " _
                    & "CD_SITTRIBUTARIA_PIS_COFINS_SAIDA, AL_PIS, AL_COFINS, CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS, SUM(VL_COFINS) AS VL_COFINS, SUM(VL_PIS) AS VL_PIS, " _
                    & "SUM(VL_TOTAL) AS VL_TOTAL FROM dbo.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_PIS_COFINS  WHERE CD_REDUCAO_Z = " & Cd_Lancamento _
                    & " GROUP BY CD_FILIAL_MIVORIO, CD_MATERIAL, DS_CFOP, CD_TIPO_PAGAMENTO, DS_EXTENSAO_CONTABIL_AVISTA, DS_EXTENSAO_CONTABIL, CD_SITTRIBUTARIA_PIS_COFINS_SAIDA, AL_PIS, AL_COFINS, CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS"
            End If
            Rst_PISCofins.Open(SQL)
            SQL = String.Empty

            If Rst_PISCofins.RecordCount > 0 Then
                Rst_PISCofins.MoveFirst()
                Do While Not Rst_PISCofins.EOF()
                    Contador_PISCOFINS = Contador_PISCOFINS + 1

                    Arquivo_XML.WriteStartElement("LCTOFISSAIPISCOFINS")                                                                '<LCTOFISSAIPISCOFINS>
                    Arquivo_XML.WriteAttributeString("ITEM", Contador_PISCOFINS)

                    Arquivo_XML.WriteStartElement("PISCOFINSPRODUTO")                                                                   '<PISCOFINSPRODUTO>
                    Arquivo_XML.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                    Arquivo_XML.WriteElementString("CODIGOFILIAL", Rst_PISCofins!CD_FILIAL_MIVORIO.Value)
                    Arquivo_XML.WriteElementString("CHAVEORIGEM", Chave_LctoFisSai_ECF)
                    Arquivo_XML.WriteElementString("DATALCTO", Format(CDate(Rst_LctoFisSai!DT_EMISSAO.Value), "dd-MM-yyyy"))
                    Arquivo_XML.WriteElementString("SEQUENCIAL", Contador_PISCOFINS)
                    Arquivo_XML.WriteElementString("CODIGOPRODUTO", Rst_PISCofins!CD_MATERIAL.Value)
                    CFOP = Replace(Rst_PISCofins!DS_CFOP.Value, ".", "")
                    Select Case Rst_PISCofins!CD_TIPO_PAGAMENTO.Value
                        Case 0
                            CFOP = CFOP & Rst_PISCofins!DS_EXTENSAO_CONTABIL_AVISTA.Value
                        Case 1
                            CFOP = CFOP & Rst_PISCofins!DS_EXTENSAO_CONTABIL.Value
                        Case 2
                            CFOP = CFOP & Rst_PISCofins!DS_EXTENSAO_CONTABIL.Value
                    End Select

                    CFOP = Replace(CFOP, " ", "")

                    Arquivo_XML.WriteElementString("CFOP", CFOP)
                    ' Revenue and calculation base are both the row total, and QUANTIDADE is
                    ' always "1", so each row is sent as a single value-based line.
                    Arquivo_XML.WriteElementString("RECEITAPISCOFINS", Replace(Format(CDbl(Rst_PISCofins!VL_TOTAL.Value), "0.0000"), ",", "."))
                    Arquivo_XML.WriteElementString("BASECALCULOPISCOFINS", Replace(Format(CDbl(Rst_PISCofins!VL_TOTAL.Value), "0.0000"), ",", "."))
                    Arquivo_XML.WriteElementString("QUANTIDADE", "1")
                    ' The same situation code is sent for PIS and for COFINS.
                    Arquivo_XML.WriteElementString("CDSITUATRIBUTPIS", Rst_PISCofins!CD_SITTRIBUTARIA_PIS_COFINS_SAIDA.Value)
                    ' Rates and values here skip Format, so their decimal count follows the stored
                    ' value after the comma-to-dot swap.
                    Arquivo_XML.WriteElementString("ALIQPIS", Replace(Rst_PISCofins!Al_PIS.Value, ",", "."))
                    Arquivo_XML.WriteElementString("VALORPIS", Replace(Rst_PISCofins!VL_PIS.Value, ",", "."))
                    Arquivo_XML.WriteElementString("CDSITUATRIBUTCOFINS", Rst_PISCofins!CD_SITTRIBUTARIA_PIS_COFINS_SAIDA.Value)
                    Arquivo_XML.WriteElementString("ALIQCOFINS", Replace(Rst_PISCofins!Al_Cofins.Value, ",", "."))
                    Arquivo_XML.WriteElementString("VALORCOFINS", Replace(Rst_PISCofins!VL_Cofins.Value, ",", "."))
                    Arquivo_XML.WriteElementString("PISSUBSTRIB", "0")
                    Arquivo_XML.WriteElementString("COFINSSUBSTRIB", "0")
                    If Not IsDBNull(Rst_PISCofins!CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS.Value) Then
                        Arquivo_XML.WriteElementString("TIPODEBITO", Rst_PISCofins!CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS.Value)
                    Else
                        Arquivo_XML.WriteElementString("TIPODEBITO", "")
                    End If
                    Arquivo_XML.WriteEndElement()                                                                                       '</PISCOFINSPRODUTO>

                    Arquivo_XML.WriteEndElement()                                                                                   '</LCTOFISSAIPISCOFINS>

                    Rst_PISCofins.MoveNext()
                Loop
            End If

            Rst_PISCofins.Close()

            Rst_PISCofins = Nothing

            frm_Principal.st_Status.Text = "Aguarde... Gerando Detalhamento Susb. Tributária "
            Application.DoEvents()

            Dim Rst_SubstTributaria As New ADODB.Recordset

            Rst_SubstTributaria.ActiveConnection = ConexaoBd.CnBanco
            Rst_SubstTributaria.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            If Not X_Agrupado Then
                ' Substitution rows are filtered by CD_PDV or, in grouped mode, summed per
                ' material, CFOP, anticipation code, ICMS rate and fiscal operation.
                SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_SUBSTITUICAO_TRIBUTARIA WHERE CD_PDV = " & Cd_Lancamento
            Else
                SQL = "SELECT " _
                    & "CD_FILIAL_MIVORIO, CD_MATERIAL, DS_CFOP, CD_TIPO_PAGAMENTO, DS_EXTENSAO_CONTABIL_AVISTA, DS_EXTENSAO_CONTABIL, " _
                    & "CD_ANTECIPACAO, Al_ICMS, CD_OPERACAO_FISCAL, SUM(VL_BASE_ICMS_SUBST) AS VL_BASE_ICMS_SUBST, SUM(Vl_ICMS_SUBST) AS Vl_ICMS_SUBST, " _
                    & "SUM(VL_DESPESAS_ACESSORIAS) AS VL_DESPESAS_ACESSORIAS FROM dbo.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_SUBSTITUICAO_TRIBUTARIA WHERE CD_REDUCAO_Z = " & Cd_Lancamento _
                    & " GROUP BY CD_FILIAL_MIVORIO, CD_MATERIAL, DS_CFOP, CD_TIPO_PAGAMENTO, DS_EXTENSAO_CONTABIL_AVISTA, DS_EXTENSAO_CONTABIL, " _
                    & "CD_ANTECIPACAO, Al_ICMS, CD_OPERACAO_FISCAL"
            End If
            Rst_SubstTributaria.Open(SQL)
            SQL = String.Empty

            If Rst_SubstTributaria.RecordCount > 0 Then
                Rst_SubstTributaria.MoveFirst()
                Do While Not Rst_SubstTributaria.EOF()
                    Contador_Subst_Tributaria = Contador_Subst_Tributaria + 1

                    Arquivo_XML.WriteStartElement("LCTOFISSAISUBSTRIBUTARIA")                                                           '<LCTOFISSAISUBSTRIBUTARIA>
                    Arquivo_XML.WriteAttributeString("ITEM", Contador_Subst_Tributaria)

                    Arquivo_XML.WriteStartElement("SUBSTTRIBUTARIA")                                                                    '<SUBSTTRIBUTARIA>
                    Arquivo_XML.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                    Arquivo_XML.WriteElementString("CODIGOFILIAL", Rst_SubstTributaria!CD_FILIAL_MIVORIO.Value)
                    Arquivo_XML.WriteElementString("CHAVEORIGEM", Chave_LctoFisSai_ECF)
                    Arquivo_XML.WriteElementString("DATALCTO", Format(CDate(Rst_LctoFisSai!DT_EMISSAO.Value), "dd-MM-yyyy"))
                    Arquivo_XML.WriteElementString("SEQUENCIAL", Contador_Subst_Tributaria)
                    Arquivo_XML.WriteElementString("CODIGOPRODUTO", Rst_SubstTributaria!CD_MATERIAL.Value)
                    CFOP = Replace(Rst_SubstTributaria!DS_CFOP.Value, ".", "")
                    Select Case Rst_SubstTributaria!CD_TIPO_PAGAMENTO.Value
                        Case 0
                            CFOP = CFOP & Rst_SubstTributaria!DS_EXTENSAO_CONTABIL_AVISTA.Value
                        Case 1
                            CFOP = CFOP & Rst_SubstTributaria!DS_EXTENSAO_CONTABIL.Value
                        Case 2
                            CFOP = CFOP & Rst_SubstTributaria!DS_EXTENSAO_CONTABIL.Value
                    End Select

                    CFOP = Replace(CFOP, " ", "")

                    Arquivo_XML.WriteElementString("CFOP", CFOP)
                    Arquivo_XML.WriteElementString("VALORDESPESA", Replace(Format(CDbl(Rst_SubstTributaria!Vl_DESPESAS_ACESSORIAS.Value), "0.00"), ",", "."))
                    Arquivo_XML.WriteElementString("CODIGOANTECIPACAO", Rst_SubstTributaria!CD_ANTECIPACAO.Value)
                    Arquivo_XML.WriteElementString("ALIQIMPOSTOCFOP", Replace(Rst_SubstTributaria!Al_ICMS.Value, ",", "."))
                    Arquivo_XML.WriteElementString("CODIGOOPERACAOFIS", Rst_SubstTributaria!CD_OPERACAO_FISCAL.Value)
                    Arquivo_XML.WriteElementString("BASECALCULOSUBTRIBUT", Replace(Format(CDbl(Rst_SubstTributaria!VL_BASE_ICMS_SUBST.Value), "0.00"), ",", "."))
                    Arquivo_XML.WriteElementString("VALORSUBTRIBUT", Replace(Format(CDbl(Rst_SubstTributaria!VL_ICMS_SUBST.Value), "0.00"), ",", "."))
                    Arquivo_XML.WriteElementString("BASECALCICMSPROP", "0")
                    Arquivo_XML.WriteElementString("VALORICMSPROP", "0")
                    ' The state comes from the header row's DS_UF_ORIGEM, not from the
                    ' substitution row.
                    Arquivo_XML.WriteElementString("SIGLAESTADO", Rst_LctoFisSai!DS_UF_ORIGEM.Value)
                    Arquivo_XML.WriteElementString("CODIGOOBS", "")
                    Arquivo_XML.WriteElementString("COMPLOBS", "")
                    Arquivo_XML.WriteEndElement()                                                                                         '</SUBSTTRIBUTARIA>

                    Arquivo_XML.WriteEndElement()                                                                                   '</LCTOFISSAISUBSTRIBUTARIA>

                    Rst_SubstTributaria.MoveNext()
                Loop
            End If

            Rst_SubstTributaria.Close()
            Rst_SubstTributaria = Nothing

            ' Closing the root element and then the writer flushes fat.xml to disk. The file has
            ' to be complete before it is reopened below.
            Arquivo_XML.WriteEndElement()                                               '</MIVORIOEMPRESARIAL>
            Arquivo_XML.Close()

            Rst_LctoFisSai.Close()
            Rst_LctoFisSai = Nothing

            Dim Xml As String = ""

            '*** Faz a Leitura do Arquivo Xml Gerado ***
            Dim Ponteiro As System.IO.StreamReader = System.IO.File.OpenText(My.Application.Info.DirectoryPath & "\WsMivorio\fat.xml")
            Xml = Ponteiro.ReadToEnd()
            Ponteiro.Close()

            Dim xmlDoc As New System.Xml.XmlDocument()

            xmlDoc.LoadXml(Xml)
            Dim Xml_Envio As XmlNode = xmlDoc.DocumentElement
            ' The SOAP header carries CodTkWs as DevToken. It is attached to the proxy before the
            ' call, together with the endpoint taken from Ds_Endereco_WebService.
            Dim TokenHeader = New prj_PDV.nMivorioTributario.ValidationSoapHeader
            TokenHeader.DevToken = CodTkWs

            Dim ws As prj_PDV.nMivorioTributario.Integracao_Mivorio_Tributario = New prj_PDV.nMivorioTributario.Integracao_Mivorio_Tributario
            ws.ValidationSoapHeaderValue = TokenHeader
            ws.Url = Ds_Endereco_WebService

            frm_Principal.st_Status.Text = "Aguarde... Web Service."
            Application.DoEvents()

            Retorno = ws.Lancamentos_Fiscal_Saidas(Xml_Envio)

            ' A reply beginning with "OK" counts as success. The key is the 20 characters starting
            ' at position 20 of the reply, used both in the message and in the UPDATE.
            If Mid(Retorno, 1, 2) = "OK" Then
                If X_Exportacao_Unica = True Then
                    MsgBox("Dados do WebService Validados com Sucesso. Chave Lançamento Saídas:" & Mid(Retorno, 20, 20), vbInformation, My.Application.Info.Title)
                End If
                ' Only ungrouped exports write back. TBL_PDV gets the key and integration status 2
                ' for this CD_PDV, and GravarMD5 is then called with the same CD_PDV filter.
                If Not X_Agrupado Then
                    frm_Principal.st_Status.Text = "Aguarde... Gravando Chave"
                    Application.DoEvents()

                    CnBanco.Execute("UPDATE DBO.TBL_PDV SET CD_CHAVE_MIVORIO_TRIBUTARIO = '" & Replace(Mid(Retorno, 20, 20), "'", "''") & "', CD_STATUS_INTEGRACAO_MIVORIO = 2" & " WHERE CD_PDV = " & Cd_Lancamento & "")
                    Call GravarMD5(String.Format("CD_PDV = {0}", Cd_Lancamento), "TBL_PDV", "")
                End If
            Else
                ' Any reply that does not start with "OK" is passed to Trata_Erros together with
                ' its full text.
                Call Trata_Erros("Falha no WebService de Lançamentos Fiscais Saídas!" & vbNewLine & Retorno, "", Nothing)
            End If

            frm_Principal.st_Status.Text = "Pronto."
            Application.DoEvents()

            Call Loading_Fim()

        Catch EX As Exception
            ' The writer may already be closed or only partly written. Closing it is therefore
            ' wrapped in its own Try whose failure is ignored, so the original error is still the
            ' one reported.
            Try
                Arquivo_XML.Close()
                Arquivo_XML = Nothing
            Catch EX1 As Exception

            End Try
            ' The report joins the exception message, this method's name obtained through
            ' reflection, and the last web-service reply.
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name & vbNewLine & "Retorno WebService: " & Retorno, "", Nothing)
        End Try
    End Sub

End Class

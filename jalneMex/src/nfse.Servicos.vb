' Builds the ABRASF NFS-e request files of one sales note, signs them, stores them in the database
' and sends them to the municipal providers, writing each answer back into the note row. A sending
' runs in order: XML_RPS writes the lot under NFSe\Geradas (or XML_VALIDA_RPS_NFE does so and
' copies it for checking first), Assinar_XML writes a signed copy into the folder it is given, and
' WS_Enviar sends it, reading NFSe\Assinadas. The queries write NFSe\consSitNFSe.xml for
' WS_Consulta_Situacao or WS_Consulta_Lote, and a cancellation runs XML_Cancelar_RPS and then
' WS_Cancela. The XML_ methods set the instance's Cod_Lancamento and Nr_Documento, and the WS_
' methods update the database by that Cod_Lancamento, so a WS_ call acts on the note of the last
' XML_ call. Every transmission goes through Chamar_Servico, which picks a proxy by provider and
' operation and returns the answer as an XDocument that Ler_Tag, Gravar_NFSe and Exibir_Retorno
' read by local name, whatever its namespace.
Imports System.Globalization
Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml
Imports System.Web.Services.Protocols
Imports System.Xml

''' <summary>
''' The NFS-e files of a sales note (ABRASF layout) and their web services: the RPS lot, the
''' situation and lot queries and the cancellation are written under the NFSe folder, signed with
''' the certificate, stored in the database and sent through the municipal proxies. The answers
''' go back into TBL_NOTAS_FATURAMENTO (NR_PROTOCOLO_NFSE, CD_STATUS_NFSE 1 to 5, NR_NUMERO_NFSE,
''' DS_VERIFICACAO_NFSE, X_CANCELAMENTO_NFSE), which frm_Notas_Faturamento reads after each call.
''' </summary>
Partial Public Class nfse

    ''' <summary>
    ''' Root elements are written in this namespace; the child elements, written without a namespace
    ''' argument, take it as the default in scope, so the whole request lands in it. The same URI
    ''' goes into the header that Cabecalho_ABRASF builds.
    ''' </summary>
    Private Const Ns_ABRASF As String = "http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd"

    ' These providers take the XML unsigned, straight from Geradas.
    Private Shared ReadOnly Sem_Assinatura As String() = {"CONSIST e.ISS", "E-TRANSPARENCIA", "IPM WS", "ISS ONLINE", "GOVERNA"}

    ''' <summary>
    ''' Root of every NFS-e file: the NFSe folder beside the application, already ending in a
    ''' backslash so file and folder names can be appended directly.
    ''' </summary>
    Private Shared Function Pasta_NFSe() As String
        Return My.Application.Info.DirectoryPath & "\NFSe\"
    End Function

    ''' <summary>
    ''' The one file name shared by every step of a note, only the folder changes: Diretorio
    ''' "Geradas", CNPJ "123" and document "45" give ...\NFSe\Geradas\rps_123_45_.xml. Geradas,
    ''' Validacao, Assinadas and Canceladas are linked to each other only through this name.
    ''' </summary>
    Private Shared Function Arquivo_RPS(ByVal Diretorio As String, ByVal Nr_CNPJ As String, ByVal Nr_Documento As String) As String
        Return Pasta_NFSe() & Diretorio & "\rps_" & Nr_CNPJ & "_" & Nr_Documento & "_.xml"
    End Function

    ''' <summary>
    ''' DBNull and Nothing count as zero, so sums simply skip empty columns; any other value goes
    ''' through CDec, which throws on text that is not a number.
    ''' </summary>
    Private Shared Function Valor(ByVal Campo As Object) As Decimal
        If IsDBNull(Campo) OrElse Campo Is Nothing Then Return 0
        Return CDec(Campo)
    End Function

    ''' <summary>
    ''' DBNull and Nothing become "", any other value is converted to text and trimmed at both ends.
    ''' </summary>
    Private Shared Function Texto(ByVal Campo As Object) As String
        If IsDBNull(Campo) OrElse Campo Is Nothing Then Return ""
        Return Trim(CStr(Campo))
    End Function

    ''' <summary>
    ''' Keeps only the digits of the trimmed text: "12.345.678/0001-90" becomes "12345678000190",
    ''' and a null field becomes "".
    ''' </summary>
    Private Shared Function Digitos(ByVal Campo As Object) As String
        Return New String(Texto(Campo).Where(Function(c) Char.IsDigit(c)).ToArray())
    End Function

    ''' <summary>
    ''' The invariant culture keeps a dot as decimal separator whatever the machine's regional
    ''' settings: 1234.5 gives "1234.50", and with "0.0000" a rate of 0.05 gives "0.0500".
    ''' </summary>
    Private Shared Function Numero(ByVal Vl As Decimal, Optional ByVal Formato As String = "0.00") As String
        Return Vl.ToString(Formato, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Runs a query or command with ? markers, the values bound in order.</summary>
    Private Shared Function Executar(ByVal Ds_Sql As String, ParamArray Valores() As Object) As ADODB.Recordset
        ' Every command runs on the shared connection CnBanco.
        Dim Comando As New ADODB.Command
        Comando.ActiveConnection = CnBanco
        Comando.CommandText = Ds_Sql
        For Each Item In Valores
            ' Each value is bound as an input varchar parameter of up to 255 characters, whatever
            ' its type, in the order of the ? markers, so the count and order of Valores must
            ' match the markers in Ds_Sql.
            Comando.Parameters.Append(Comando.CreateParameter("", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Item))
        Next
        ' Queries return an open recordset that the caller walks; the UPDATE callers ignore the
        ' returned value.
        Return Comando.Execute()
    End Function

    ''' <summary>CNPJ, municipal registration and IBGE code of the note's branch.</summary>
    Private Shared Function Prestador(ByVal Cod_Lancamento As String) As ADODB.Recordset
        ' The INNER JOIN with the branch view means a note whose branch is not found yields no
        ' row; reading a field of that empty recordset raises an error that the calling method's
        ' Catch reports.
        Return Executar("SELECT N.NR_PROTOCOLO_NFSE, N.NR_NUMERO_NFSE, F.NR_CPFCNPJ, F.NR_INSCMUNICIPAL, F.CD_IBGE " &
                        "FROM DBO.TBL_NOTAS_FATURAMENTO N " &
                        "INNER JOIN DBO.SEL_EMPRESAS_FILIAIS F ON F.CD_EMPRESA = N.CD_EMPRESA AND F.CD_FILIAL = N.CD_FILIAL " &
                        "WHERE N.CD_LANCAMENTO = ?", CLng(Cod_Lancamento))
    End Function

    ''' <summary>
    ''' Works with any recordset carrying NR_CPFCNPJ and NR_INSCMUNICIPAL, both the lot query and
    ''' Prestador; punctuation is removed so only digits reach the XML.
    ''' </summary>
    Private Shared Sub Escrever_Prestador(ByVal Xml As XmlWriter, ByVal Rs As ADODB.Recordset)
        Xml.WriteStartElement("Prestador")
        Xml.WriteElementString("Cnpj", Digitos(Rs.Fields("NR_CPFCNPJ").Value))
        Xml.WriteElementString("InscricaoMunicipal", Digitos(Rs.Fields("NR_INSCMUNICIPAL").Value))
        Xml.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Backslashes become the platform separator only to find the folder to create; creating an
    ''' existing folder does nothing. The writer replaces any existing file and writes UTF-8 without
    ''' a byte order mark.
    ''' </summary>
    Private Shared Function Novo_XML(ByVal Ds_Arquivo As String) As XmlWriter
        Directory.CreateDirectory(Path.GetDirectoryName(Ds_Arquivo.Replace("\"c, Path.DirectorySeparatorChar)))
        Return XmlWriter.Create(Ds_Arquivo, New XmlWriterSettings With {.Encoding = New Text.UTF8Encoding(False)})
    End Function

#Region "Arquivos XML"

    ''' <summary>
    ''' Writes NFSe\Geradas\rps_&lt;CNPJ&gt;_&lt;documento&gt;_.xml: the lot (EnviarLoteRpsEnvio, lot
    ''' number NR_LOTE_NFSE) with the one RPS of the note, its services summed from
    ''' TBL_NOTAS_FATURAMENTO_SERVICOS and the customer as taker. With
    ''' X_Adiciona_Forma_Pagamento_Parcela_XML_NFSE the installments join the description.
    ''' Returns False, with a message, when the note is not found or holds no service.
    ''' </summary>
    Public Function XML_RPS(ByVal Cod_Lancamento As String, ByVal Nr_Documento As String, ByVal Ds_Software_NFSE As String,
                            ByVal Nr_CNPJ As String, ByVal Ds_Nome_Certificado As String, ByVal Cod_Rais_Municipio As String) As Boolean
        Try
            ' Kept on the instance because the WS_ methods called afterwards update
            ' TBL_NOTAS_FATURAMENTO by this Cod_Lancamento.
            Me.Cod_Lancamento = Cod_Lancamento
            Me.Nr_Documento = Nr_Documento

            ' DoEvents lets the form repaint the status text before the queries block the UI
            ' thread.
            st_Status.Text = "Aguarde... Gerando XML RPS NFS-e."
            Application.DoEvents()

            ' The series falls back to the branch's series setting when the note has none. The
            ' INNER JOINs to branch, company and customer drop the note entirely when any of them
            ' is missing; the LEFT JOINs let the city and series be absent, leaving those fields
            ' null.
            Dim Nota = Executar("SELECT COALESCE(N.NR_SERIE_NF, S.NR_SERIE_DANFE) AS NR_SERIE_NF, N.DT_EMISSAO, N.NR_LOTE_NFSE, N.DS_OBS, E.NR_REGIME_TRIBUTACAO, " &
                                "F.NR_CPFCNPJ, F.NR_INSCMUNICIPAL, F.CD_IBGE, " &
                                "C.NR_CPFCNPJ AS NR_CPFCNPJ_CLIENTE, C.DS_ENTIDADE, C.NR_INSCMUNICIPAL AS NR_INSCMUNICIPAL_CLIENTE, " &
                                "C.DS_ENDERECO, C.NR_NUMERO, C.DS_COMPLEMENTO, C.DS_BAIRRO, C.NR_CEP, C.NR_DDD, C.NR_TELEFONE, C.DS_EMAIL, " &
                                "M.CD_RAIS, M.DS_UF " &
                                "FROM DBO.TBL_NOTAS_FATURAMENTO N " &
                                "INNER JOIN DBO.SEL_EMPRESAS_FILIAIS F ON F.CD_EMPRESA = N.CD_EMPRESA AND F.CD_FILIAL = N.CD_FILIAL " &
                                "INNER JOIN DBO.TBL_EMPRESAS E ON E.CD_EMPRESA = N.CD_EMPRESA " &
                                "INNER JOIN DBO.TBL_ENTIDADES C ON C.CD_ENTIDADE = N.CD_CLIENTE " &
                                "LEFT JOIN DBO.TBL_ENDERECO_CIDADES M ON M.CD_CIDADE = C.CD_CIDADE " &
                                "LEFT JOIN DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS S ON S.CD_EMPRESA = N.CD_EMPRESA AND S.CD_FILIAL = N.CD_FILIAL AND S.CD_SERIE = N.CD_SERIE_NF " &
                                "WHERE N.CD_LANCAMENTO = ?", CLng(Cod_Lancamento))

            ' Items come in CD_ITEM order; the service list code is reached through the material
            ' and may be null when either join finds nothing.
            Dim Servicos = Executar("SELECT S.DS_SERVICO, S.VL_TOTAL, S.VL_DESCONTO_ITEM, S.AL_ISS, S.VL_BASE_ISS, S.VL_ISS, S.VL_ISS_RETIDO, " &
                                    "S.VL_PIS_RETIDO, S.VL_COFINS_RETIDO, S.VL_INSS_RETIDO, S.VL_IRRF_RETIDO, S.VL_CSLL_RETIDO, " &
                                    "L.DS_CODIGO_LISTA " &
                                    "FROM DBO.TBL_NOTAS_FATURAMENTO_SERVICOS S " &
                                    "LEFT JOIN DBO.TBL_MATERIAIS M ON M.CD_MATERIAL = S.CD_SERVICO " &
                                    "LEFT JOIN DBO.TBL_SERVICOS_LISTA_SERVICOS L ON L.CD_LISTA = M.CD_LISTA_SERVICO " &
                                    "WHERE S.CD_LANCAMENTO = ? ORDER BY S.CD_ITEM", CLng(Cod_Lancamento))

            ' An empty note query and a note with no items both end here with the same message; no
            ' file is written, so an older Geradas file with this name stays as it was.
            If Nota.EOF Or Servicos.EOF Then
                Call New nfse_exibicao_retorno(0, "Lançamento [" & Cod_Lancamento & "] sem Serviços para a NFS-e.", True, MsgBoxStyle.Exclamation).Exibir_Mensagem(Erros)
                Return False
            End If

            Dim Vl_Servicos, Vl_Desconto, Vl_Base, Vl_Iss, Vl_Iss_Retido, Vl_Pis, Vl_Cofins, Vl_Inss, Vl_Ir, Vl_Csll As Decimal
            ' Rate and list code are read before the loop, while the recordset sits on its first
            ' row, so they come from the first item in CD_ITEM order; the other items' rates never
            ' reach the XML.
            Dim Al_Iss As Decimal = Valor(Servicos.Fields("AL_ISS").Value)
            Dim Item_Lista As String = Texto(Servicos.Fields("DS_CODIGO_LISTA").Value)
            Dim Discriminacao As New List(Of String)
            ' Sums every item's values into one Valores block; each item's description becomes one
            ' entry of Discriminacao.
            Do While Not Servicos.EOF
                With Servicos.Fields
                    Vl_Servicos += Valor(.Item("VL_TOTAL").Value)
                    Vl_Desconto += Valor(.Item("VL_DESCONTO_ITEM").Value)
                    Vl_Base += Valor(.Item("VL_BASE_ISS").Value)
                    Vl_Iss += Valor(.Item("VL_ISS").Value)
                    Vl_Iss_Retido += Valor(.Item("VL_ISS_RETIDO").Value)
                    Vl_Pis += Valor(.Item("VL_PIS_RETIDO").Value)
                    Vl_Cofins += Valor(.Item("VL_COFINS_RETIDO").Value)
                    Vl_Inss += Valor(.Item("VL_INSS_RETIDO").Value)
                    Vl_Ir += Valor(.Item("VL_IRRF_RETIDO").Value)
                    Vl_Csll += Valor(.Item("VL_CSLL_RETIDO").Value)
                    Discriminacao.Add(Texto(.Item("DS_SERVICO").Value))
                End With
                Servicos.MoveNext()
            Loop

            ' The note's observation is added after all the item descriptions.
            If Texto(Nota.Fields("DS_OBS").Value) <> "" Then Discriminacao.Add(Texto(Nota.Fields("DS_OBS").Value))

            ' Each installment becomes one more entry with its number, the due date as dd/MM/yyyy
            ' and the amount with two decimals and the thousand grouping of the current culture.
            If X_Adiciona_Forma_Pagamento_Parcela_XML_NFSE Then
                Dim Parcelas = Executar("SELECT NR_PARCELA, DT_VENCIMENTO, VL_PARCELA FROM DBO.TBL_NOTAS_FATURAMENTO_PARCELAS WHERE CD_LANCAMENTO = ? ORDER BY NR_PARCELA", CLng(Cod_Lancamento))
                Do While Not Parcelas.EOF
                    Discriminacao.Add("Parcela " & Texto(Parcelas.Fields("NR_PARCELA").Value) & ": " & Format(CDate(Parcelas.Fields("DT_VENCIMENTO").Value), "dd/MM/yyyy") & " R$ " & Format(Valor(Parcelas.Fields("VL_PARCELA").Value), "#,##0.00"))
                    Parcelas.MoveNext()
                Loop
            End If

            ' When no item carries an ISS base, the base becomes services less discount: 1000.00
            ' and 50.00 give 950.00.
            If Vl_Base = 0 Then Vl_Base = Vl_Servicos - Vl_Desconto
            Dim Lote As String = Texto(Nota.Fields("NR_LOTE_NFSE").Value)
            ' A note with no lot number is sent as lot 1, and the lot's Id attribute is then "L1".
            If Lote = "" Then Lote = "1"
            ' Digits only; exactly 11 digits are written below as Cpf, any other length, empty
            ' included, as Cnpj.
            Dim Cnpj_Tomador As String = Digitos(Nota.Fields("NR_CPFCNPJ_CLIENTE").Value)

            ' Using closes the writer even when a step throws, so the file is not left open for
            ' the next attempt.
            Using Xml = Novo_XML(Arquivo_RPS("Geradas", Nr_CNPJ, Nr_Documento))
                Xml.WriteStartElement("EnviarLoteRpsEnvio", Ns_ABRASF)
                Xml.WriteStartElement("LoteRps")
                ' Assinar_XML signs the first element carrying Id in document order, which here is
                ' LoteRps, so this value becomes the signature reference "#L" plus the lot number.
                Xml.WriteAttributeString("Id", "L" & Lote)
                Xml.WriteElementString("NumeroLote", Lote)
                Xml.WriteElementString("Cnpj", Digitos(Nota.Fields("NR_CPFCNPJ").Value))
                Xml.WriteElementString("InscricaoMunicipal", Digitos(Nota.Fields("NR_INSCMUNICIPAL").Value))
                Xml.WriteElementString("QuantidadeRps", "1")
                Xml.WriteStartElement("ListaRps")
                Xml.WriteStartElement("Rps")
                Xml.WriteStartElement("InfRps")
                ' A second Id, on InfRps; Assinar_XML does not sign it because LoteRps comes
                ' before it in the document.
                Xml.WriteAttributeString("Id", "R" & Nr_Documento)
                Xml.WriteStartElement("IdentificacaoRps")
                Xml.WriteElementString("Numero", Nr_Documento)
                Xml.WriteElementString("Serie", Texto(Nota.Fields("NR_SERIE_NF").Value))
                Xml.WriteElementString("Tipo", "1")
                Xml.WriteEndElement()
                ' Local date and time with no offset; the T between date and time is written
                ' literally.
                Xml.WriteElementString("DataEmissao", Format(CDate(Nota.Fields("DT_EMISSAO").Value), "yyyy-MM-ddTHH:mm:ss"))
                Xml.WriteElementString("NaturezaOperacao", "1")
                ' Regime "1" on the company is written as Simples optant 1; any other value, or
                ' none, as 2.
                Xml.WriteElementString("OptanteSimplesNacional", If(Texto(Nota.Fields("NR_REGIME_TRIBUTACAO").Value) = "1", "1", "2"))
                Xml.WriteElementString("IncentivadorCultural", "2")
                Xml.WriteElementString("Status", "1")

                Xml.WriteStartElement("Servico")
                Xml.WriteStartElement("Valores")
                Xml.WriteElementString("ValorServicos", Numero(Vl_Servicos))
                Xml.WriteElementString("ValorPis", Numero(Vl_Pis))
                Xml.WriteElementString("ValorCofins", Numero(Vl_Cofins))
                Xml.WriteElementString("ValorInss", Numero(Vl_Inss))
                Xml.WriteElementString("ValorIr", Numero(Vl_Ir))
                Xml.WriteElementString("ValorCsll", Numero(Vl_Csll))
                ' 1 when the retained ISS of all items sums above zero, else 2.
                Xml.WriteElementString("IssRetido", If(Vl_Iss_Retido > 0, "1", "2"))
                Xml.WriteElementString("ValorIss", Numero(Vl_Iss))
                Xml.WriteElementString("ValorIssRetido", Numero(Vl_Iss_Retido))
                Xml.WriteElementString("BaseCalculo", Numero(Vl_Base))
                ' The stored rate is a percentage: 5 becomes 0.0500.
                Xml.WriteElementString("Aliquota", Numero(Al_Iss / 100, "0.0000"))
                ' The net value subtracts the discount and every retained value: 1000.00 less
                ' 50.00 discount, 20.00 retained ISS, 6.50 PIS and 30.00 COFINS gives 893.50.
                Xml.WriteElementString("ValorLiquidoNfse", Numero(Vl_Servicos - Vl_Desconto - Vl_Iss_Retido - Vl_Pis - Vl_Cofins - Vl_Inss - Vl_Ir - Vl_Csll))
                Xml.WriteElementString("DescontoIncondicionado", Numero(Vl_Desconto))
                Xml.WriteEndElement()
                Xml.WriteElementString("ItemListaServico", Item_Lista)
                ' Empty entries are dropped before joining, so "A", "" and "B" give "A | B".
                Xml.WriteElementString("Discriminacao", String.Join(" | ", Discriminacao.Where(Function(d) d <> "")))
                ' A non-blank Cod_Rais_Municipio argument overrides the branch's IBGE code as the
                ' municipality of the service.
                Xml.WriteElementString("CodigoMunicipio", If(Trim(Cod_Rais_Municipio) <> "", Cod_Rais_Municipio, Texto(Nota.Fields("CD_IBGE").Value)))
                Xml.WriteEndElement()

                ' Prestador follows Servico inside InfRps, built from the branch columns of the
                ' note query.
                Escrever_Prestador(Xml, Nota)

                Xml.WriteStartElement("Tomador")
                Xml.WriteStartElement("IdentificacaoTomador")
                Xml.WriteStartElement("CpfCnpj")
                Xml.WriteElementString(If(Cnpj_Tomador.Length = 11, "Cpf", "Cnpj"), Cnpj_Tomador)
                Xml.WriteEndElement()
                ' Written only when the customer's registration holds at least one digit.
                If Digitos(Nota.Fields("NR_INSCMUNICIPAL_CLIENTE").Value) <> "" Then Xml.WriteElementString("InscricaoMunicipal", Digitos(Nota.Fields("NR_INSCMUNICIPAL_CLIENTE").Value))
                Xml.WriteEndElement()
                Xml.WriteElementString("RazaoSocial", Texto(Nota.Fields("DS_ENTIDADE").Value))
                Xml.WriteStartElement("Endereco")
                Xml.WriteElementString("Endereco", Texto(Nota.Fields("DS_ENDERECO").Value))
                Xml.WriteElementString("Numero", Texto(Nota.Fields("NR_NUMERO").Value))
                If Texto(Nota.Fields("DS_COMPLEMENTO").Value) <> "" Then Xml.WriteElementString("Complemento", Texto(Nota.Fields("DS_COMPLEMENTO").Value))
                Xml.WriteElementString("Bairro", Texto(Nota.Fields("DS_BAIRRO").Value))
                ' The taker's city code is the customer city's CD_RAIS, left empty when the city
                ' join found nothing.
                Xml.WriteElementString("CodigoMunicipio", Texto(Nota.Fields("CD_RAIS").Value))
                Xml.WriteElementString("Uf", Texto(Nota.Fields("DS_UF").Value))
                Xml.WriteElementString("Cep", Digitos(Nota.Fields("NR_CEP").Value))
                Xml.WriteEndElement()
                Xml.WriteStartElement("Contato")
                ' Area code and number are joined into one digit string.
                Xml.WriteElementString("Telefone", Digitos(Nota.Fields("NR_DDD").Value) & Digitos(Nota.Fields("NR_TELEFONE").Value))
                If Texto(Nota.Fields("DS_EMAIL").Value) <> "" Then Xml.WriteElementString("Email", Texto(Nota.Fields("DS_EMAIL").Value))
                Xml.WriteEndElement()
                ' Closes Tomador; the five closings below must match the elements still open, in
                ' reverse order of opening.
                Xml.WriteEndElement()

                Xml.WriteEndElement() ' InfRps
                Xml.WriteEndElement() ' Rps
                Xml.WriteEndElement() ' ListaRps
                Xml.WriteEndElement() ' LoteRps
                Xml.WriteEndElement() ' EnviarLoteRpsEnvio
            End Using

            st_Status.Text = "Pronto."
            Return True
        Catch ex As Exception
            ' Error text and method name go to Trata_Erros; the caller only sees False.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' CONSIST e.ISS checks the RPS before the lot is sent: the RPS of the note, written as
    ''' XML_RPS writes it, is copied into NFSe\Validacao for WS_Enviar_Validacao_NFE.
    ''' </summary>
    Public Function XML_VALIDA_RPS_NFE(ByVal Cod_Lancamento As String, ByVal Nr_Documento As String, ByVal Ds_Software_NFSE As String, ByVal Nr_CNPJ As String) As Boolean
        ' Ds_Nome_Certificado and Cod_Rais_Municipio are not parameters of this method; the values
        ' in scope at call time are passed on to XML_RPS.
        If Not XML_RPS(Cod_Lancamento, Nr_Documento, Ds_Software_NFSE, Nr_CNPJ, Ds_Nome_Certificado, Cod_Rais_Municipio) Then Return False
        ' Overwrites any earlier copy, so Validacao holds the lot just written under Geradas.
        File.Copy(Arquivo_RPS("Geradas", Nr_CNPJ, Nr_Documento), Arquivo_RPS("Validacao", Nr_CNPJ, Nr_Documento), True)
        Return True
    End Function

    ''' <summary>Writes NFSe\consSitNFSe.xml: the situation query of the note's lot protocol.</summary>
    Public Sub XML_Consulta_NFSE_Situacao(ByVal Cod_Lancamento As String, ByVal Nr_Documento As String, ByVal Ds_Software_NFSE As String)
        ' Both queries write the same file, so the WS_ call that follows sends whichever query was
        ' written last.
        XML_Consulta("ConsultarSituacaoLoteRpsEnvio", Cod_Lancamento, Nr_Documento)
    End Sub

    ''' <summary>Writes NFSe\consSitNFSe.xml: the query of the lot (its NFS-e) by the note's protocol.</summary>
    Public Sub XML_Consulta_NFSE_Lote(ByVal Cod_Lancamento As String, ByVal Nr_Documento As String, ByVal Ds_Software_NFSE As String)
        XML_Consulta("ConsultarLoteRpsEnvio", Cod_Lancamento, Nr_Documento)
    End Sub

    Private Sub XML_Consulta(ByVal Ds_Elemento As String, ByVal Cod_Lancamento As String, ByVal Nr_Documento As String)
        Try
            Me.Cod_Lancamento = Cod_Lancamento
            Me.Nr_Documento = Nr_Documento
            ' The protocol comes from NR_PROTOCOLO_NFSE, which WS_Enviar stores; before a
            ' successful sending the Protocolo element is written empty.
            Dim Rs = Prestador(Cod_Lancamento)
            Using Xml = Novo_XML(Pasta_NFSe() & "consSitNFSe.xml")
                Xml.WriteStartElement(Ds_Elemento, Ns_ABRASF)
                Escrever_Prestador(Xml, Rs)
                Xml.WriteElementString("Protocolo", Texto(Rs.Fields("NR_PROTOCOLO_NFSE").Value))
                Xml.WriteEndElement()
            End Using
        Catch ex As Exception
            ' Failures are reported only through Trata_Erros; the Sub gives the caller no result,
            ' and an earlier consSitNFSe.xml stays when the error comes before the writer opens
            ' the file.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Writes NFSe\Canceladas\rps_&lt;CNPJ&gt;_&lt;documento&gt;_.xml: the cancellation request
    ''' (CancelarNfseEnvio) of the note's NFS-e number. WS_Cancela signs it before sending.
    ''' </summary>
    Public Sub XML_Cancelar_RPS(ByVal Cod_Lancamento As String, ByVal Nr_Documento As String, ByVal Ds_Software_NFSE As String, ByVal Nr_CNPJ As String)
        Try
            Me.Cod_Lancamento = Cod_Lancamento
            Me.Nr_Documento = Nr_Documento
            Dim Rs = Prestador(Cod_Lancamento)
            Using Xml = Novo_XML(Arquivo_RPS("Canceladas", Nr_CNPJ, Nr_Documento))
                Xml.WriteStartElement("CancelarNfseEnvio", Ns_ABRASF)
                Xml.WriteStartElement("Pedido")
                Xml.WriteStartElement("InfPedidoCancelamento")
                ' Id is "C" plus the NFS-e number, which makes InfPedidoCancelamento the element
                ' Assinar_XML signs when WS_Cancela passes "Id".
                Xml.WriteAttributeString("Id", "C" & Texto(Rs.Fields("NR_NUMERO_NFSE").Value))
                Xml.WriteStartElement("IdentificacaoNfse")
                Xml.WriteElementString("Numero", Texto(Rs.Fields("NR_NUMERO_NFSE").Value))
                Xml.WriteElementString("Cnpj", Digitos(Rs.Fields("NR_CPFCNPJ").Value))
                Xml.WriteElementString("InscricaoMunicipal", Digitos(Rs.Fields("NR_INSCMUNICIPAL").Value))
                ' Same municipality choice as in the RPS: the Cod_Rais_Municipio in scope when
                ' non-blank, else the branch's IBGE code.
                Xml.WriteElementString("CodigoMunicipio", If(Trim(Cod_Rais_Municipio) <> "", Cod_Rais_Municipio, Texto(Rs.Fields("CD_IBGE").Value)))
                Xml.WriteEndElement()
                Xml.WriteElementString("CodigoCancelamento", "1")
                Xml.WriteEndElement()
                Xml.WriteEndElement()
                Xml.WriteEndElement()
            End Using
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Signs the first element of the file that carries the attribute AttributeName (the LoteRps
    ''' of a lot, the InfPedidoCancelamento of a cancellation) with the certificate, an enveloped
    ''' XML-DSig signature appended to that element's parent, and writes the result to
    ''' NFSe\&lt;Diretorio&gt;\rps_&lt;CNPJ&gt;_&lt;documento&gt;_.xml. Cd_Referencia 0 is a lot, 1 a
    ''' cancellation. Returns the signed XML, or "" when the file or certificate is missing.
    ''' </summary>
    Public Function Assinar_XML(ByVal Nr_Documento As String, ByVal Ds_Arquivo As String, ByVal Ds_Nome_Certificado As String,
                                ByVal Diretorio As String, ByVal AttributeName As String, ByVal Cd_Referencia As Integer,
                                ByVal Nr_CNPJ As String) As String
        Try
            ' A missing file shows a message and returns "", which callers such as WS_Cancela
            ' treat as a stop.
            If Not File.Exists(Ds_Arquivo) Then
                MsgBox("Arquivo XML de " & If(Cd_Referencia = 1, "Cancelamento", "Envio") & " a ser Assinado " &
                       "[rps_" & Nr_Documento & "_.xml não existe.]", MsgBoxStyle.Critical, My.Application.Info.Title)
                Return ""
            End If

            st_Status.Text = "Aguarde... Assinando XML NFS-e."
            Application.DoEvents()

            Dim Certificado As X509Certificate2 = Busca_X509(Ds_Nome_Certificado)
            ' The certificate needs a handle and a private key; without the key no signature can
            ' be computed.
            If Certificado Is Nothing OrElse Certificado.Handle = IntPtr.Zero OrElse Not Certificado.HasPrivateKey Then
                MsgBox("Problemas no certificado digital", MsgBoxStyle.Critical, My.Application.Info.Title)
                Return ""
            End If

            Dim Documento As New XmlDocument
            Documento.Load(Ds_Arquivo)

            ' The XPath selects the first element in document order having the attribute, whatever
            ' its value; Nothing when none has it.
            Dim Elemento As XmlElement = Documento.SelectSingleNode("//*[@" & AttributeName & "]")

            Dim Assinatura As New SignedXml(Documento) With {.SigningKey = Certificado.PrivateKey}
            Assinatura.KeyInfo = New KeyInfo
            Assinatura.KeyInfo.AddClause(New KeyInfoX509Data(Certificado))

            ' The reference is "#" plus the attribute value, e.g. "#L1"; with no such element the
            ' reference is "", which covers the whole document.
            Dim Referencia As New Reference(If(Elemento Is Nothing, "", "#" & Elemento.GetAttribute(AttributeName)))
            ' The enveloped transform leaves the Signature element out of what is digested, which
            ' matters when the whole document is referenced; canonicalization without comments
            ' then follows.
            Referencia.AddTransform(New XmlDsigEnvelopedSignatureTransform())
            Referencia.AddTransform(New XmlDsigC14NTransform(False))
            Assinatura.AddReference(Referencia)
            Assinatura.ComputeSignature()

            ' The signature becomes a sibling after the signed element: for a lot, inside
            ' EnviarLoteRpsEnvio after LoteRps. When the signed element is the root itself, or
            ' none was found, it is appended at the end of the root.
            Dim Pai As XmlNode = If(Elemento Is Nothing OrElse Elemento.ParentNode Is Documento, Documento.DocumentElement, Elemento.ParentNode)
            Pai.AppendChild(Documento.ImportNode(Assinatura.GetXml(), True))

            ' The output path is rebuilt from Diretorio, so when Ds_Arquivo already sits in that
            ' folder, as in WS_Cancela with Canceladas, the signed XML replaces the unsigned file.
            Dim Destino As String = Arquivo_RPS(Diretorio, Nr_CNPJ, Nr_Documento)
            Directory.CreateDirectory(Path.GetDirectoryName(Destino.Replace("\"c, Path.DirectorySeparatorChar)))
            File.WriteAllText(Destino, Documento.OuterXml)

            st_Status.Text = "Pronto."
            Return Documento.OuterXml
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Stores the XML file in TBL_ARMAZENAMENTO_ARQUIVOS under its file name (rps_&lt;CNPJ&gt;_&lt;documento&gt;_),
    ''' as the NF-e files are stored: a file of NFSe\Canceladas in IM_XML_CANCELAMENTO, any other in
    ''' IM_XML. A file that does not exist stores nothing.
    ''' </summary>
    Public Sub Grava_XML_DataBase(ByVal Cod_Lancamento As String, ByVal Nr_Documento As String, ByVal Ds_Arquivo As String)
        Try
            If Not File.Exists(Ds_Arquivo) Then Exit Sub

            ' The key is the file name without folder and without its four-character extension:
            ' ...\rps_123_45_.xml gives "rps_123_45_".
            Dim Chave As String = Ds_Arquivo.Substring(Ds_Arquivo.LastIndexOfAny({"\"c, "/"c}) + 1)
            Chave = Chave.Substring(0, Chave.Length - 4)
            ' Only a path with backslash separators around Canceladas counts as a cancellation
            ' file.
            Dim X_Cancelamento As Boolean = Ds_Arquivo.IndexOf("\Canceladas\", StringComparison.OrdinalIgnoreCase) >= 0

            ' An existing row with this key is updated instead of adding a second one, so storing
            ' a file again replaces its contents.
            Dim Rs = Executar("SELECT * FROM DBO.TBL_ARMAZENAMENTO_ARQUIVOS WHERE NR_CHAVE_ACESSO = ?", Chave)
            If Rs.EOF Then
                Rs.AddNew()
                Rs.Fields("NR_CHAVE_ACESSO").Value = Chave
            End If
            ' A non-numeric document number leaves NR_DOCUMENTO as it was, or empty on a new row.
            If IsNumeric(Nr_Documento) Then Rs.Fields("NR_DOCUMENTO").Value = CLng(Nr_Documento)
            ' The whole file goes in as bytes, in the cancellation column or the regular one by
            ' the folder found above.
            Rs.Fields(If(X_Cancelamento, "IM_XML_CANCELAMENTO", "IM_XML")).Value = File.ReadAllBytes(Ds_Arquivo)
            If X_Cancelamento Then Rs.Fields("X_CANCELADO").Value = True
            Rs.Fields("DT_ATUALIZACAO").Value = Now
            Rs.Update()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

#End Region

#Region "Web Services"

    ''' <summary>
    ''' Sends the note's lot (NFSe\Assinadas, or NFSe\Geradas for the providers that take it
    ''' unsigned) to RecepcionarLoteRps. A protocol sets NR_PROTOCOLO_NFSE and CD_STATUS_NFSE 2
    ''' (received, not processed); a refusal sets CD_STATUS_NFSE 1 and shows the messages.
    ''' </summary>
    Public Function WS_Enviar(ByVal Ds_Nome_Certificado As String, ByVal Ds_Software_NFSE As String, ByVal Nr_Documento As String,
                              ByVal Ds_URL As String, ByVal Nr_CNPJ As String, Optional ByVal Nr_Tela_NFSe As Long = 0) As Boolean
        Dim Ds_Arquivo As String = Arquivo_RPS(If(Sem_Assinatura.Contains(Ds_Software_NFSE), "Geradas", "Assinadas"), Nr_CNPJ, Nr_Documento)
        ' Nothing means the file was missing or the transmission failed, and the message has
        ' already been shown.
        Dim Retorno = Chamar_Servico("RecepcionarLoteRps", Ds_Nome_Certificado, Ds_Software_NFSE, Ds_URL, Ds_Arquivo, Nr_Tela_NFSe)
        If Retorno Is Nothing Then Return False

        ' The first Protocolo element anywhere in the answer, read by local name.
        Dim Protocolo As String = Ler_Tag(Retorno, "Protocolo")
        If Protocolo <> "" Then
            ' Status 2 is written first; Gravar_NFSe then raises it to 4 when a synchronous
            ' provider returned the NFS-e together with the protocol.
            Executar("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET NR_PROTOCOLO_NFSE = ?, CD_STATUS_NFSE = 2 WHERE CD_LANCAMENTO = ?", Protocolo, CLng(Cod_Lancamento))
            Gravar_NFSe(Retorno)
            Return True
        End If
        ' With no protocol, an answer carrying InfNfse still counts as success at status 4;
        ' otherwise the note goes back to status 1 and the provider's messages are shown.
        If Not Gravar_NFSe(Retorno) Then
            Executar("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET CD_STATUS_NFSE = 1 WHERE CD_LANCAMENTO = ?", CLng(Cod_Lancamento))
            Exibir_Retorno(Retorno, Ds_Software_NFSE, Nr_Tela_NFSe)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' CONSIST e.ISS: sends the RPS of NFSe\Validacao for checking. False, with the provider's
    ''' messages, stops the sending.
    ''' </summary>
    Public Function WS_Enviar_Validacao_NFE(ByVal Ds_Nome_Certificado As String, ByVal Ds_Software_NFSE As String, ByVal Nr_Documento As String,
                                            ByVal Ds_URL As String, ByVal Nr_CNPJ As String, Optional ByVal Nr_Tela_NFSe As Long = 0) As Boolean
        Dim Retorno = Chamar_Servico("ValidarXml", Ds_Nome_Certificado, Ds_Software_NFSE, Ds_URL, Arquivo_RPS("Validacao", Nr_CNPJ, Nr_Documento), Nr_Tela_NFSe)
        If Retorno Is Nothing Then Return False
        ' Any MensagemRetorno element, whatever its code, counts as a refusal.
        If Retorno.Descendants().Any(Function(e) e.Name.LocalName = "MensagemRetorno") Then
            Exibir_Retorno(Retorno, Ds_Software_NFSE, Nr_Tela_NFSe)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Sends NFSe\consSitNFSe.xml to ConsultarSituacaoLoteRps; the lot's Situacao (1 not received,
    ''' 2 not processed, 3 processed with errors, 4 processed) goes into CD_STATUS_NFSE.
    ''' </summary>
    Public Function WS_Consulta_Situacao(ByVal Ds_Nome_Certificado As String, ByVal Ds_Software_NFSE As String, ByVal Nr_Documento As String,
                                         ByVal Ds_URL As String, Optional ByVal Nr_Tela_NFSe As Long = 0) As Boolean
        Dim Retorno = Chamar_Servico("ConsultarSituacaoLoteRps", Ds_Nome_Certificado, Ds_Software_NFSE, Ds_URL, Pasta_NFSe() & "consSitNFSe.xml", Nr_Tela_NFSe)
        If Retorno Is Nothing Then Return False

        Dim Situacao As String = Ler_Tag(Retorno, "Situacao")
        ' Only a numeric Situacao is stored: "3" stores status 3, while an absent one leaves the
        ' status as it was.
        If IsNumeric(Situacao) Then
            Executar("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET CD_STATUS_NFSE = ? WHERE CD_LANCAMENTO = ?", CInt(Situacao), CLng(Cod_Lancamento))
        End If
        ' Runs after the situation update, so an answer carrying the NFS-e ends at status 4
        ' whatever Situacao said.
        Dim X_Nfse As Boolean = Gravar_NFSe(Retorno)
        ' Messages are shown when the answer has neither a situation nor an NFS-e, or whenever it
        ' has MensagemRetorno: Situacao 3 with messages stores 3, shows them and still returns
        ' True.
        If Not (X_Nfse OrElse IsNumeric(Situacao)) OrElse Retorno.Descendants().Any(Function(e) e.Name.LocalName = "MensagemRetorno") Then
            Exibir_Retorno(Retorno, Ds_Software_NFSE, Nr_Tela_NFSe)
        End If
        Return X_Nfse OrElse IsNumeric(Situacao)
    End Function

    ''' <summary>
    ''' Sends NFSe\consSitNFSe.xml to ConsultarLoteRps; the NFS-e of the lot sets NR_NUMERO_NFSE,
    ''' DS_VERIFICACAO_NFSE and CD_STATUS_NFSE 4, else the provider's messages are shown.
    ''' </summary>
    Public Function WS_Consulta_Lote(ByVal Ds_Nome_Certificado As String, ByVal Ds_Software_NFSE As String, ByVal Nr_Documento As String,
                                     ByVal Ds_URL As String, Optional ByVal Nr_Tela_NFSe As Long = 0) As Boolean
        Dim Retorno = Chamar_Servico("ConsultarLoteRps", Ds_Nome_Certificado, Ds_Software_NFSE, Ds_URL, Pasta_NFSe() & "consSitNFSe.xml", Nr_Tela_NFSe)
        If Retorno Is Nothing Then Return False
        ' An NFS-e in the answer stores its number and code; without one the provider's messages,
        ' or the raw answer, are shown.
        If Gravar_NFSe(Retorno) Then Return True
        Exibir_Retorno(Retorno, Ds_Software_NFSE, Nr_Tela_NFSe)
        Return False
    End Function

    ''' <summary>
    ''' Signs the cancellation request of NFSe\Canceladas and sends it to CancelarNfse. The
    ''' confirmation sets X_CANCELAMENTO_NFSE, DT_CANCELAMENTO_NFSE and CD_STATUS_NFSE 5, which the
    ''' caller reads before cancelling the note itself.
    ''' </summary>
    Public Function WS_Cancela(ByVal Ds_Nome_Certificado As String, ByVal Ds_Software_NFSE As String, ByVal Nr_Documento As String,
                               ByVal Ds_URL As String, ByVal Nr_CNPJ As String, Optional ByVal Nr_Tela_NFSe As Long = 0) As Boolean
        Dim Ds_Arquivo As String = Arquivo_RPS("Canceladas", Nr_CNPJ, Nr_Documento)
        If Not Sem_Assinatura.Contains(Ds_Software_NFSE) Then
            ' The signed request overwrites the unsigned one in Canceladas; "" from Assinar_XML
            ' stops here, before anything is sent.
            If Assinar_XML(Nr_Documento, Ds_Arquivo, Ds_Nome_Certificado, "Canceladas", "Id", 1, Nr_CNPJ) = "" Then Return False
        End If

        Dim Retorno = Chamar_Servico("CancelarNfse", Ds_Nome_Certificado, Ds_Software_NFSE, Ds_URL, Ds_Arquivo, Nr_Tela_NFSe)
        If Retorno Is Nothing Then Return False

        ' Either element anywhere in the answer counts as the confirmation.
        If Retorno.Descendants().Any(Function(e) e.Name.LocalName = "Confirmacao" OrElse e.Name.LocalName = "Cancelamento") Then
            ' The date is bound through Executar like every other value; status 5 marks the NFS-e
            ' as cancelled.
            Executar("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET X_CANCELAMENTO_NFSE = 1, DT_CANCELAMENTO_NFSE = ?, CD_STATUS_NFSE = 5 WHERE CD_LANCAMENTO = ?", Now, CLng(Cod_Lancamento))
            Return True
        End If
        Exibir_Retorno(Retorno, Ds_Software_NFSE, Nr_Tela_NFSe)
        Return False
    End Function

    ''' <summary>NR_NUMERO_NFSE, DS_VERIFICACAO_NFSE and CD_STATUS_NFSE 4 from an answer that carries the NFS-e.</summary>
    Private Function Gravar_NFSe(ByVal Retorno As XDocument) As Boolean
        ' Only the first InfNfse of the answer is recorded, even when a lot answer lists several.
        Dim Nfse = Retorno.Descendants().FirstOrDefault(Function(e) e.Name.LocalName = "InfNfse")
        If Nfse Is Nothing Then Return False
        ' Numero and CodigoVerificacao are looked up only inside that InfNfse, the first Numero in
        ' document order being taken. An empty or non-numeric Numero makes CLng throw, and the
        ' exception leaves this method uncaught.
        Executar("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET NR_NUMERO_NFSE = ?, DS_VERIFICACAO_NFSE = ?, CD_STATUS_NFSE = 4 WHERE CD_LANCAMENTO = ?",
                 CLng(Ler_Tag(New XDocument(Nfse), "Numero")), Ler_Tag(New XDocument(Nfse), "CodigoVerificacao"), CLng(Cod_Lancamento))
        Return True
    End Function

    Private Shared Function Ler_Tag(ByVal Retorno As XDocument, ByVal Tag As String) As String
        ' Matches by local name only, ignoring namespace and prefix; returns "" when absent and
        ' the trimmed text otherwise.
        Dim Elemento = Retorno.Descendants().FirstOrDefault(Function(e) e.Name.LocalName = Tag)
        Return If(Elemento Is Nothing, "", Trim(Elemento.Value))
    End Function

    ''' <summary>The provider's MensagemRetorno items (Codigo, Mensagem, Correcao), shown or left in Erros.</summary>
    Private Sub Exibir_Retorno(ByVal Retorno As XDocument, ByVal Ds_Software_NFSE As String, ByVal Nr_Tela_NFSe As Long)
        Dim Mensagens As New Text.StringBuilder
        ' Each MensagemRetorno adds "Codigo - Mensagem", then " (Correcao)" when a correction is
        ' present, ending in a carriage return.
        For Each Mensagem In Retorno.Descendants().Where(Function(e) e.Name.LocalName = "MensagemRetorno")
            Mensagens.Append(Ler_Tag(New XDocument(Mensagem), "Codigo") & " - " & Ler_Tag(New XDocument(Mensagem), "Mensagem"))
            If Ler_Tag(New XDocument(Mensagem), "Correcao") <> "" Then Mensagens.Append(" (" & Ler_Tag(New XDocument(Mensagem), "Correcao") & ")")
            Mensagens.Append(vbCr)
        Next
        ' With no MensagemRetorno the whole answer XML is shown instead, so an answer of
        ' unexpected shape still reaches the user.
        If Mensagens.Length = 0 Then Mensagens.Append(Retorno.ToString())
        Call New nfse_exibicao_retorno(Nr_Tela_NFSe, "RETORNO NFS-e [" & Ds_Software_NFSE & "]" & vbCr & vbCr & Mensagens.ToString(), True, MsgBoxStyle.Exclamation).Exibir_Mensagem(Erros)
    End Sub

    ''' <summary>
    ''' Sends the XML file to the operation of the provider's generated proxy, at the address the
    ''' caller read from TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE, with the certificate as client
    ''' certificate. Providers with no generated proxy get the file posted to that address
    ''' (nfse_Upload_Arquivo). The answer is saved in NFSe\Enviadas; Nothing after a failure.
    ''' </summary>
    Private Function Chamar_Servico(ByVal Ds_Operacao As String, ByVal Ds_Nome_Certificado As String, ByVal Ds_Software_NFSE As String,
                                    ByVal Ds_URL As String, ByVal Ds_Arquivo As String, ByVal Nr_Tela_NFSe As Long) As XDocument
        Try
            ' A missing file shows its path and returns Nothing without contacting the provider.
            If Not File.Exists(Ds_Arquivo) Then
                Call New nfse_exibicao_retorno(Nr_Tela_NFSe, "Arquivo XML da NFS-e não Existe." & vbCr & Ds_Arquivo, True, MsgBoxStyle.Exclamation).Exibir_Mensagem(Erros)
                Return Nothing
            End If

            st_Status.Text = "Aguarde... Transmitindo NFS-e [" & Ds_Operacao & "]."
            Application.DoEvents()

            ' The file goes to the proxies as text; every branch below leaves the answer as a
            ' string in Resposta.
            Dim Ds_XML As String = File.ReadAllText(Ds_Arquivo)
            Dim Certificado As X509Certificate2 = Busca_X509(Ds_Nome_Certificado)
            Dim Resposta As String

            ' Applied to each proxy before its call: Ds_URL replaces the proxy's default address
            ' only when non-blank, the certificate is attached only when it has a handle, and the
            ' global Variaveis.Proxy is used when set.
            Dim Preparar = Function(Servico As SoapHttpClientProtocol)
                               If Trim(Ds_URL) <> "" Then Servico.Url = Ds_URL
                               If Certificado IsNot Nothing AndAlso Certificado.Handle <> IntPtr.Zero Then Servico.ClientCertificates.Add(Certificado)
                               If Variaveis.Proxy IsNot Nothing Then Servico.Proxy = Variaveis.Proxy
                               Return Servico
                           End Function

            ' The key joins provider and operation with "|"; for "PRÓPRIO DO MUNICÍPIO" the
            ' municipality code takes the provider's place, so code 4115200 and ConsultarLoteRps
            ' give "4115200|ConsultarLoteRps".
            Select Case If(Ds_Software_NFSE = "PRÓPRIO DO MUNICÍPIO", Cod_Rais_Municipio, Ds_Software_NFSE) & "|" & Ds_Operacao
                Case "DBSELLER|RecepcionarLoteRps" : Resposta = CType(Preparar(New nfse_DBSELLER.DBSellerService), nfse_DBSELLER.DBSellerService).RecepcionarLoteRps(Ds_XML)
                Case "DBSELLER|ConsultarSituacaoLoteRps" : Resposta = CType(Preparar(New nfse_DBSELLER.DBSellerService), nfse_DBSELLER.DBSellerService).ConsultarSituacaoLoteRps(Ds_XML)
                Case "DBSELLER|ConsultarLoteRps" : Resposta = CType(Preparar(New nfse_DBSELLER.DBSellerService), nfse_DBSELLER.DBSellerService).ConsultarLoteRps(Ds_XML)
                Case "DBSELLER|CancelarNfse" : Resposta = CType(Preparar(New nfse_DBSELLER.DBSellerService), nfse_DBSELLER.DBSellerService).CancelarNfse(Ds_XML)
                Case "ISISS|RecepcionarLoteRps" : Resposta = CType(Preparar(New nfse_ISISS.NotaFiscalService), nfse_ISISS.NotaFiscalService).RecepcionarLoteRps(Ds_XML)
                ' Both queries map to the one lot query here, so a situation query gets a lot
                ' answer; WS_Consulta_Situacao still records an NFS-e found in it.
                Case "ISISS|ConsultarSituacaoLoteRps", "ISISS|ConsultarLoteRps" : Resposta = CType(Preparar(New nfse_ISISS.NotaFiscalService), nfse_ISISS.NotaFiscalService).ConsultarLoteRps(Ds_XML)
                Case "ISISS|CancelarNfse" : Resposta = CType(Preparar(New nfse_ISISS.NotaFiscalService), nfse_ISISS.NotaFiscalService).CancelarNfse(Ds_XML)
                ' These operations take the fixed ABRASF header before the XML.
                Case "FINTELISS|RecepcionarLoteRps" : Resposta = CType(Preparar(New nfse_FIntelISS.Services), nfse_FIntelISS.Services).RecepcionarLoteRps(Cabecalho_ABRASF(), Ds_XML)
                Case "FINTELISS|ConsultarSituacaoLoteRps", "FINTELISS|ConsultarLoteRps" : Resposta = CType(Preparar(New nfse_FIntelISS.Services), nfse_FIntelISS.Services).ConsultarLoteRps(Cabecalho_ABRASF(), Ds_XML)
                Case "FINTELISS|CancelarNfse" : Resposta = CType(Preparar(New nfse_FIntelISS.Services), nfse_FIntelISS.Services).CancelarNfse(Cabecalho_ABRASF(), Ds_XML)
                Case "GOVERNA|RecepcionarLoteRps" : Resposta = CType(Preparar(New nfse_Governa.eSiat), nfse_Governa.eSiat).RecepcionarLoteRps(Ds_XML)
                ' Both queries go to the RPS query operation, and a cancellation to the
                ' cancelled-notes lot operation.
                Case "GOVERNA|ConsultarSituacaoLoteRps", "GOVERNA|ConsultarLoteRps" : Resposta = CType(Preparar(New nfse_Governa.eSiat), nfse_Governa.eSiat).RecepcionarConsultaRPS(Ds_XML)
                Case "GOVERNA|CancelarNfse" : Resposta = CType(Preparar(New nfse_Governa.eSiat), nfse_Governa.eSiat).RecepcionarLoteNotasCanceladas(Ds_XML)
                ' The synchronous sending can answer with the NFS-e at once, which WS_Enviar
                ' records through Gravar_NFSe.
                Case "4115200|RecepcionarLoteRps" : Resposta = CType(Preparar(New nfse_Proprio_Maringa_PR.NfseServicesService), nfse_Proprio_Maringa_PR.NfseServicesService).EnviarLoteRpsSincrono(Ds_XML)
                Case "4115200|ConsultarSituacaoLoteRps", "4115200|ConsultarLoteRps" : Resposta = CType(Preparar(New nfse_Proprio_Maringa_PR.NfseServicesService), nfse_Proprio_Maringa_PR.NfseServicesService).ConsultarLoteRps(Ds_XML)
                Case "4115200|CancelarNfse" : Resposta = CType(Preparar(New nfse_Proprio_Maringa_PR.NfseServicesService), nfse_Proprio_Maringa_PR.NfseServicesService).CancelarNfse(Ds_XML)
                Case "1600600|RecepcionarLoteRps" : Resposta = CType(Preparar(New nfse_Proprio_Santana_AP.nfseWebService), nfse_Proprio_Santana_AP.nfseWebService).recepcionarLoteRpsSincrono(Ds_XML)
                Case "1600600|ConsultarSituacaoLoteRps" : Resposta = CType(Preparar(New nfse_Proprio_Santana_AP.nfseWebService), nfse_Proprio_Santana_AP.nfseWebService).consultarSituacaoLoteRps(Ds_XML)
                Case "1600600|ConsultarLoteRps" : Resposta = CType(Preparar(New nfse_Proprio_Santana_AP.nfseWebService), nfse_Proprio_Santana_AP.nfseWebService).consultarLoteRps(Ds_XML)
                Case "1600600|CancelarNfse" : Resposta = CType(Preparar(New nfse_Proprio_Santana_AP.nfseWebService), nfse_Proprio_Santana_AP.nfseWebService).cancelarNfse(Ds_XML)
                Case Else
                    ' Any other key posts the file to Ds_URL as form field "arquivo" with type
                    ' text/xml, and the operation name in field "operacao".
                    Resposta = New nfse_Upload_Arquivo(Ds_URL, Ds_Arquivo, "arquivo", "text/xml", New System.Collections.Specialized.NameValueCollection From {{"operacao", Ds_Operacao}}, New System.Collections.Specialized.NameValueCollection).HttpUploadFile()
            End Select

            Directory.CreateDirectory(Path.Combine(My.Application.Info.DirectoryPath, "NFSe", "Enviadas"))
            File.WriteAllText(Pasta_NFSe() & "Enviadas\ret_" & Ds_Operacao & "_" & Ds_Arquivo.Substring(Ds_Arquivo.LastIndexOfAny({"\"c, "/"c}) + 1), Resposta)
            st_Status.Text = "Pronto."
            ' An answer that fails to parse goes to the Catch and is reported as a failed
            ' transmission.
            Return XDocument.Parse(Resposta)
        Catch ex As Exception
            ' Any exception, from the proxy, the upload or the parse, shows the provider and the
            ' error text and returns Nothing.
            Call New nfse_exibicao_retorno(Nr_Tela_NFSe, "FALHA NA TRANSMISSÃO DA NFS-e [" & Ds_Software_NFSE & "]" & vbCr & ex.Message, True, MsgBoxStyle.Critical).Exibir_Mensagem(Erros)
            Return Nothing
        End Try
    End Function

    ''' <summary>The message header that the ABRASF 2 services take beside the XML.</summary>
    Private Shared Function Cabecalho_ABRASF() As String
        ' The version 1.00 is fixed for both the attribute and versaoDados, whatever the provider.
        Return "<cabecalho versao=""1.00"" xmlns=""" & Ns_ABRASF & """><versaoDados>1.00</versaoDados></cabecalho>"
    End Function

#End Region

End Class

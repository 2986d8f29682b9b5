' Exports accounting data as XML to an external SOAP web service. Each routine opens an
' XmlTextWriter on a fixed file in a folder beside the application and fills it from ADODB
' recordsets read over the shared CnBanco connection. It then closes the file, reads it back into
' an XmlDocument and passes the root element to a proxy method that carries a token in a SOAP
' header. A reply that starts with "OK" counts as success, and the two entry routines then store
' the key from the reply on the source row. Any other reply, and any exception, goes to
' Trata_Erros, while status-bar text and Loading_Inicia/Loading_Fim show progress.
Imports System.Xml
Imports System.IO
Imports System.Text
Imports ADODB
Imports System.Web.Services
Imports System.Web.Services.Protocols

Partial Public Class Mivorio_Tributario

    ''' <summary>
    ''' Sends the entries of one daily posting whose origin is 2 or 3. X_Exportacao_Unica only
    ''' decides whether the success dialog appears, so a batch caller can pass False and avoid one
    ''' dialog per posting.
    ''' </summary>
    Sub LctoCtb_Lancamentos_Diarios(ByVal Codigo_Lancamento As Integer, ByVal X_Exportacao_Unica As Boolean)

        ' The writer is created before the Try so that the Catch can still close it. It overwrites
        ' the same lctoctb.xml that LctoCtb_Lancamentos_Diarios_Transferencias writes and rereads,
        ' so the two routines must not run at the same time.
        Dim p_dados As New XmlTextWriter(My.Application.Info.DirectoryPath & "\WsMivorio\lctoctb.xml", System.Text.Encoding.UTF8)
        Dim Str_SQL As String
        Dim Controle_Mensagem As String
        Dim Nr_Sequencia As Long
        Dim CHAVE_ORIGEM As String
        Dim Pessoa_Xml As XmlDocument
        Dim X_XML As String
        Dim X_Lendo As StreamReader
        Dim X_Documento As XmlDocument
        Dim X_Node_A As XmlNode
        Dim X_Tok As nMivorioTributario.ValidationSoapHeader
        Dim nFe As nMivorioTributario.Integracao_Mivorio_Tributario

        Controle_Mensagem = ""

        Try

            Pessoa_Xml = New XmlDocument
            Nr_Sequencia = 0
            CHAVE_ORIGEM = ""
            My.Forms.frm_Principal.st_Status.Text = "Aguarde... Gerando Lançamento Contábil."
            Application.DoEvents()
            Call Loading_Inicia()

            ' The root element gets the fixed ID and VERSAO attributes, and every element written
            ' below goes inside it until the matching WriteEndElement.
            p_dados.WriteStartDocument()
            p_dados.WriteStartElement("MIVORIOEMPRESARIAL")
            p_dados.WriteAttributeString("ID", "INTEGRACAO")
            p_dados.WriteAttributeString("VERSAO", "1.0")

            ' EMITENTE identifies the company once, ahead of the entries, and the same code is
            ' repeated inside each LANCAMENTO.
            p_dados.WriteStartElement("EMITENTE")
            p_dados.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
            p_dados.WriteEndElement()

            Dim R_Lancamento As New ADODB.Recordset()
            With R_Lancamento
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseServer
            End With

            ' Only origins 2 and 3 are selected here, and origin 4 is handled by the transfers
            ' routine. The Integer code is concatenated directly into the statement.
            Str_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_WEBSERVICE_CONTABIL_LANCAMENTOS_CTB WHERE " & _
                      "(CD_ORIGEM = 2 OR " & _
                      "CD_ORIGEM = 3) AND " & _
                      "(CD_LANCAMENTO = " & Codigo_Lancamento & ")"

            R_Lancamento.Open(Str_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            Str_SQL = String.Empty

            ' When no rows come back the loop is skipped, and a document holding only the root and
            ' EMITENTE is still sent.
            If R_Lancamento.RecordCount > 0 Then
                R_Lancamento.MoveFirst()
                Do While R_Lancamento.EOF = False
                    ' The origin chooses the fixed prefix of the source key: origin 2 with posting
                    ' 57 gives "QEMP_LDS_57", and origin 3 gives "QEMP_LDE_57". The WHERE clause
                    ' admits no other origin.
                    Select Case R_Lancamento!CD_ORIGEM.Value
                        Case 2
                            CHAVE_ORIGEM = "QEMP_LDS_" & R_Lancamento!CD_LANCAMENTO.Value
                        Case 3
                            CHAVE_ORIGEM = "QEMP_LDE_" & R_Lancamento!CD_LANCAMENTO.Value
                    End Select

                    ' ITEM numbers the entries from 1 in the order they are read, so three rows
                    ' produce ITEM 1, 2 and 3.
                    Nr_Sequencia = Nr_Sequencia + 1
                    p_dados.WriteStartElement("LANCAMENTO_CONTABIL")
                    p_dados.WriteAttributeString("ITEM", Nr_Sequencia)

                    p_dados.WriteStartElement("LANCAMENTO")
                    p_dados.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                    p_dados.WriteElementString("CODIGOESTAB", R_Lancamento!CD_FILIAL_MIVORIO.Value)
                    p_dados.WriteElementString("CHAVEORIGEM", CHAVE_ORIGEM)
                    ' Column values reach WriteElementString through VB's implicit conversion to
                    ' String, so dates take the machine culture's format. DT_LANCAMENTO fills both
                    ' DATALCTOCTB and DATAHORALCTOCTB.
                    p_dados.WriteElementString("DATALCTOCTB", R_Lancamento!DT_LANCAMENTO.Value)
                    p_dados.WriteElementString("NUMERODCTO", R_Lancamento!NR_DOCUMENTO.Value)
                    p_dados.WriteElementString("CONTACTBDEB", R_Lancamento!CD_CONTA_DEBITO.Value)
                    p_dados.WriteElementString("CONTACTBCRED", R_Lancamento!CD_CONTA_CREDITO.Value)
                    p_dados.WriteElementString("CODIGOHISTCTB", R_Lancamento!CD_HISTORICO.Value)
                    ' The complement is cut to its first 299 characters, and a database null
                    ' becomes an empty element.
                    p_dados.WriteElementString("COMPLHIST", If(IsDBNull(R_Lancamento!DS_COMPLEMENTO.Value), "", Mid(R_Lancamento!DS_COMPLEMENTO.Value, 1, 299)))
                    ' "0.00" always gives two decimals and no group separator, and a decimal comma
                    ' is then swapped for a period. Under a comma-decimal culture, 1234.5 becomes
                    ' "1234,50" and then "1234.50".
                    p_dados.WriteElementString("VALORLCTOCTB", Replace(Format(CDbl(R_Lancamento!VL_LANCAMENTO.Value), "0.00"), ",", "."))
                    p_dados.WriteElementString("DATAHORALCTOCTB", R_Lancamento!DT_LANCAMENTO.Value)
                    ' The first WriteEndElement closes LANCAMENTO and the second closes
                    ' LANCAMENTO_CONTABIL, so each row yields one nested pair.
                    p_dados.WriteEndElement()

                    p_dados.WriteEndElement()

                    R_Lancamento.MoveNext()

                Loop

            End If

            R_Lancamento.Close()
            Nr_Sequencia = 0
            R_Lancamento = Nothing

            ' Closes the MIVORIOEMPRESARIAL root. Close then flushes the file, which must happen
            ' before it is read back below, or the text would be incomplete.
            p_dados.WriteEndElement()
            p_dados.Close()

            X_XML = ""
            ' Reading the flushed file back turns the written text into a DOM, so its root element
            ' can be passed as the XmlNode argument the proxy method takes.
            X_Lendo = File.OpenText(My.Application.Info.DirectoryPath & "\WsMivorio\lctoctb.xml")
            X_XML = X_Lendo.ReadToEnd

            X_Lendo.Close()

            X_Documento = New XmlDocument
            X_Documento.LoadXml(X_XML)

            X_Node_A = X_Documento.DocumentElement

            ' The token travels in a SOAP header object attached to the proxy. Setting Url
            ' replaces the proxy's built-in endpoint with the configured address.
            X_Tok = New nMivorioTributario.ValidationSoapHeader
            X_Tok.DevToken = CodTkWs
            nFe = New nMivorioTributario.Integracao_Mivorio_Tributario

            nFe.ValidationSoapHeaderValue = X_Tok
            nFe.Url = Ds_Endereco_WebService

            ' DoEvents lets the status label repaint before the web service call blocks the UI
            ' thread.
            My.Forms.frm_Principal.st_Status.Text = "Aguarde... Web Service."
            Application.DoEvents()

            Controle_Mensagem = nFe.Lancamentos_Contabeis(X_Node_A)

            ' Only the first two characters decide success. The key is taken from characters 20 to
            ' 39 of the reply: a 45-character reply gives those 20 characters, a 30-character
            ' reply gives characters 20 to 30, and a reply under 20 characters gives an empty key.
            If Mid(Controle_Mensagem, 1, 2) = "OK" Then

                If X_Exportacao_Unica Then
                    MsgBox("Dados do WebService Validados com Sucesso. Chave Lançamento Contábil:" & Mid(Controle_Mensagem, 20, 20), MsgBoxStyle.Information, My.Application.Info.Title)
                End If

                My.Forms.frm_Principal.st_Status.Text = "Aguarde... Gravando Chave"
                Dim Cmd_Chave As New ADODB.Command()
                Cmd_Chave.ActiveConnection = CnBanco
                ' The key is bound through the ? placeholder as a 20-character varchar parameter,
                ' matching the 20 characters Mid takes. The same statement sets
                ' CD_STATUS_INTEGRACAO_MIVORIO to 2 on the posting row.
                Cmd_Chave.CommandText = "UPDATE DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS SET CD_CHAVE_MIVORIO_TRIBUTARIO = ?, CD_STATUS_INTEGRACAO_MIVORIO = 2 WHERE CD_LANCAMENTO = " & Codigo_Lancamento
                Cmd_Chave.Parameters.Append(Cmd_Chave.CreateParameter("CHAVE", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 20, Mid(Controle_Mensagem, 20, 20)))
                Cmd_Chave.Execute()

            Else

                ' A failure reply is reported, but nothing is written back, so the posting keeps
                ' its earlier key and status.
                Call Trata_Erros("Falha no WebService de Lançamentos Contabeis LD.!" & vbNewLine & _
                                 Controle_Mensagem, "", Nothing)

            End If

            My.Forms.frm_Principal.st_Status.Text = "Pronto."
            Application.DoEvents()
            Call Loading_Fim()

        Catch ex As Exception

            ' The writer may already be closed or half written, so errors from closing it are
            ' swallowed and the original exception is the one reported.
            Try
                p_dados.Close()
                p_dados = Nothing
            Catch EX1 As Exception
            End Try

            ' Controle_Mensagem is still empty when the exception happened before the service
            ' answered, so the report then shows an empty reply.
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & _
                             "Retorno WebService: " & Controle_Mensagem, "", Nothing)

        End Try


    End Sub

    ''' <summary>
    ''' Sends the ledger account of one customer (X_Cliente True) or one supplier (False), looked up
    ''' in the chart of accounts by the entity's NR_CPFCNPJ.
    ''' </summary>
    Sub Pessoa_Conta_Ctb(ByVal Codigo_Entidade As Integer, ByVal X_Cliente As Boolean, ByVal X_Exportacao_Unica As Boolean)

        ' This routine uses its own file, pessoacontactb.xml, separate from the one the entry
        ' routines share.
        Dim p_dados As New XmlTextWriter(My.Application.Info.DirectoryPath & "\WsMivorio\pessoacontactb.xml", System.Text.Encoding.UTF8)
        Dim Str_SQL As String
        Dim Controle_Mensagem As String
        Dim Pessoa_Xml As XmlDocument
        Dim CNPJ_CPF As String
        Dim X_XML As String
        Dim X_Lendo As StreamReader
        Dim X_Documento As XmlDocument
        Dim X_Node_A As XmlNode
        Dim X_Tok As nMivorioTributario.ValidationSoapHeader
        Dim nFe As nMivorioTributario.Integracao_Mivorio_Tributario

        Dim X_Conta As Boolean

        Controle_Mensagem = ""

        Try

            Pessoa_Xml = New XmlDocument

            My.Forms.frm_Principal.st_Status.Text = "Aguarde... Gerando."
            Application.DoEvents()

            p_dados.WriteStartDocument()
            p_dados.WriteStartElement("MIVORIOEMPRESARIAL")
            p_dados.WriteAttributeString("ID", "INTEGRACAO")
            p_dados.WriteAttributeString("VERSAO", "1.0")

            Dim REntidade As New ADODB.Recordset()
            Dim RConta As New ADODB.Recordset()

            With REntidade
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseServer
            End With

            ' The flag chooses which role column must be 1, so an entity without that role is
            ' treated as not found.
            If X_Cliente = True Then
                Str_SQL = "SELECT NR_CPFCNPJ FROM DBO.TBL_ENTIDADES WHERE X_CLIENTE = 1 AND " & _
                          "CD_ENTIDADE = " & Codigo_Entidade
            Else
                Str_SQL = "SELECT NR_CPFCNPJ FROM DBO.TBL_ENTIDADES WHERE X_FORNECEDOR = 1 AND " & _
                          "CD_ENTIDADE = " & Codigo_Entidade
            End If

            REntidade.Open(Str_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            Str_SQL = String.Empty

            ' This exit comes before Loading_Inicia, so no Loading_Fim is needed. The writer is
            ' closed so the half-written file is released.
            If REntidade.RecordCount = 0 Then
                MsgBox("Nenhuma Entidade Encontrada. Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Critical, My.Application.Info.Title)
                REntidade.Close()
                p_dados.Close()
                Exit Sub
            End If

            Call Loading_Inicia()

            If REntidade.RecordCount > 0 Then

                My.Forms.frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configuração Empresa."
                Application.DoEvents()
                ' The company's X_USA_CONTA_CTB_MATRIZ_FILIAL setting is read once, before the
                ' loop, and decides how accounts are matched below.
                X_Conta = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, _
                      "", _
                      "X_USA_CONTA_CTB_MATRIZ_FILIAL", _
                      "TBL_EMPRESAS", _
                      "CD_EMPRESA = " & Codigo_Empresa, _
                       "", "", False)
                Application.DoEvents()

                Do While REntidade.EOF = False

                    CNPJ_CPF = REntidade!NR_CPFCNPJ.Value

                    With RConta
                        .ActiveConnection = CnBanco
                        .CursorLocation = CursorLocationEnum.adUseServer
                    End With

                    ' Customers use X_ATRIBUTO 1 and suppliers use 2. With X_Conta set, the first
                    ' 10 characters may appear anywhere in NR_CPFCNPJ: "12345678000195" searches
                    ' for '%1234567800%', so any account containing them can match. Otherwise the
                    ' whole number must be equal.
                    If X_Cliente = True Then
                        If X_Conta = True Then
                            ' Single quotes are doubled so the value stays inside one SQL literal,
                            ' and TOP(1) keeps a single account when several match.
                            Str_SQL = "SELECT TOP(1) CD_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE (" & _
                                             "NR_CPFCNPJ Like '%" & Replace(Mid(CNPJ_CPF, 1, 10), "'", "''") & "%' AND " & _
                                             "X_ATRIBUTO = 1 AND " & _
                                             "CD_EMPRESA = " & Codigo_Empresa & ")"
                        Else
                            Str_SQL = "SELECT TOP(1) CD_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE (" & _
                                             "NR_CPFCNPJ = '" & (Replace(CNPJ_CPF, "'", "''") & "'") & " AND " & _
                                             "X_ATRIBUTO = 1 AND " & _
                                             "CD_EMPRESA = " & Codigo_Empresa & ")"
                        End If

                    Else
                        If X_Conta = True Then
                            Str_SQL = "SELECT TOP(1) CD_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE (" & _
                                             "NR_CPFCNPJ Like '%" & Replace(Mid(CNPJ_CPF, 1, 10), "'", "''") & "%' AND " & _
                                             "X_ATRIBUTO = 2 AND " & _
                                             "CD_EMPRESA = " & Codigo_Empresa & ")"
                        Else
                            Str_SQL = "SELECT TOP(1) CD_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE (" & _
                                             "NR_CPFCNPJ = '" & (Replace(CNPJ_CPF, "'", "''") & "'") & " AND " & _
                                             "X_ATRIBUTO = 2 AND " & _
                                             "CD_EMPRESA = " & Codigo_Empresa & ")"
                        End If

                    End If

                    RConta.Open(Str_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    Str_SQL = String.Empty

                    ' An entity with no matching account adds no PESSOA element, and the document
                    ' is still sent even if it holds only the root.
                    If RConta.RecordCount > 0 Then

                        p_dados.WriteStartElement("PESSOA")
                        p_dados.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                        p_dados.WriteElementString("CNPJCPF", CNPJ_CPF)

                        ' Only the account for the chosen role is filled, and the other is sent
                        ' empty. The two elements appear in a different order in each branch.
                        If X_Cliente = True Then
                            p_dados.WriteElementString("CONTACLIENTE", RConta!CD_CONTA.Value)
                            p_dados.WriteElementString("CONTAFORNECEDOR", "")
                        Else
                            p_dados.WriteElementString("CONTAFORNECEDOR", RConta!CD_CONTA.Value)
                            p_dados.WriteElementString("CONTACLIENTE", "")
                        End If

                        p_dados.WriteEndElement()
                    End If

                    RConta.Close()
                    RConta = Nothing
                    Application.DoEvents()

                    REntidade.MoveNext()

                Loop

            End If

            REntidade.Close()
            REntidade = Nothing

            ' This closes the root, and Close flushes the file before it is reread just below.
            p_dados.WriteEndElement()
            p_dados.Close()

            X_XML = ""
            X_Lendo = File.OpenText(My.Application.Info.DirectoryPath & "\WsMivorio\pessoacontactb.xml")
            X_XML = X_Lendo.ReadToEnd
            X_Lendo.Close()

            X_Documento = New XmlDocument
            X_Documento.LoadXml(X_XML)

            X_Node_A = X_Documento.DocumentElement

            X_Tok = New nMivorioTributario.ValidationSoapHeader
            X_Tok.DevToken = CodTkWs
            nFe = New nMivorioTributario.Integracao_Mivorio_Tributario

            nFe.ValidationSoapHeaderValue = X_Tok
            nFe.Url = Ds_Endereco_WebService

            My.Forms.frm_Principal.st_Status.Text = "Aguarde... Web Service."
            Application.DoEvents()

            Controle_Mensagem = nFe.Pessoa_Conta_Ctb(X_Node_A)

            ' Unlike the entry routines, success stores nothing in the database. Characters 20 to
            ' 39 of the reply are only shown in the dialog.
            If Mid(Controle_Mensagem, 1, 2) = "OK" Then

                If X_Exportacao_Unica Then
                    MsgBox("Dados do WebService Validados com Sucesso." & Mid(Controle_Mensagem, 20, 20), MsgBoxStyle.Information, My.Application.Info.Title)
                End If

            Else

                ' The reply text is appended to the report, so the service's own message reaches
                ' the user.
                Call Trata_Erros("Falha no WebService de Pessoa Conta Ctb.!" & vbNewLine & _
                                 Controle_Mensagem, "", Nothing)

            End If

            My.Forms.frm_Principal.st_Status.Text = "Pronto."
            Application.DoEvents()
            Call Loading_Fim()

        Catch ex As Exception

            ' As in the other routines, errors from closing the writer are ignored so the first
            ' exception is the one reported.
            Try
                p_dados.Close()
                p_dados = Nothing
            Catch EX1 As Exception
            End Try

            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & _
                             "Retorno WebService: " & Controle_Mensagem, "", Nothing)

        End Try


    End Sub

    ''' <summary>
    ''' Follows the same flow as LctoCtb_Lancamentos_Diarios for origin 4, where Codigo_Lancamento
    ''' holds a transfer code. The source key gets its own prefix, and the returned key is stored on
    ''' the transfers table by CD_TRANSFERENCIA.
    ''' </summary>
    Sub LctoCtb_Lancamentos_Diarios_Transferencias(ByVal Codigo_Lancamento As Integer, ByVal X_Exportacao_Unica As Boolean)

        Dim p_dados As New XmlTextWriter(My.Application.Info.DirectoryPath & "\WsMivorio\lctoctb.xml", System.Text.Encoding.UTF8)
        Dim Str_SQL As String
        Dim Controle_Mensagem As String
        Dim Nr_Sequencia As Long
        Dim CHAVE_ORIGEM As String
        Dim Pessoa_Xml As XmlDocument
        Dim X_XML As String
        Dim X_Lendo As StreamReader
        Dim X_Documento As XmlDocument
        Dim X_Node_A As XmlNode
        Dim X_Tok As nMivorioTributario.ValidationSoapHeader
        Dim nFe As nMivorioTributario.Integracao_Mivorio_Tributario

        Controle_Mensagem = ""

        Try

            Pessoa_Xml = New XmlDocument
            Nr_Sequencia = 0
            My.Forms.frm_Principal.st_Status.Text = "Aguarde... Gerando Lançamento Contábil."
            Application.DoEvents()
            Call Loading_Inicia()

            p_dados.WriteStartDocument()
            p_dados.WriteStartElement("MIVORIOEMPRESARIAL")
            p_dados.WriteAttributeString("ID", "INTEGRACAO")
            p_dados.WriteAttributeString("VERSAO", "1.0")

            p_dados.WriteStartElement("EMITENTE")
            p_dados.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
            p_dados.WriteEndElement()

            Dim R_Lancamento As New ADODB.Recordset()
            With R_Lancamento
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseServer
            End With

            ' Only origin 4 rows are read, so the prefix below needs no Select on CD_ORIGEM.
            Str_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_WEBSERVICE_CONTABIL_LANCAMENTOS_CTB WHERE " & _
                      "(CD_ORIGEM = 4) AND " & _
                      "(CD_LANCAMENTO = " & Codigo_Lancamento & ")"

            R_Lancamento.Open(Str_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            Str_SQL = String.Empty

            If R_Lancamento.RecordCount > 0 Then
                R_Lancamento.MoveFirst()
                Do While R_Lancamento.EOF = False
                    ' For example, transfer 57 gives "QEMP_TRF_57".
                    CHAVE_ORIGEM = "QEMP_TRF_" & R_Lancamento!CD_LANCAMENTO.Value
                    Nr_Sequencia = Nr_Sequencia + 1
                    p_dados.WriteStartElement("LANCAMENTO_CONTABIL")
                    p_dados.WriteAttributeString("ITEM", Nr_Sequencia)

                    p_dados.WriteStartElement("LANCAMENTO")
                    p_dados.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                    p_dados.WriteElementString("CODIGOESTAB", R_Lancamento!CD_FILIAL_MIVORIO.Value)
                    p_dados.WriteElementString("CHAVEORIGEM", CHAVE_ORIGEM)
                    p_dados.WriteElementString("DATALCTOCTB", R_Lancamento!DT_LANCAMENTO.Value)

                    ' A null document number is written as an empty NUMERODCTO element instead of
                    ' passing DBNull to the writer.
                    If Not IsDBNull(R_Lancamento!NR_DOCUMENTO.Value) Then
                        p_dados.WriteElementString("NUMERODCTO", R_Lancamento!NR_DOCUMENTO.Value)
                    Else
                        p_dados.WriteElementString("NUMERODCTO", "")
                    End If

                    p_dados.WriteElementString("CONTACTBDEB", R_Lancamento!CD_CONTA_DEBITO.Value)
                    p_dados.WriteElementString("CONTACTBCRED", R_Lancamento!CD_CONTA_CREDITO.Value)
                    p_dados.WriteElementString("CODIGOHISTCTB", R_Lancamento!CD_HISTORICO.Value)
                    p_dados.WriteElementString("COMPLHIST", If(IsDBNull(R_Lancamento!DS_COMPLEMENTO.Value), "", Mid(R_Lancamento!DS_COMPLEMENTO.Value, 1, 299)))
                    ' The amount gets the same two-decimal, period-separated formatting, so 10
                    ' gives "10.00".
                    p_dados.WriteElementString("VALORLCTOCTB", Replace(Format(CDbl(R_Lancamento!VL_LANCAMENTO.Value), "0.00"), ",", "."))
                    p_dados.WriteElementString("DATAHORALCTOCTB", R_Lancamento!DT_LANCAMENTO.Value)
                    p_dados.WriteEndElement()

                    p_dados.WriteEndElement()

                    R_Lancamento.MoveNext()

                Loop

            End If

            R_Lancamento.Close()
            Nr_Sequencia = 0
            R_Lancamento = Nothing

            p_dados.WriteEndElement()
            p_dados.Close()

            X_XML = ""
            X_Lendo = File.OpenText(My.Application.Info.DirectoryPath & "\WsMivorio\lctoctb.xml")
            X_XML = X_Lendo.ReadToEnd
            X_Lendo.Close()

            X_Documento = New XmlDocument
            X_Documento.LoadXml(X_XML)

            X_Node_A = X_Documento.DocumentElement

            X_Tok = New nMivorioTributario.ValidationSoapHeader
            X_Tok.DevToken = CodTkWs
            nFe = New nMivorioTributario.Integracao_Mivorio_Tributario

            nFe.ValidationSoapHeaderValue = X_Tok
            nFe.Url = Ds_Endereco_WebService

            My.Forms.frm_Principal.st_Status.Text = "Aguarde... Web Service."
            Application.DoEvents()

            Controle_Mensagem = nFe.Lancamentos_Contabeis(X_Node_A)

            ' The success test and the key position in the reply are the same as for daily
            ' postings.
            If Mid(Controle_Mensagem, 1, 2) = "OK" Then

                If X_Exportacao_Unica Then
                    MsgBox("Dados do WebService Validados com Sucesso. Chave Lançamento Contábil:" & Mid(Controle_Mensagem, 20, 20), MsgBoxStyle.Information, My.Application.Info.Title)
                End If

                My.Forms.frm_Principal.st_Status.Text = "Aguarde... Gravando Chave"
                Dim Cmd_Chave As New ADODB.Command()
                Cmd_Chave.ActiveConnection = CnBanco
                ' The key and status 2 go to the transfers table, matched on CD_TRANSFERENCIA
                ' against the code this routine received.
                Cmd_Chave.CommandText = "UPDATE DBO.TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS SET CD_CHAVE_MIVORIO_TRIBUTARIO = ?, CD_STATUS_INTEGRACAO_MIVORIO = 2 WHERE CD_TRANSFERENCIA = " & Codigo_Lancamento
                Cmd_Chave.Parameters.Append(Cmd_Chave.CreateParameter("CHAVE", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 20, Mid(Controle_Mensagem, 20, 20)))
                Cmd_Chave.Execute()

            Else

                Call Trata_Erros("Falha no WebService de Lançamentos Contabeis LD - Transferências!" & vbNewLine & _
                                 Controle_Mensagem, "", Nothing)

            End If

            My.Forms.frm_Principal.st_Status.Text = "Pronto."
            Application.DoEvents()
            Call Loading_Fim()

        Catch ex As Exception

            Try
                p_dados.Close()
                p_dados = Nothing
            Catch EX1 As Exception
            End Try

            ' The method name in the report tells which of the three routines failed, since their
            ' error texts are otherwise alike.
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & _
                             "Retorno WebService: " & Controle_Mensagem, "", Nothing)

        End Try


    End Sub

End Class

' Builds integration XML from SQL Server views read through ADO and sends it to the tax
' integration SOAP web service. One method handles the ledger accounts of an entity's people, the
' other the ledger entries of a single transfer. Both follow the same order: open a UTF-8 file
' under the WsMivorio folder, write the MIVORIOEMPRESARIAL root, add one element per recordset
' row, close the file, read it back into an XmlDocument and pass its root element to the service.
' A reply beginning with "OK" counts as success, and anything else goes to Trata_Erros. Both rely
' on shared class state: the ADO connection CnBanco, the company code, the service token and
' address, the status label and the timing fields used by the error log.
Imports System.IO
Imports System.Xml

Partial Public Class Mivorio_Tributario

#Region "Pessoas - Contas CTb"
    ''' <summary>
    ''' In web service mode, writes one PESSOA element per row. Otherwise, registers each non-null
    ''' client or supplier account through CadastrarPlanoEspeficicoContaContabil and stores the pair
    ''' in the Firebird PESSOACONTACTB table. In both modes the resulting file is then sent to
    ''' Pessoa_Conta_Ctb.
    ''' </summary>
    Public Sub Pessoa_Conta_Ctb_Tabela_Entidade(Codigo_Entidade As Integer,
                                         X_Exportacao_Unica As Boolean,
                                         X_Integracao_WebService As Boolean)

        ' Holds the kind of the last account registered for the current row, so a row with both
        ' accounts ends as Fornecedor.
        Dim pessoaCTb As nMivorio.IntegracaoContabil.Contabilidade.TipoDeEntidade = Nothing
        ' The writer is created outside Try so the Catch block can close it. If the WsMivorio
        ' folder is missing, this throws to the caller without being logged. Each run overwrites
        ' the file.
        Dim XmlTextWriter As XmlTextWriter = New XmlTextWriter(My.Application.Info.DirectoryPath & "\WsMivorio\pessoacontactb.xml", System.Text.Encoding.UTF8)
        ' Declared outside Try so the Catch block can add the service reply to the error text; it
        ' is still empty if the failure happens before the call.
        Dim msg As String = ""

        Procedures.Libera_Memoria()

        ' Shared start time that the Catch block reads to report elapsed time in the export log;
        ' each run overwrites it.
        t_inicioArquivo = Now

        Try

            Dim XmlDoc As New XmlDocument

            Dim xmlSessao As String = ""
            Dim xmlRetorno As String = ""
            Dim xmlPath As String = ""
            Dim xmlFileName As String = ""
            Dim consulta As String = ""
            Dim Ultimo_Codigo_Pessoa As String = ""
            Dim Codigo_Pessoa As String = ""
            Dim Seq_Pessoa As Integer = 0

            st_Status.Text = "Aguarde... Gerando."
            ' Lets the UI repaint the status label, and also lets other UI events run while the
            ' export is in progress.
            Application.DoEvents()

            XmlTextWriter.WriteStartDocument()

            ' Escreve o elemento raiz
            XmlTextWriter.WriteStartElement("MIVORIOEMPRESARIAL")
            XmlTextWriter.WriteAttributeString("ID", "INTEGRACAO")
            XmlTextWriter.WriteAttributeString("VERSAO", "1.0")

            Dim Rst_Pessoa_Conta_Ctb As New ADODB.Recordset

            st_Status.Text = "Aguarde... Pesquisando Dados das Entidades."
            Application.DoEvents()

            With Rst_Pessoa_Conta_Ctb
                .ActiveConnection = CnBanco
                ' Client-side cursor (adUseClient), so RecordCount gives the real row count and
                ' the > 0 test below works before iterating.
                .CursorLocation = 3

                consulta = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_CTB_DETALHAMENTO WHERE CD_ENTIDADE =  " & Codigo_Entidade
                .Open(consulta, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                consulta = String.Empty

                If .RecordCount > 0 Then
                    Do While .EOF = False
                        ' DBNull.ToString returns an empty string, so a null document number gives
                        ' an empty CNPJCPF element instead of an exception.
                        Ultimo_Codigo_Pessoa = .Fields("NR_CPFCNPJ").Value.ToString
                        st_Status.Text = "Aguarde... Gerando Conta Contábil " & Ultimo_Codigo_Pessoa & "."
                        Application.DoEvents()

                        ' This branch writes XML and never touches Firebird. The other branch
                        ' writes nothing inside the loop, so in that mode the file sent to the
                        ' service holds only the root element.
                        If X_Integracao_WebService Then
                            XmlTextWriter.WriteStartElement("PESSOA")
                            XmlTextWriter.WriteElementString("CODIGOEMPRESA", CStr(Codigo_Empresa_Mivorio_Tributario))
                            XmlTextWriter.WriteElementString("CNPJCPF", Ultimo_Codigo_Pessoa)
                            ' A DBNull account is sent as an empty element, not left out.
                            XmlTextWriter.WriteElementString("CONTACLIENTE", If(IsDBNull(.Fields("CD_CONTA_CTB_CLI").Value), "", CStr(.Fields("CD_CONTA_CTB_CLI").Value)))
                            XmlTextWriter.WriteElementString("CONTAFORNECEDOR", If(IsDBNull(.Fields("CD_CONTA_CTB_FOR").Value), "", CStr(.Fields("CD_CONTA_CTB_FOR").Value)))
                            XmlTextWriter.WriteEndElement()
                        Else
                            ' Cleared for every row so the check below sees only a kind set for
                            ' this row, not one left over from the previous row.
                            pessoaCTb = Nothing
                            If Not IsDBNull(.Fields("CD_CONTA_CTB_CLI").Value) Then
                                pessoaCTb = nMivorio.IntegracaoContabil.Contabilidade.TipoDeEntidade.Cliente
                                ' The account value fills both the second and third arguments, and
                                ' pessoaCTb passes the client kind.
                                CadastrarPlanoEspeficicoContaContabil(Codigo_Empresa_Mivorio_Tributario, .Fields("CD_CONTA_CTB_CLI").Value, .Fields("CD_CONTA_CTB_CLI").Value, pessoaCTb)

                            End If

                            If Not IsDBNull(.Fields("CD_CONTA_CTB_FOR").Value) Then
                                pessoaCTb = nMivorio.IntegracaoContabil.Contabilidade.TipoDeEntidade.Fornecedor
                                CadastrarPlanoEspeficicoContaContabil(Codigo_Empresa_Mivorio_Tributario, .Fields("CD_CONTA_CTB_FOR").Value, .Fields("CD_CONTA_CTB_FOR").Value, pessoaCTb)

                            End If
                            If pessoaCTb <> Nothing Then
                                ' The resolved Firebird person code is used in both the lookup
                                ' query and the write parameters below.
                                Codigo_Pessoa = Get_Pessoa_Firebird(Rst_Pessoa_Conta_Ctb!NR_CPFCNPJ, Rst_Pessoa_Conta_Ctb!NR_SEQUENCIAL, .Fields("CD_PAIS_BACEN").Value, .Fields("DS_UF").Value, .Fields("X_PRODUTOR_RURAL").Value)

                                ' Read first to choose between INSERT and UPDATE, which keeps one
                                ' PESSOACONTACTB row per company and person pair.
                                consulta = "SELECT * FROM PESSOACONTACTB WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND CODIGOPESSOA = " & Codigo_Pessoa
                                Dim _da As System.Data.Common.DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(consulta)
                                Dim _dsPessoaContaCtb As New DataSet
                                ' FillSchema loads the column definitions, so the table carries
                                ' column types even when the SELECT returns no rows; that table is
                                ' passed to every AdicionarParametro call.
                                _da.FillSchema(_dsPessoaContaCtb, SchemaType.Source, "PESSOACONTACTB")
                                _da.Fill(_dsPessoaContaCtb, "PESSOACONTACTB")
                                Dim _dtPessoaContaCtb As DataTable = _dsPessoaContaCtb.Tables("PESSOACONTACTB")

                                If _dtPessoaContaCtb.Rows.Count <= 0 Then
                                    consulta = "INSERT INTO PESSOACONTACTB ( CODIGOEMPRESA,  CODIGOPESSOA,  CONTACTBCLI,  CONTACTBFOR )" &
                                               "VALUES " &
                                               "                    (@CODIGOEMPRESA, @CODIGOPESSOA, @CONTACTBCLI, @CONTACTBFOR )"
                                Else
                                    consulta = "UPDATE PESSOACONTACTB SET " &
                                               "CONTACTBCLI = @CONTACTBCLI, " &
                                               "CONTACTBFOR = @CONTACTBFOR  " &
                                               " WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CODIGOPESSOA = @CODIGOPESSOA "
                                End If

                                Dim _Comando_Pessoa_Conta_Ctb As System.Data.Common.DbCommand = ConexaoBancoDadosFireBird.CriarComando(consulta)

                                ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_Pessoa_Conta_Ctb, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, _dtPessoaContaCtb)
                                ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_Pessoa_Conta_Ctb, "@CODIGOPESSOA", Codigo_Pessoa, _dtPessoaContaCtb)
                                ' Values go straight from the recordset, so a null account reaches
                                ' AdicionarParametro as DBNull.
                                ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_Pessoa_Conta_Ctb, "@CONTACTBCLI", .Fields("CD_CONTA_CTB_CLI").Value, _dtPessoaContaCtb)
                                ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_Pessoa_Conta_Ctb, "@CONTACTBFOR", .Fields("CD_CONTA_CTB_FOR").Value, _dtPessoaContaCtb)

                                ConexaoBancoDadosFireBird.ExecutarComando(_Comando_Pessoa_Conta_Ctb)

                            End If

                        End If

                        Application.DoEvents()

                        .MoveNext()
                    Loop

                End If

            End With

            Rst_Pessoa_Conta_Ctb = Nothing

            'Escreve o final do elemento
            XmlTextWriter.WriteEndElement()

            ' Closing flushes the writer and releases the file so it can be reopened for reading
            ' below.
            XmlTextWriter.Close()

            xmlRetorno = ""

            'ABRE O ARQUIVO PARA ENVIAR AO SERVIDOR
            Dim Xml_Enviar_Pessoa_Conta_Ctb = System.IO.File.OpenText(My.Application.Info.DirectoryPath & "\WsMivorio\pessoacontactb.xml")
            xmlRetorno = Xml_Enviar_Pessoa_Conta_Ctb.ReadToEnd()
            Xml_Enviar_Pessoa_Conta_Ctb.Close()

            Dim DocumentoXML As New XmlDocument

            DocumentoXML.LoadXml(xmlRetorno)
            Dim ElementoRaiz As XmlNode = DocumentoXML.DocumentElement

            Dim Validacao As New jalneMex.nMivorioTributario.ValidationSoapHeader
            ' The token is sent as a SOAP header on calls through this proxy, and Url points the
            ' proxy at Ds_Endereco_WebService.
            Validacao.DevToken = CodTkWs

            Dim iMivorioTributario As New jalneMex.nMivorioTributario.Integracao_Mivorio_Tributario
            iMivorioTributario.ValidationSoapHeaderValue = Validacao
            iMivorioTributario.Url = Ds_Endereco_WebService

            st_Status.Text = "Aguarde... Web Service."
            Application.DoEvents()

            ' The reply is a plain string: its first two characters decide success, and characters
            ' 20 to 39 are treated as the returned key.
            msg = iMivorioTributario.Pessoa_Conta_Ctb(ElementoRaiz)

            ' Mid does not throw on short replies. For a reply of "OK" alone, Mid(msg, 20, 20)
            ' gives an empty string; for a 30-character reply it gives characters 20 through 30.
            ' The success box appears only when X_Exportacao_Unica is set.
            If Mid(msg, 1, 2) = "OK" Then
                If X_Exportacao_Unica Then
                    MsgBox("Dados do WebService Validados com Sucesso." & Mid(msg, 20, 20), Microsoft.VisualBasic.MsgBoxStyle.Information, My.Application.Info.Title)
                End If
            Else
                Trata_Erros("Falha no WebService de Pessoa Conta Ctb.!" & vbNewLine & msg, "frm_Integracao_WS_Mivorio_Tributario")
            End If

            st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch ex As Exception
            ' Closing is wrapped in its own Try because the writer may already be closed or may
            ' itself be the source of the failure; an error here must not replace the original
            ' exception.
            Try
                XmlTextWriter.Close()
                XmlTextWriter = Nothing
            Catch
            End Try
            ' When X_Integracao_WebService is False, errors go to the export log with timing; when
            ' it is True, they are shown through Trata_Erros with the service reply.
            If Not X_Integracao_WebService Then
                t_fimArquivo = Now
                t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
                Dim str_diferencaArquivo As String
                ' Both figures are totals for the same interval, not minutes plus leftover
                ' seconds: a 90-second run gives "1.500000 minutos e 90.000000 segundos", using
                ' the current culture's decimal separator.
                str_diferencaArquivo = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"
                ' GetCurrentMethod supplies this method's name as the event name recorded in the
                ' log.
                Gravar_Log_Exportacao(False, Ds_Nome_Arquivo_Log, frm_Integracao_Mivorio_Tributario.TreeView, ex.Message,
                          System.Reflection.MethodBase.GetCurrentMethod().Name,
                          "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & str_diferencaArquivo, False)
            Else
                Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & "Retorno WebService: " & msg, "frm_Integracao_WS_Mivorio_Tributario")
            End If

        End Try

    End Sub

#End Region

#Region "Lançamentos Contábeis LD"
    ''' <summary>
    ''' Exports the ledger entries of one transfer, chosen by Codigo_Lancamento, as
    ''' LANCAMENTO_CONTABIL elements and sends them to Lancamentos_Contabeis. On success, it stores
    ''' the returned key and a status on the transfer row in SQL Server.
    ''' </summary>
    Public Sub LctoCtb_Lancamentos_Diarios_Transferencias(Codigo_Lancamento As Integer,
                                                          X_Exportacao_Unica As Boolean,
                                                          X_Integracao_WebService As Boolean)

        Dim XmlTextWriter As XmlTextWriter = New XmlTextWriter(My.Application.Info.DirectoryPath & "\WsMivorio\lctoctb.xml", System.Text.Encoding.UTF8)
        Dim msg As String = ""

        Procedures.Libera_Memoria()

        t_inicioArquivo = Now

        Try

            Dim XmlDoc As New XmlDocument

            Dim xmlSessao As String = ""
            Dim xmlRetorno As String = ""
            Dim xmlPath As String = ""
            Dim xmlFileName As String = ""
            Dim consulta As String = ""

            Dim Chave_Origem_Lctoctb As String
            ' Counter written as the ITEM attribute, so entries are numbered 1, 2, 3 in recordset
            ' order.
            Dim Item As Long = 0

            st_Status.Text = "Aguarde... Gerando Lançamento Contábil."
            Application.DoEvents()

            XmlTextWriter.WriteStartDocument()

            'Escreve o elemento raiz
            XmlTextWriter.WriteStartElement("MIVORIOEMPRESARIAL")
            XmlTextWriter.WriteAttributeString("ID", "INTEGRACAO")
            XmlTextWriter.WriteAttributeString("VERSAO", "1.0")

            'EMITENTE
            XmlTextWriter.WriteStartElement("EMITENTE")
            XmlTextWriter.WriteElementString("CODIGOEMPRESA", CStr(Codigo_Empresa_Mivorio_Tributario))
            XmlTextWriter.WriteEndElement()

            st_Status.Text = "Aguarde... Pesquisando Transferências"
            Application.DoEvents()

            Dim Rst_Lancamentos_LD As New ADODB.Recordset
            With Rst_Lancamentos_LD
                .ActiveConnection = CnBanco
                .CursorLocation = 3

                ' Codigo_Lancamento is an Integer, so the concatenated filter contains only
                ' digits; CD_ORIGEM is fixed at 4 for this export.
                consulta = "SELECT * FROM DBO.SEL_EXPORTAR_WEBSERVICE_CONTABIL_LANCAMENTOS_CTB WHERE (CD_ORIGEM = 4)" &
                                " AND (CD_LANCAMENTO = " & Codigo_Lancamento & ")"
                .Open(consulta, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                consulta = String.Empty

                If .RecordCount > 0 Then
                    .MoveFirst()
                    Do While Not .EOF

                        st_Status.Text = "Aguarde... Gerando Transferências."
                        Application.DoEvents()

                        ' For CD_LANCAMENTO 57 the key is "QEMP_TRF_57". Every row in one call
                        ' shares this key because the query filters on a single CD_LANCAMENTO.
                        Chave_Origem_Lctoctb = "QEMP_TRF_" & .Fields("CD_LANCAMENTO").Value

                        Item = Item + 1
                        XmlTextWriter.WriteStartElement("LANCAMENTO_CONTABIL")
                        XmlTextWriter.WriteAttributeString("ITEM", CStr(Item))

                        XmlTextWriter.WriteStartElement("LANCAMENTO")
                        XmlTextWriter.WriteElementString("CODIGOEMPRESA", CStr(Codigo_Empresa_Mivorio_Tributario))
                        XmlTextWriter.WriteElementString("CODIGOESTAB", CStr(.Fields("CD_FILIAL_MIVORIO").Value))
                        XmlTextWriter.WriteElementString("CHAVEORIGEM", Chave_Origem_Lctoctb)
                        ' CStr renders the date in the current culture's format; the same value is
                        ' written again below as DATAHORALCTOCTB.
                        XmlTextWriter.WriteElementString("DATALCTOCTB", CStr(.Fields("DT_LANCAMENTO").Value))
                        ' A missing document number is written as an empty element, so every entry
                        ' has the same set of children.
                        If Not IsDBNull(.Fields("NR_DOCUMENTO").Value) Then
                            XmlTextWriter.WriteElementString("NUMERODCTO", CStr(.Fields("NR_DOCUMENTO").Value))
                        Else
                            XmlTextWriter.WriteElementString("NUMERODCTO", "")
                        End If
                        ' The debit, credit and history codes use CStr with no DBNull check, so a
                        ' null in any of them throws and ends the export in the Catch block.
                        XmlTextWriter.WriteElementString("CONTACTBDEB", CStr(.Fields("CD_CONTA_DEBITO").Value))
                        XmlTextWriter.WriteElementString("CONTACTBCRED", CStr(.Fields("CD_CONTA_CREDITO").Value))
                        XmlTextWriter.WriteElementString("CODIGOHISTCTB", CStr(.Fields("CD_HISTORICO").Value))
                        ' Mid keeps at most the first 299 characters: a 500-character complement
                        ' is sent as characters 1 to 299, and a shorter one is sent unchanged.
                        XmlTextWriter.WriteElementString("COMPLHIST", If(IsDBNull(.Fields("DS_COMPLEMENTO").Value), "", Mid(.Fields("DS_COMPLEMENTO").Value, 1, 299)))
                        ' Format follows the current culture, so the comma is replaced to force a
                        ' dot: 1234.5 becomes "1234,50" under a comma culture and is sent as
                        ' "1234.50".
                        XmlTextWriter.WriteElementString("VALORLCTOCTB", Replace(Format(CDbl(.Fields("VL_LANCAMENTO").Value), "0.00"), ",", "."))
                        XmlTextWriter.WriteElementString("DATAHORALCTOCTB", CStr(.Fields("DT_LANCAMENTO").Value))
                        XmlTextWriter.WriteEndElement()
                        ' The two end calls close LANCAMENTO and then LANCAMENTO_CONTABIL.
                        XmlTextWriter.WriteEndElement()

                        .MoveNext()

                    Loop


                End If

                .Close()
            End With

            Item = 0
            Rst_Lancamentos_LD = Nothing

            'Escreve o final do elemento
            XmlTextWriter.WriteEndElement()

            ' Closing writes out any buffered content before the file is reopened below.
            XmlTextWriter.Close()

            xmlRetorno = ""

            'ABRE O ARQUIVO PARA ENVIAR AO SERVIDOR
            Dim Xml_Enviar_Lctos_Ctb = System.IO.File.OpenText(My.Application.Info.DirectoryPath & "\WsMivorio\lctoctb.xml")
            xmlRetorno = Xml_Enviar_Lctos_Ctb.ReadToEnd()
            Xml_Enviar_Lctos_Ctb.Close()

            Dim DocumentoXML As New XmlDocument

            DocumentoXML.LoadXml(xmlRetorno)
            Dim ElementoRaiz As XmlNode = DocumentoXML.DocumentElement

            Dim Validacao As New jalneMex.nMivorioTributario.ValidationSoapHeader
            Validacao.DevToken = CodTkWs

            Dim iMivorioTributario As New jalneMex.nMivorioTributario.Integracao_Mivorio_Tributario
            iMivorioTributario.ValidationSoapHeaderValue = Validacao
            iMivorioTributario.Url = Ds_Endereco_WebService

            st_Status.Text = "Aguarde... Web Service."
            Application.DoEvents()

            msg = iMivorioTributario.Lancamentos_Contabeis(ElementoRaiz)

            ' As in the person-account export, a reply starting with "OK" means success, and
            ' characters 20 to 39 hold the key that is shown and saved.
            If Mid(msg, 1, 2) = "OK" Then
                If X_Exportacao_Unica Then
                    MsgBox("Dados do WebService Validados com Sucesso. Chave Lançamento Contábil:" & Mid(msg, 20, 20), Microsoft.VisualBasic.MsgBoxStyle.Information, My.Application.Info.Title)
                End If

                st_Status.Text = "Aguarde... Gravando Chave"
                Dim Cmd_Gravar_Chave As New ADODB.Command
                Cmd_Gravar_Chave.ActiveConnection = CnBanco
                ' Codigo_Lancamento is used as CD_TRANSFERENCIA, so the entry code and the
                ' transfer id are the same value here.
                Cmd_Gravar_Chave.CommandText = "UPDATE DBO.TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS SET CD_CHAVE_MIVORIO_TRIBUTARIO = ?" &
                                ", CD_STATUS_INTEGRACAO_MIVORIO = 2 WHERE CD_TRANSFERENCIA = " & Codigo_Lancamento
                ' The key is passed as a parameter capped at 20 characters, which matches the
                ' length taken by Mid(msg, 20, 20).
                Cmd_Gravar_Chave.Parameters.Append(Cmd_Gravar_Chave.CreateParameter("CD_CHAVE_MIVORIO_TRIBUTARIO", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 20, Mid(msg, 20, 20)))
                ' Runs only on success, so a failed reply leaves the transfer row's key and status
                ' unchanged.
                Cmd_Gravar_Chave.Execute()


            Else
                Trata_Erros("Falha no WebService de Lançamentos Contabeis LD - Transferências!" & vbNewLine & msg, "frm_Integracao_WS_Mivorio_Tributario")
            End If

            st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch ex As Exception
            Try
                XmlTextWriter.Close()
                XmlTextWriter = Nothing
            Catch
            End Try
            ' Uses the same error routing and elapsed-time text as the person-account export.
            If Not X_Integracao_WebService Then
                t_fimArquivo = Now
                t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
                Dim str_diferencaArquivo As String
                str_diferencaArquivo = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"
                Gravar_Log_Exportacao(False, Ds_Nome_Arquivo_Log, frm_Integracao_Mivorio_Tributario.TreeView, ex.Message,
                          System.Reflection.MethodBase.GetCurrentMethod().Name,
                          "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & str_diferencaArquivo, False)
            Else
                Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & "Retorno WebService: " & msg, "frm_Integracao_WS_Mivorio_Tributario")
            End If

        End Try

    End Sub

#End Region

End Class

' Links one client or supplier entity to an accounting account in the tax system, through one of
' two paths. Pessoa_Conta_Ctb reads the entity row and picks its document number, then loads the
' account plan with CarregarPlanoContas. On the web-service path it writes a PESSOA element to
' pessoacontactb.xml and posts that file. On the direct path it registers the person, the account
' link and, through CadastrarPlanoEspeficicoContaContabil, a PLANOESPEC row in Firebird, then
' writes the linked account back to SQL Server. Both methods share the start-time field
' t_inicioArquivo, which feeds elapsed time into failure logs, and both update the status label
' Variaveis.st_Status.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Web.Services.Protocols
Imports System.Xml
Imports Microsoft.Win32
Imports Microsoft.VisualBasic
Imports Mivorio.Empresarial.Negocios.CodigosDeBarras
Imports nMivorio.TabOrder
Imports jalneMex.Versao

Partial Public Class Mivorio_Tributario

    ''' <summary>
    ''' Inserts one PLANOESPEC row for a tax-system company and tax account, filled from the plan
    ''' built for the business account. It does nothing when ExistePlanoEspecificoCadastrado already
    ''' finds that company and account pair, so repeated calls are harmless. Pessoa_Conta_Ctb calls
    ''' it after CadastrarVinculoContaContabilTributario.
    ''' </summary>
    Public Sub CadastrarPlanoEspeficicoContaContabil(CodigoEmpresaMivorio As Integer, CodigoContaEmpresarial As Long, CodigoContaTributario As Long, TipoEntidade As nMivorio.IntegracaoContabil.Contabilidade.TipoDeEntidade)

        Try
            Variaveis.st_Status.Text = "Aguarde... Criando Plano Específico da Conta Contábil."
            ' DoEvents lets the status label repaint before the blocking database work.
            Application.DoEvents()
            Libera_Memoria()
            ' t_inicioArquivo is a shared field that the catch blocks use for elapsed time.
            ' Pessoa_Conta_Ctb also sets it and then calls this method, so a later failure there
            ' measures time from this reset.
            t_inicioArquivo = Now()

            If Not ExistePlanoEspecificoCadastrado(CodigoEmpresaMivorio, CodigoContaTributario) Then

                ' The plan is seeded from the business account code, but CONTACTB below receives
                ' the tax account code. The row therefore carries the business account's data
                ' under the tax-system key.
                Dim PlanoEspecifico As nMivorio.IntegracaoContabil.Contabilidade.PlanoEspecCtaCtb = Me.InicializarPlanoEspecifico(CodigoEmpresaMivorio, CodigoContaEmpresarial,
                                                                                                                                  TipoEntidade)

                ' Each of the 38 columns has a matching @ parameter in VALUES and a matching
                ' AdicionarParametro call below. Keep the three lists aligned when adding or
                ' removing a column.
                Dim sb As New StringBuilder()
                sb.Append("INSERT INTO PLANOESPEC (")
                sb.Append("           CODIGOEMPRESA, CONTACTB, TIPOCONTA, CLASSIFCONTA, DESCRCONTA, TIPOCONTACALC, EMITIRBALANCO, NATURSALDO, CTRLSALDO, CONTAIMOB, ")
                sb.Append("           NATURIMOB, TIPOENCARGO, TAXAENCARGO, LIMITEENCARGO, CODIGODRE, CONTADRE, CODIGODRA, CONTADRA, CODIGODOAR, CODIGODVA, ")
                sb.Append("           CONTADVA, CODIGODFCD, CONTADFCD, CONTADOAR, CONTADFCI, CODIGODLPA, CONTADLPA, CODIGODFCI, APELIDOCONTA, DATAHORACADAST, ")
                sb.Append("           CODIGOUSUARIO, TIPOCONTROLECONTABIL, AJUSTEVALORPRESENTE, TAXAPADRAOAJUSTE, AJUSTEPATRIMONIAL, IMPAIRMENT, COTACAO, TIPOCOTACAO ")
                sb.Append("       ) ")
                sb.Append("VALUES ( ")
                sb.Append("           @CODIGOEMPRESA, @CONTACTB, @TIPOCONTA, @CLASSIFCONTA, @DESCRCONTA, @TIPOCONTACALC, @EMITIRBALANCO, @NATURSALDO, @CTRLSALDO, @CONTAIMOB, ")
                sb.Append("           @NATURIMOB, @TIPOENCARGO, @TAXAENCARGO, @LIMITEENCARGO, @CODIGODRE, @CONTADRE, @CODIGODRA, @CONTADRA, @CODIGODOAR, @CODIGODVA, ")
                sb.Append("           @CONTADVA, @CODIGODFCD, @CONTADFCD, @CONTADOAR, @CONTADFCI, @CODIGODLPA, @CONTADLPA, @CODIGODFCI, @APELIDOCONTA, @DATAHORACADAST, ")
                sb.Append("           @CODIGOUSUARIO, @TIPOCONTROLECONTABIL, @AJUSTEVALORPRESENTE, @TAXAPADRAOAJUSTE, @AJUSTEPATRIMONIAL, @IMPAIRMENT, @COTACAO, @TIPOCOTACAO ")
                sb.Append("       ) ")

                Dim comando As Common.DbCommand = ConexaoBancoDadosFireBird.CriarComando(sb.ToString)

                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOEMPRESA", PlanoEspecifico.CodigoEmpresa, Nothing)
                ' CONTACTB comes from the CodigoContaTributario argument, not from
                ' PlanoEspecifico.
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CONTACTB", CodigoContaTributario, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@TIPOCONTA", PlanoEspecifico.TipoConta, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CLASSIFCONTA", PlanoEspecifico.ClassifConta, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@DESCRCONTA", PlanoEspecifico.DescrConta, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@TIPOCONTACALC", PlanoEspecifico.TipoContaCalc, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@EMITIRBALANCO", PlanoEspecifico.EmitirBalanco, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@NATURSALDO", PlanoEspecifico.NaturSaldo, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CTRLSALDO", PlanoEspecifico.CtrlSaldo, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CONTAIMOB", PlanoEspecifico.ContaImob, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@NATURIMOB", PlanoEspecifico.NaturImob, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@TIPOENCARGO", PlanoEspecifico.TipoEncargo, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@TAXAENCARGO", PlanoEspecifico.TaxaEncargo, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@LIMITEENCARGO", PlanoEspecifico.LimiteEncargo, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGODRE", PlanoEspecifico.CodigoDRE, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CONTADRE", PlanoEspecifico.ContaDRE, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGODRA", PlanoEspecifico.CodigoDRA, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CONTADRA", PlanoEspecifico.ContaDRA, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGODOAR", PlanoEspecifico.CodigoDOAR, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGODVA", PlanoEspecifico.CodigoDVA, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CONTADVA", PlanoEspecifico.ContaDVA, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGODFCD", PlanoEspecifico.CodigoDFCD, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CONTADFCD", PlanoEspecifico.ContaDFCD, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CONTADOAR", PlanoEspecifico.ContaDOAR, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CONTADFCI", PlanoEspecifico.ContaDFCI, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGODLPA", PlanoEspecifico.CodigoDLPA, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CONTADLPA", PlanoEspecifico.ContaDLPA, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGODFCI", PlanoEspecifico.CodigoDFCI, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@APELIDOCONTA", PlanoEspecifico.ApelidoConta, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@DATAHORACADAST", PlanoEspecifico.DatahoraCadast, Nothing)
                ' CODIGOUSUARIO is fixed at 0, and COTACAO and TIPOCOTACAO (below) are fixed at 1,
                ' whatever the plan holds.
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOUSUARIO", 0, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@TIPOCONTROLECONTABIL", PlanoEspecifico.TipoControleContabil, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@AJUSTEVALORPRESENTE", PlanoEspecifico.AjusteValorPresente, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@TAXAPADRAOAJUSTE", PlanoEspecifico.TaxaPadraoAjuste, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@AJUSTEPATRIMONIAL", PlanoEspecifico.AjustePatrimonial, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@IMPAIRMENT", PlanoEspecifico.Impairment, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@COTACAO", 1, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@TIPOCOTACAO", 1, Nothing)

                ConexaoBancoDadosFireBird.ExecutarComando(comando)

            End If

            ' "Pronto." is shown both after an insert and when the row already existed.
            Variaveis.st_Status.Text = "Pronto."
            Application.DoEvents()


        Catch ex As FirebirdSql.Data.FirebirdClient.FbException

            ' Firebird errors are logged with elapsed time and then rethrown as a plain Exception.
            ' The rethrown exception keeps the message and the original's inner exception, but not
            ' the FbException itself. Because it is raised inside a Catch, the general Catch below
            ' does not handle it, and it goes straight to the caller.
            t_fimArquivo = DateTime.Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            ' Both totals describe the same span rather than minutes plus seconds. For example, 90
            ' seconds gives "1.500000 minutos e 90.000000 segundos".
            Dim StrTempoDecorrido As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"

            Gravar_Log_Exportacao(True, Ds_Nome_Arquivo_Log, frm_Integracao_Mivorio_Tributario.TreeView, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name, String.Format("Inicio: {0}  Fim: {1} Tempo Decorido: {2}", t_inicioArquivo.ToString(), t_fimArquivo.ToString(), StrTempoDecorrido), False)

            Throw New Exception(ex.Message, ex.InnerException)

        Catch ex As Exception

            ' Frame 0 of the exception's trace is the throwing frame. Its line number is 0 when no
            ' debug symbols are available.
            Dim st_Trace As New StackTrace(ex, True)

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name & vbNewLine & "Linha: " & st_Trace.GetFrame(0).GetFileLineNumber().ToString(), GetType(Mivorio_Tributario).Name)
            ' A bare Throw rethrows the original exception with its stack intact, after
            ' Trata_Erros has reported it.
            Throw

        End Try
    End Sub

    ''' <summary>
    ''' Codigo_Entidade selects the entity, and X_Cliente switches between the client and supplier
    ''' filters and XML fields. X_Integracao_WebService picks the web-service or direct Firebird
    ''' path. X_Exportacao_Unica only controls the success message box. codigoEmpresa is used only
    ''' in the SQL Server UPDATE filters.
    ''' </summary>
    Public Sub Pessoa_Conta_Ctb(Codigo_Entidade As Integer, X_Cliente As Boolean, X_Exportacao_Unica As Boolean, X_Integracao_WebService As Boolean, codigoEmpresa As Integer)

        Dim String_WebService As String = ""
        ' The writer is created before the Try, so the XML file is opened on both paths. If it
        ' cannot be created, the exception escapes this method's handlers.
        Dim Gerador As New XmlTextWriter(My.Application.Info.DirectoryPath & "\WsMivorio\" & "pessoacontactb.xml", System.Text.Encoding.UTF8)

        Libera_Memoria()

        t_inicioArquivo = Now()

        ' The recordset is declared outside the Try so the Finally can close it.
        Dim Rst_Fornecedor As New ADODB.Recordset

        Try

            Dim StSQL As String = ""
            Dim Rst_Empresa As New ADODB.Recordset
            Dim Docc_Schema As New XmlDocument
            Dim X_CPF_CNPJ As String

            Gerador.WriteStartDocument()

            ' The root element is always written, so on the web-service path an entity that yields
            ' no PESSOA still produces a valid, empty document.
            Gerador.WriteStartElement("MIVORIOEMPRESARIAL")
            Gerador.WriteAttributeString("ID", "INTEGRACAO")
            Gerador.WriteAttributeString("VERSAO", "1.0")

            Variaveis.st_Status.Text = "Aguarde... Pesquisando Dados das Entidades."
            Application.DoEvents()

            Rst_Fornecedor.ActiveConnection = Variaveis.CnBanco
            Rst_Fornecedor.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            ' The filter is chosen by X_Cliente, so an entity that is only a supplier returns no
            ' row when X_Cliente is True.
            StSQL = String.Format("SELECT NR_CPFCNPJ, NR_SEQUENCIAL, DS_UF, CD_PAIS_BACEN, X_PRODUTOR_RURAL, NR_REGISTRO_INTERNACIONAL, CD_ENTIDADE FROM DBO.SEL_ENTIDADES WHERE {0} And CD_ENTIDADE = {1}", _
                                  IIf(X_Cliente, "X_Cliente = 1", "X_FORNECEDOR = 1"), _
                                  Codigo_Entidade)

            ' A client-side cursor gives a real RecordCount, which the check further down relies
            ' on.
            Rst_Fornecedor.Open(StSQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

            StSQL = String.Empty

            Dim cnpjcpf As String = ""
            ' Foreign entities use their international registration, or a fixed placeholder when
            ' that is blank. All other entities use NR_CPFCNPJ.
            If Rst_Fornecedor.EOF Then
                ' No row: cnpjcpf stays empty and the RecordCount check below skips the work.
            ElseIf (retornaEstrangeira(CType(Rst_Fornecedor.Fields("CD_ENTIDADE").Value, Integer))) Then
                If (CType(Rst_Fornecedor.Fields("NR_REGISTRO_INTERNACIONAL").Value, String) <> "") Then
                    cnpjcpf = CType(Rst_Fornecedor.Fields("NR_REGISTRO_INTERNACIONAL").Value, String)
                Else
                    cnpjcpf = "000.000.000-00"
                End If


            Else
                cnpjcpf = CType(Rst_Fornecedor.Fields("NR_CPFCNPJ").Value, String)
            End If


            ' With no row, nothing is registered and no PESSOA element is written, but the file is
            ' still closed and, on the web-service path, still sent.
            If Rst_Fornecedor.RecordCount > 0 Then

                If X_Integracao_WebService = False Then
                    ' Only the direct path registers the person here. The web-service path leaves
                    ' that to the service.
                    CadastrarPessoaTributario(Codigo_Entidade, cnpjcpf)
                End If

                Variaveis.st_Status.Text = "Aguarde... Pesquisando Configuração Empresa."
                Application.DoEvents()

                ' The matrix/branch setting is read for Variaveis.Codigo_Empresa, not for the
                ' codigoEmpresa argument.
                Dim x_usa_conta_matriz_filial As Boolean = Funcoes.Busca_Campo_Tabela("", "X_USA_CONTA_CTB_MATRIZ_FILIAL", "TBL_EMPRESAS", "CD_EMPRESA = " & Variaveis.Codigo_Empresa, "")

                Variaveis.st_Status.Text = "Aguarde... Gerando Lançamentos Contábeis"
                Application.DoEvents()

                Dim planoContas As New PlanoContas()

                ' CarregarPlanoContas fills planoContas. When it returns False, no account is
                ' generated for this entity.
                If (CarregarPlanoContas(planoContas, cnpjcpf, X_Cliente, x_usa_conta_matriz_filial)) Then

                    Variaveis.st_Status.Text = $"Aguarde... Gerando Conta Contábil {cnpjcpf}."
                    Application.DoEvents()

                    If X_Integracao_WebService Then
                        ' Exactly one of CONTACLIENTE and CONTAFORNECEDOR carries the account
                        ' code, and the other is written as an empty element.
                        Gerador.WriteStartElement("PESSOA")
                        Gerador.WriteElementString("CODIGOEMPRESA", CStr(Codigo_Empresa_Mivorio_Tributario))
                        Gerador.WriteElementString("CNPJCPF", cnpjcpf)
                        If (X_Cliente) Then
                            Gerador.WriteElementString("CONTACLIENTE", CStr(planoContas.CodigoConta))
                            Gerador.WriteElementString("CONTAFORNECEDOR", "")
                        Else
                            Gerador.WriteElementString("CONTAFORNECEDOR", CStr(planoContas.CodigoConta))
                            Gerador.WriteElementString("CONTACLIENTE", "")
                        End If
                        Gerador.WriteEndElement()
                    Else
                        ' The person code returned here must be numeric, because CLng converts it
                        ' in the next call.
                        Dim pessoaFirebird As String = Funcoes_Firebird.Get_Pessoa_Firebird(cnpjcpf, CType(Rst_Fornecedor.Fields("NR_SEQUENCIAL").Value, String), CType(Rst_Fornecedor.Fields("CD_PAIS_BACEN").Value, Long), CType(Rst_Fornecedor.Fields("DS_UF").Value, String), CType(Rst_Fornecedor.Fields("X_PRODUTOR_RURAL").Value, Boolean))
                        Dim TipoEntidade As nMivorio.IntegracaoContabil.Contabilidade.TipoDeEntidade = IIf(X_Cliente, nMivorio.IntegracaoContabil.Contabilidade.TipoDeEntidade.Cliente, nMivorio.IntegracaoContabil.Contabilidade.TipoDeEntidade.Fornecedor)
                        ' The link is registered before the specific plan is created. The plan is
                        ' stored under the tax company code and planoContas.CodigoConta.
                        Me.CadastrarVinculoContaContabilTributario(planoContas, CLng(pessoaFirebird), X_Cliente)
                        Me.CadastrarPlanoEspeficicoContaContabil(CInt(Codigo_Empresa_Mivorio_Tributario), planoContas.CodigoContaEmpresarial, planoContas.CodigoConta, TipoEntidade)
                        ' When the account has no linked account, the link is written back to SQL
                        ' Server. With no default person group, both rows for the document are
                        ' updated: X_ATRIBUTO 2 gets CodigoContaTributarioFuncionario and
                        ' X_ATRIBUTO 1 gets CodigoContaTributarioCliente. Otherwise only the row
                        ' of the business account gets CodigoConta.
                        If (planoContas.PossuiContaVinculada() = False) Then
                            If Me.GrupoPessoaPadraoCodigo = "" Then
                                ' Replace doubles single quotes so the document value stays inside
                                ' the SQL literal. For example, O'X becomes O''X.
                                Variaveis.CnBanco.Execute($"UPDATE DBO.TBL_CONTABIL_PLANO_CONTAS Set CD_CONTA_VINCULADA = {planoContas.CodigoContaTributarioFuncionario} WHERE X_ATRIBUTO = {2} AND CD_EMPRESA = {codigoEmpresa} AND NR_CPFCNPJ = '{Convert.ToString(Rst_Fornecedor.Fields("NR_CPFCNPJ").Value).Replace("'", "''")}'")
                                Variaveis.CnBanco.Execute($"UPDATE DBO.TBL_CONTABIL_PLANO_CONTAS Set CD_CONTA_VINCULADA = {planoContas.CodigoContaTributarioCliente} WHERE X_ATRIBUTO = {1} AND CD_EMPRESA = {codigoEmpresa} AND NR_CPFCNPJ = '{Convert.ToString(Rst_Fornecedor.Fields("NR_CPFCNPJ").Value).Replace("'", "''")}'")
                            Else
                                Variaveis.CnBanco.Execute($"UPDATE DBO.TBL_CONTABIL_PLANO_CONTAS Set CD_CONTA_VINCULADA = {planoContas.CodigoConta} WHERE CD_CONTA = {planoContas.CodigoContaEmpresarial} AND CD_EMPRESA = {codigoEmpresa}")
                            End If

                        End If
                    End If

                End If

                Application.DoEvents()

            End If

            ' Closing the writer releases the file and flushes it. It must happen before the file
            ' is read back below.
            Gerador.WriteEndElement()
            Gerador.Close()

            If (X_Integracao_WebService = True) Then
                Dim st_XML As String = ""
                Dim myFile = IO.File.OpenText(My.Application.Info.DirectoryPath & "\WsMivorio\" & "pessoacontactb.xml")
                st_XML = myFile.ReadToEnd()
                myFile.Close()
                Dim xmlDoc As XmlDocument = New XmlDocument()
                ' The whole file is read back as text and parsed, so the service receives the
                ' MIVORIOEMPRESARIAL root node.
                xmlDoc.LoadXml(st_XML)
                Dim Xnode As XmlNode = xmlDoc.DocumentElement

                Dim tokenHeader As New nMivorioTributario.ValidationSoapHeader
                ' The token travels in the SOAP header set on the proxy just below.
                tokenHeader.DevToken = Variaveis.CodTkWs

                Dim ws As New nMivorioTributario.Integracao_Mivorio_Tributario
                ws.ValidationSoapHeaderValue = tokenHeader
                ws.Url = Variaveis.Ds_Endereco_WebService

                Variaveis.st_Status.Text = "Aguarde... Web Service."
                Application.DoEvents()

                String_WebService = ws.Pessoa_Conta_Ctb(Xnode)
                ' A response starting with "OK" counts as success. The message then appends
                ' characters 20 to 39 of the response, for example the text after a 19-character
                ' prefix.
                If Mid(String_WebService, 1, 2) = "OK" Then
                    If X_Exportacao_Unica = True Then
                        MsgBox("Dados do WebService Validados com Sucesso." & Mid(String_WebService, 20, 20), MsgBoxStyle.Information, My.Application.Info.Title)
                    End If
                Else
                    ' A failed response is reported through Trata_Erros but not thrown, so
                    ' execution continues to "Pronto.".
                    Trata_Erros("Falha no WebService de Pessoa Conta Ctb.!" & vbNewLine & String_WebService, "frm_Integracao_WS_Mivorio_Tributario")
                End If

            End If

            Variaveis.st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch ex As Exception
            ' The writer is closed again with any error ignored, since it may already be closed or
            ' never opened.
            Try
                Gerador.Close()
                Gerador = Nothing
            Catch ex2 As Exception
            End Try

            ' Web-service failures are reported with the last response text, and direct-path
            ' failures are logged with elapsed time. Neither branch rethrows, so the caller
            ' continues after a failure.
            If X_Integracao_WebService = True Then
                Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name & vbNewLine & "Retorno WebService: " & String_WebService, "frm_Integracao_WS_Mivorio_Tributario")
            Else

                t_fimArquivo = DateTime.Now
                t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
                Dim StrTempoDecorrido As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"

                Gravar_Log_Exportacao(False, Ds_Nome_Arquivo_Log, frm_Integracao_Mivorio_Tributario.TreeView, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name, "Inicio: " & t_inicioArquivo.ToString() & "  Fim: " & t_fimArquivo.ToString() & " Tempo Decorido: " & StrTempoDecorrido, False)

            End If


        Finally
            ' The recordset is closed only if it was opened, because closing a closed ADODB
            ' recordset raises an error.
            If Rst_Fornecedor.State <> ADODB.ObjectStateEnum.adStateClosed Then
                Rst_Fornecedor.Close()
            End If
        End Try

    End Sub


End Class

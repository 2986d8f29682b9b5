' Creates or refreshes a supplier's account in a company's chart of accounts and provides small
' lookup and number or date formatting helpers. Gera_Conta_CTB_Fornecedor reads the company flag
' and the chart configuration row. It then looks for an existing supplier account by tax number,
' or by entity code for foreign suppliers. If none exists, it takes the next free account code and
' inserts a row; otherwise it may rename the account when IsAtualizarContaContabil allows. All SQL
' runs through the shared CnBanco connection, and progress appears on the main form's status bar.
Imports ADODB
Imports Mivorio.Empresarial.DBO
Imports System.Text
Imports Mivorio.GeradorArquivoTexto

Partial Module Funcoes

    ''' <summary>
    ''' Returns True only when it reaches the end. A missing configuration, an exhausted code range
    ''' or any exception leaves the Boolean default, False, and exceptions are passed to
    ''' Trata_Erros.
    ''' </summary>
    Public Function Gera_Conta_CTB_Fornecedor(Cnpj As String, NomeConta As String, X_Conta_Estrangeira As Boolean, Cd_Entidade As String, Cod_Empresa As Integer, Optional numeroRegistroInternacional As String = "") As Boolean
        Try
            Dim objRsCTB As New Recordset,
                _SQL As String,
                ConfiguracaoCtaFornIni As Long,
                ConfiguracaoCtaFornFim As Long,
                Codigo_Conta_Contabil As Integer,
                cta_ctb As String,
                strSQLRegistro As New Text.StringBuilder,
                consultaPossuiSufixo As Boolean

            ' Quotes are doubled here because these three values are concatenated into SQL
            ' literals later; NomeConta is instead stripped of quotes where it is used.
            Cnpj = Replace(Cnpj, "'", "''")
            Cd_Entidade = Replace(Cd_Entidade, "'", "''")
            numeroRegistroInternacional = Replace(numeroRegistroInternacional, "'", "''")

            ' DoEvents lets the status label repaint before the blocking queries that follow.
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configuração Empresa."
            System.Windows.Forms.Application.DoEvents()

            ' When this company flag is set, existing accounts are matched on the first ten
            ' characters of the tax number instead of the whole value.
            consultaPossuiSufixo = retornarValorConsulta(Of Boolean)($"SELECT X_USA_CONTA_CTB_MATRIZ_FILIAL FROM TBL_EMPRESA WHERE CD_EMPRESA = {Cod_Empresa}", False, False)

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configuração do Plano de Contas."
            System.Windows.Forms.Application.DoEvents()

            With objRsCTB
                .ActiveConnection = CnBanco

                .CursorLocation = CursorLocationEnum.adUseClient

                _SQL = "SELECT * " &
                        "FROM DBO.TBL_CONTABIL_PLANO_CONTAS_CONFIGURACAO " &
                        "WHERE (CD_EMPRESA = " & Cod_Empresa & ")"

                Abrir_RecordSet(objRsCTB, _SQL)

                _SQL = String.Empty

                ' Without a configuration row no classification or code range is known, so the
                ' function shows a message and returns False.
                If .RecordCount = 0 Then
                    MsgBox($"Nenhuma Configuração de Contas Contábeis Encontrada para a Empresa [{Cod_Empresa}] .", vbCritical, My.Application.Info.Title)
                    .Close()
                    Exit Function
                End If

                If Not X_Conta_Estrangeira Then
                    ' The value is wrapped in single quotes here, which is why placeholder {9} in
                    ' the INSERT statements has no quotes of its own.
                    cta_ctb = $"'{ .Fields("DS_CLASSIFICACAO_FORNECEDOR").Value}'"
                Else
                    cta_ctb = $"'{ .Fields("DS_CLASSIFICACAO_FORNECEDOR_EXTERIOR").Value}'"
                End If

                ' If the initial code is not numeric, both range bounds stay 0 and the code is
                ' later taken from the company's highest account plus one.
                If IsNumeric(.Fields("CD_CONTA_CTB_FORNECEDOR_INICIAL").Value) Then
                    ConfiguracaoCtaFornIni = .Fields("CD_CONTA_CTB_FORNECEDOR_INICIAL").Value
                    ConfiguracaoCtaFornFim = .Fields("CD_CONTA_CTB_FORNECEDOR_FINAL").Value
                End If

                .Close()
            End With

            objRsCTB = Nothing
            Dim objRsFornCta As New Recordset
            With objRsFornCta
                frm_Principal.st_Status.Text = "Aguarde... Verificando se o Fornecedor já possui conta no plano de contas da empresa logada."
                System.Windows.Forms.Application.DoEvents()

                .ActiveConnection = CnBanco

                .CursorLocation = CursorLocationEnum.adUseClient

                ' Domestic suppliers are looked up by tax number and foreign ones by entity code;
                ' every lookup is limited to this company and to X_ATRIBUTO = 2.
                If Not X_Conta_Estrangeira Then
                    If consultaPossuiSufixo Then
                        ' The leading part of NR_CPFCNPJ is compared with Mid(Cnpj, 1, 10), so any
                        ' record sharing that ten-character prefix counts as an existing account.
                        _SQL = "SELECT CD_CONTA, DS_CONTA " &
                               "FROM DBO.TBL_CONTABIL_PLANO_CONTAS " &
                               "WHERE (SUBSTRING(NR_CPFCNPJ, 0, 11) = '" & Mid(Cnpj, 1, 10) & "') AND (X_ATRIBUTO = 2) AND (CD_EMPRESA = " & Cod_Empresa & ")"

                    Else
                        _SQL = "SELECT CD_CONTA, DS_CONTA " &
                               "FROM DBO.TBL_CONTABIL_PLANO_CONTAS " &
                               "WHERE (NR_CPFCNPJ = '" & Cnpj & "') AND (X_ATRIBUTO = 2) AND (CD_EMPRESA = " & Cod_Empresa & ")"

                    End If
                Else
                    _SQL = "SELECT CD_CONTA, DS_CONTA " &
                           "FROM DBO.TBL_CONTABIL_PLANO_CONTAS " &
                           "WHERE (CD_ENTIDADE = '" & Cd_Entidade & "') AND (X_ATRIBUTO = 2) AND (CD_EMPRESA = " & Cod_Empresa & ")"

                End If

                Abrir_RecordSet(objRsFornCta, _SQL)

                _SQL = String.Empty

                If .RecordCount = 0 Then
                    'Não possui conta no plano de contas.
                    Dim objRsFornCtaPlan As New Recordset
                    With objRsFornCtaPlan
                        .ActiveConnection = CnBanco

                        .CursorLocation = CursorLocationEnum.adUseClient

                        ' With a configured range, the new code is the highest code already used
                        ' inside that range plus one. Example: range 21000 to 21999 with highest
                        ' 21005 gives 21006. No account in the range gives 21000. Highest equal to
                        ' 21999 stops with a message.
                        If ConfiguracaoCtaFornIni > 0 Then
                            _SQL = "SELECT CD_EMPRESA, CD_CONTA, DS_CONTA " &
                                   "FROM DBO.TBL_CONTABIL_PLANO_CONTAS " &
                                   "WHERE (CD_CONTA = " &
                                   "(SELECT MAX(CD_CONTA) AS CD_CONTA " &
                                   "FROM DBO.TBL_CONTABIL_PLANO_CONTAS AS TBL_CONTABIL_PLANO_CONTAS_1 " &
                                   "WHERE (CD_EMPRESA = " & Cod_Empresa & " AND CD_CONTA BETWEEN " & ConfiguracaoCtaFornIni & " AND " & ConfiguracaoCtaFornFim & ") " &
                                   "GROUP BY CD_EMPRESA))"

                            Abrir_RecordSet(objRsFornCtaPlan, _SQL)

                            _SQL = String.Empty

                            If .RecordCount = 0 Then
                                Codigo_Conta_Contabil = ConfiguracaoCtaFornIni
                            Else
                                If .Fields("CD_CONTA").Value = ConfiguracaoCtaFornFim Then
                                    MsgBox($"Não Foi Possível Gerar a Conta Contábil do Fornecedor!{vbCrLf}O Limite da Configuração Inicial/Final excedeu o Limite.", vbExclamation, My.Application.Info.Title)

                                    .Close()
                                    ' The outer recordset is closed as well because Exit Function
                                    ' skips the Close calls further down.
                                    objRsFornCta.Close()
                                    Exit Function
                                Else
                                    Codigo_Conta_Contabil = .Fields("CD_CONTA").Value + 1
                                End If
                            End If
                        Else
                            ' With no configured range, the code continues after the company's
                            ' highest account code in any range.
                            _SQL = "Select CD_EMPRESA, CD_CONTA, DS_CONTA " &
                                   "FROM DBO.TBL_CONTABIL_PLANO_CONTAS " &
                                   "WHERE (CD_CONTA = " &
                                   "(Select MAX(CD_CONTA) As CD_CONTA " &
                                   "FROM DBO.TBL_CONTABIL_PLANO_CONTAS As TBL_CONTABIL_PLANO_CONTAS_1 " &
                                   "WHERE (CD_EMPRESA = " & Cod_Empresa & ") " &
                                   "GROUP BY CD_EMPRESA))"

                            Abrir_RecordSet(objRsFornCtaPlan, _SQL)

                            _SQL = String.Empty

                            Codigo_Conta_Contabil = .Fields("CD_CONTA").Value + 1
                        End If

                        Dim _Split As String = ""
                        ' Builds DS_ABREVIACAO from the initials of the accent-free name after
                        ' removing - . : , & and quotes, capped at ten letters. Example:
                        ' "Comercial São José Ltda." gives "CSJL". Repeated spaces give empty
                        ' words, which add nothing.
                        Dim ArraySplit = Split(Replace(Replace(Replace(Replace(Replace(Replace(TirarAcento(NomeConta), "-", ""), ".", ""), ":", ""), ",", ""), "&", ""), "'", ""), " ")
                        For i = 0 To (ArraySplit.Length - 1)
                            _Split &= Mid(ArraySplit(i), 1, 1)
                        Next

                        _Split = Mid(_Split, 1, 10)

                        If Not X_Conta_Estrangeira Then
                            strSQLRegistro.Append("INSERT INTO DBO.TBL_CONTABIL_PLANO_CONTAS(X_ATRIBUTO,    CD_CONTA,   CD_EMPRESA,  NR_NIVEL, NR_NATUREZA,       CD_USUARIO,     CD_USUARIOAT,                        DS_CONTA,        DS_ABREVIACAO, DS_CLASSIFICACAO, Nr_CPFCNPJ) ")
                            ' New rows use X_ATRIBUTO 2, level 5 and nature 'C', and the current
                            ' user is recorded as both creator and updater.
                            strSQLRegistro.Append(String.Format("VALUES                                   (       {0}, {1}, {2},      {3},     '{4}', {5}, {6}, '{7}', '{8}', {9},   '{10}')", 2, Codigo_Conta_Contabil, Cod_Empresa, 5, "C", Variaveis.Codigo_Usuario, Variaveis.Codigo_Usuario, Replace(NomeConta, "'", ""), _Split, cta_ctb, Cnpj))
                        Else
                            strSQLRegistro.Append("INSERT INTO DBO.TBL_CONTABIL_PLANO_CONTAS(X_ATRIBUTO,     CD_CONTA,    CD_EMPRESA, NR_NIVEL, NR_NATUREZA,      CD_USUARIO,      CD_USUARIOAT,                        DS_CONTA,       DS_ABREVIACAO,   DS_CLASSIFICACAO,                      Nr_CPFCNPJ,   CD_ENTIDADE) ")
                            ' For foreign suppliers the international registry number goes into
                            ' Nr_CPFCNPJ, and the entity code is stored too so the earlier lookup
                            ' can find the row.
                            strSQLRegistro.Append(String.Format("VALUES                                   (        {0}, {1}, {2},      {3},     '{4}', {5}, {6}, '{7}', '{8}' , {9}, '{10}', '{11}') ", 2, Codigo_Conta_Contabil, Cod_Empresa, 5, "C", Variaveis.Codigo_Usuario, Variaveis.Codigo_Usuario, Replace(NomeConta, "'", ""), _Split, cta_ctb, numeroRegistroInternacional, Cd_Entidade))
                        End If

                        CnBanco.Execute(strSQLRegistro.ToString())
                        strSQLRegistro.Clear()

                        .Close()
                    End With
                    objRsFornCtaPlan = Nothing

                    ' Resetting the code keeps a value from this call out of any later step.
                    Codigo_Conta_Contabil = 0
                Else

                    If Not X_Conta_Estrangeira Then
                        'Encontrou um Fornecedor com a Mesma Conta.
                        If IsAtualizarContaContabil() Then
                            If consultaPossuiSufixo Then
                                ' The WHERE clause repeats the lookup filter, so every account
                                ' matched by the prefix or the full number gets the new name.
                                strSQLRegistro.Append(String.Format("UPDATE DBO.TBL_CONTABIL_PLANO_CONTAS SET DS_CONTA = '{0}' WHERE (SUBSTRING(NR_CPFCNPJ, 0, 11) = '{1}') AND (X_ATRIBUTO = 2) AND (CD_EMPRESA = {2})", Replace(NomeConta, "'", ""), Mid(Cnpj, 1, 10), Cod_Empresa))
                            Else
                                strSQLRegistro.Append(String.Format("UPDATE DBO.TBL_CONTABIL_PLANO_CONTAS SET DS_CONTA = '{0}' WHERE (NR_CPFCNPJ = '{1}') AND (X_ATRIBUTO = 2) AND (CD_EMPRESA = {2})", Replace(NomeConta, "'", ""), Cnpj, Cod_Empresa))
                            End If

                            CnBanco.Execute(strSQLRegistro.ToString())
                            strSQLRegistro.Clear()
                        End If
                    Else
                        If IsAtualizarContaContabil() Then
                            ' Foreign accounts are renamed by registry number, matching either the
                            ' raw value or the value with ".", "-" and "/" removed.
                            strSQLRegistro.Append(String.Format("UPDATE DBO.TBL_CONTABIL_PLANO_CONTAS SET DS_CONTA = '{0}' WHERE ((NR_CPFCNPJ = '{1}') OR (NR_CPFCNPJ = '{2}')) AND (X_ATRIBUTO = 2) AND (CD_EMPRESA = {3})", Replace(NomeConta, "'", ""), numeroRegistroInternacional, Replace(Replace(Replace(numeroRegistroInternacional, ".", ""), "-", ""), "/", ""), Cod_Empresa))

                            CnBanco.Execute(strSQLRegistro.ToString())
                            strSQLRegistro.Clear()
                        End If
                    End If
                End If

                .Close()
            End With
            objRsFornCta = Nothing

            cta_ctb = String.Empty

            Gera_Conta_CTB_Fornecedor = True

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "")

        End Try
    End Function

    ''' <summary>
    ''' Reads a system-wide flag with False as the fallback argument; it decides whether existing
    ''' supplier accounts are renamed.
    ''' </summary>
    Public Function IsAtualizarContaContabil() As Boolean
        Dim strSQL = "SELECT X_ATUALIZAR_CONTA_CONTABIL_ATUALIZAR_ENTIDADE FROM SEL_CONFIGURACOES_PADRAO_SISTEMA"

        Return retornarValorConsulta(Of Boolean)(strSQL, False, False)
    End Function

    ''' <summary>
    ''' The LEFT JOIN keeps entities that have no classification row, and 0 is passed as the
    ''' fallback argument for those cases.
    ''' </summary>
    Public Function buscarClassificacaoEntidade(cdEntidade As Integer) As Integer
        Dim StrSQL As New StringBuilder,
            retorno As Integer = 0

        StrSQL.Append("SELECT TBL_ENTIDADES_CLASSIFICACAO.NR_TIPO_CLASSFICACAO ")
        StrSQL.Append("FROM TBL_ENTIDADES ")
        StrSQL.Append("LEFT JOIN TBL_ENTIDADES_CLASSIFICACAO ")
        StrSQL.Append("ON TBL_ENTIDADES.CD_CLASSIFICACAO = TBL_ENTIDADES_CLASSIFICACAO.CD_CLASSIFICACAO ")
        StrSQL.Append($"WHERE CD_ENTIDADE = {cdEntidade}")

        retorno = retornarValorConsulta(Of Integer)(StrSQL.ToString, 0, False)

        Return retorno
    End Function
    Public Function FormatarCasasDecimais(valor As Double, casasDecimais As Integer) As String
        ' The parameter is reused to hold the scale factor 10^n, for example 100 for two places.
        casasDecimais = Math.Pow(10, casasDecimais)

        ' Math.Floor truncates toward negative infinity before the result is converted to String.
        ' Example: 2.349 with 2 places gives 2.34, and -2.341 gives -2.35.
        Return Math.Floor(valor * casasDecimais) / casasDecimais
    End Function

    Public Function RoundValue(ByVal Number As Double, ByVal NumDecimals As Integer) As Double
        ' Adding 0.5 before Int rounds halves upward. Example: 1.25 with one place gives Int(13) /
        ' 10 = 1.3, while -1.25 gives Int(-12) / 10 = -1.2.
        Return Int(Number * 10 ^ NumDecimals + 0.5) / 10 ^ NumDecimals
    End Function
    Public Function BuscarObservacaoNatureza(codigoLancamento As Integer) As String
        Dim repositorio = RepositorioBaseEmpresarial.ObterInstancia
        ' Each distinct CME code used by the items of this entry contributes one standard message.
        Dim listaCodigosCme As List(Of Integer) = repositorio.BuscarTodosPorQuery(Of Integer)($"SELECT DISTINCT(CD_CME) FROM TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = {codigoLancamento}")

        Dim complement As New StringBuilder
        For Each codigoCme As Integer In listaCodigosCme
            Dim descricaoMensagemCme As String = retornarValorConsulta(Of String)($"SELECT DS_MENSAGEM FROM TBL_CME_MENSAGEM_PADRAO INNER JOIN TBL_MENSAGENS ON TBL_MENSAGENS.CD_MENSAGEM = TBL_CME_MENSAGEM_PADRAO.CD_MENSAGEM WHERE CD_CME = {codigoCme}", "", False)

            ' Each message is followed by a space, so a non-empty result ends with a trailing
            ' space; with no codes the result is an empty string.
            complement.Append($"{descricaoMensagemCme} ")
        Next

        Return complement.ToString
    End Function
    Public Function FormartarDataUniversalHora(data As String) As String
        ' Expects a fixed dd?MM?yyyy layout, reading the day at position 0, the month at 3 and the
        ' year at 6; shorter input throws from Substring.
        Dim dia As String = data.Substring(0, 2),
            mes As String = data.Substring(3, 2),
            ano As Integer = data.Substring(6, 4),
            rdate As New DateTime(ano, mes, dia)

        ' The "s" format gives yyyy-MM-ddTHH:mm:ss, and because only the date was parsed the time
        ' is always 00:00:00.
        Return rdate.ToString("s")
    End Function
End Module

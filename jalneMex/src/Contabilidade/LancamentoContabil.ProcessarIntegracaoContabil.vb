' Moves accounting entries and person records into the accounting side of the system.
' ProcessarIntegracaoContabil walks a list of pending entries and sends each one to
' Mivorio_Tributario.LctoCtb_Integracao. Through IntegrarCctoctbq100 it runs the Q100 step for
' linked receivable, payable or daily entries, then writes all collected key updates in one batch
' through CnBanco; failed entries go to a separate file. The two BuscarCodigoVinculado lookups
' decide whether the Q100 step applies. ProcessarIntegracaoPessoaContabil runs a similar
' progress-reporting loop over filtered TBL_ENTIDADES rows, and the three shared Lancamentos
' functions split LancamentoContabil lists by which account codes are set.
Imports System.Data.SqlClient
Imports Utilitarios = Mivorio.Empresarial.IntegracaoTributario
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.IntegracaoTributario.ContextoIntegracao
Imports Mivorio.Empresarial.IntegracaoTributario
Imports System.Text
Imports nMivorio.IntegracaoContabil.Contabilidade
Imports nMivorio.IntegracaoContabil.Contabilidade.Interface
Imports System.IO
Imports System.Reflection
Imports Mivorio.Empresarial.DBO
Imports System.Windows.Forms

Namespace Contabilidade
    Partial Public Class LancamentoContabil
        Inherits LancamentoCtbQE


        ''' <summary>
        ''' Returns True only when the list was empty or no entry was added to naoIntegrados. If
        ''' anything outside the per-entry Try throws, the outer Catch logs it and the function ends
        ''' without a Return, so it yields False. The repository fields set here are later read by
        ''' IntegrarCctoctbq100, so they must be assigned before the loop starts.
        ''' </summary>
        Private Function ProcessarIntegracaoContabil(ByVal Integracao As List(Of Global.nMivorio.IntegracaoContabil.IntegracaoCtb), ByVal DesdobrarCentroCusto As Boolean) As Boolean

            Dim DsCabec As String = String.Empty
            Dim DsLancamento As String = String.Empty
            Dim DsLocalArquivoLog As String = String.Empty
            Dim InsertComandos As String = String.Empty
            Dim integrados As Integer = 0
            Dim contador As Integer = 1

            Dim NMivorioTributario As New Mivorio_Tributario
            Dim InsertBuilder As New StringBuilder()
            Dim SqlStringBuilder As New StringBuilder()
            Dim naoIntegrados As New List(Of String)

            ' The first entry supplies the company, branch, origin description and log name for
            ' the whole batch; the same variable is then reused as the For Each loop variable.
            Dim lctoItem As Global.nMivorio.IntegracaoContabil.IntegracaoCtb = Integracao.FirstOrDefault()

            Try

                ' An empty list is reported and counted as success before any connection is
                ' opened.
                If Integracao.Count = 0 Then
                    DsCabec = "Nenhum Registro Localizado para Integração!"
                    Call Gravar_Mensagem_TreeView(frm_Integracao_Mivorio_Tributario.TreeView, DsCabec, False, "", "", "", True)
                    Return True
                End If

                _utilitariosBusca = New UtilitariosBusca(lctoItem.DadosDoLancamento.Cd_Empresa, lctoItem.DadosDoLancamento.Cd_Filial)

                _repositorioEmpresarial = New RepositorioBase()

                ' The Firebird/PostgreSQL connection is chosen by the number typed in the form's
                ' txtConexao box; CInt throws on non-numeric text, which lands in the outer Catch.
                Dim dbClienteFirebird As GerenciadorFirebirdPostgreSql = _utilitariosBusca.BuscarConexaoBancoFireBird(CInt(frm_Integracao_Mivorio_Tributario.txtConexao.Text))

                _repositorioFirebird = New RepositorioBase(dbClienteFirebird.RetornarStringConexao(), dbClienteFirebird.ObterTipoBanco())

                ' TimeString holds colons, which Windows file names do not allow, so they become
                ' underscores: abbreviation CR at 14:05:09 gives CR_Exp_14_05_09.txt. The same
                ' name is reused for the failure file below.
                Ds_Nome_Arquivo_Log = Replace(Integracao.FirstOrDefault().OrigemDoLancamento.Abreviacao & "_Exp_" & TimeString & ".txt", ":", "_")

                DsCabec = "Integração Contábil - " & Integracao.FirstOrDefault().OrigemDoLancamento.Descricao

                Call Gravar_Mensagem_TreeView(frm_Integracao_Mivorio_Tributario.TreeView, DsCabec, True, "", "", "", True)

                frm_Chamou = Formulario

                ' Start time kept for the duration written by the outer Catch.
                t_inicioArquivo = Now()

                'Agrega o Log de Exportacao
                Call Gravar_Log_Exportacao(False, Ds_Nome_Arquivo_Log, frm_Integracao_Mivorio_Tributario.TreeView, "", "", "", True)

                ' Loading_Inicia is matched by Loading_Fim both on the normal path and in the
                ' Catch.
                Call Loading_Inicia()

                If Integracao.Count > 0 Then
                    Nr_Registros = Integracao.Count

                    contador = 1
                    frm_Integracao_Mivorio_Tributario.ProgressBar.Visible = True
                    frm_Integracao_Mivorio_Tributario.ProgressBar.Value = 0
                    ' Maximum equals the entry count and the bar advances once per entry, success
                    ' or not, so it ends exactly full.
                    frm_Integracao_Mivorio_Tributario.ProgressBar.Maximum = Integracao.Count
                    Application.DoEvents()

                    For Each lctoItem In Integracao

                        ' Each entry gets its own accounting key and server timestamp before
                        ' integration, so these are set even on entries that later fail.
                        lctoItem.ChaveLctoCtb = ObterChaveDoLancamento(lctoItem.CodigoEmpresa)

                        lctoItem.DataHoraLctoCtb = Busca_DataHora_Servidor(4)

                        ' Format Standard gives two decimals with grouping: entry 3 of 8 shows
                        ' 37.50 (37,50 under a comma-decimal locale).
                        frm_Integracao_Mivorio_Tributario.Text = "Gerando: - " & Format(contador / Nr_Registros * 100, "Standard") & "% Concluído"
                        frm_Integracao_Mivorio_Tributario.txt_Processados.Text = "Registro: " & contador & " de " & Nr_Registros & " Lcto: " & lctoItem.ChaveOrigem
                        Application.DoEvents()

                        Dim numeroDcto As String

                        ' A DBNull document number becomes the literal text null, which then takes
                        ' part in the Contains test below.
                        If Not IsDBNull(lctoItem.NumeroDcto) Then
                            numeroDcto = lctoItem.NumeroDcto.ToString()
                        Else
                            numeroDcto = "null"
                        End If

                        'Com o Plugin Compensar obrigatorio a exportacao definida contemplando as informacoes abaixo" 
                        If lctoItem.ComplHist.ToString().Contains(numeroDcto) AndAlso Not IsDBNull(lctoItem.Especie) AndAlso lctoItem.Especie IsNot Nothing _
                           AndAlso VerificarSeparador(lctoItem.CodigoHistCtb) Then
                            ' The species is inserted right after the first occurrence of the
                            ' document number: ComplHist "NF 123 Cliente", number 123 and species
                            ' NFE give IndexOf 3 plus length 3 = 6, so the text becomes "NF
                            ' 123|NFE Cliente". Later occurrences are left untouched.
                            Dim pIndexFind As Integer = lctoItem.ComplHist.ToString().IndexOf(numeroDcto) + lctoItem.NumeroDcto.ToString().Count()
                            lctoItem.ComplHist = lctoItem.ComplHist.ToString().Insert(pIndexFind, "|" & lctoItem.Especie)
                        End If

                        ' Exceptions from one entry are caught here so the loop continues with the
                        ' next; the message goes into naoIntegrados together with
                        ' ObterOrigemErro's description of the entry.
                        Try

                            ' The Q100 lines, the key update and the counter only run when
                            ' LctoCtb_Integracao returns True. An entry that returns False is
                            ' not counted and is written to naoIntegrados.
                            If NMivorioTributario.LctoCtb_Integracao(lctoItem, DesdobrarCentroCusto) Then
                                IntegrarCctoctbq100(lctoItem)
                                ' Key updates are only collected here, one statement per line;
                                ' they reach the database together after the loop, so an entry
                                ' already integrated and sent through the Q100 step has no key
                                ' update stored until that batch runs.
                                InsertBuilder.AppendLine(AtualizarChaveDaIntegracao(lctoItem))
                                integrados = integrados + 1
                            Else
                                naoIntegrados.Add(ObterOrigemErro("Lançamento não integrado.", lctoItem))
                            End If

                        Catch ex As Exception
                            naoIntegrados.Add(ObterOrigemErro(ex.Message, lctoItem))
                        End Try

                        frm_Integracao_Mivorio_Tributario.ProgressBar.Value = frm_Integracao_Mivorio_Tributario.ProgressBar.Value + 1
                        contador = contador + 1
                        Application.DoEvents()

                    Next

                    ' The joined failure messages double as the test below: an empty string means
                    ' every entry succeeded.
                    SqlStringBuilder.Append(String.Join(vbNewLine, naoIntegrados))

                    Application.DoEvents()
                    st_Status.Text = "Aguarde... Atualizando Lançamentos Integrados."
                    Application.DoEvents()

                    ' The batch runs once, and only when at least one entry was integrated; if it
                    ' throws, the outer Catch handles it and the function yields False although
                    ' the entries were already processed.
                    If Not String.IsNullOrEmpty(InsertBuilder.ToString()) Then
                        CnBanco.Execute(InsertBuilder.ToString())
                    End If

                    st_Status.Text = "Atualização dos Dados Integrados Concluída. Pronto."
                    Application.DoEvents()

                    ' naoIntegrados holds entries that threw or returned False, so this success
                    ' branch runs only when every entry was integrated.
                    If String.IsNullOrEmpty(SqlStringBuilder.ToString()) Then

                        DsCabec = "Integração " & Integracao.FirstOrDefault().OrigemDoLancamento.Descricao & " - Gerada com Sucesso!"
                        Call Gravar_Mensagem_TreeView(frm_Integracao_Mivorio_Tributario.TreeView, DsCabec, False, "", "", "", True)

                    Else

                        ' Failures go to a subfolder of the application directory, created on
                        ' first use.
                        Dim Caminho As String = My.Application.Info.DirectoryPath & "\Log_Exportacao\Lancamento_Nao_Importados\"
                        If Not Directory.Exists(Caminho) Then
                            Directory.CreateDirectory(Caminho)
                        End If

                        Caminho = Caminho + "Nao_Integrados_" + Ds_Nome_Arquivo_Log

                        ' StreamWriter with a path overwrites an existing file of the same name,
                        ' so two runs of the same origin within the same second share one failure
                        ' file.
                        Using escritorArquivo As New StreamWriter(Caminho)
                            escritorArquivo.Write(SqlStringBuilder.ToString())
                        End Using

                        ' The counts come from integrados and Nr_Registros, e.g. 7 of 10 when
                        ' three entries threw or were rejected. The reason line below is fixed
                        ' text, and the actual per-entry messages are in the file at Caminho.
                        DsCabec = "ATENÇÃO! Foram integrados apenas " & integrados & " de " & Nr_Registros & " registros selecionados na Integração: " & Integracao.FirstOrDefault().OrigemDoLancamento.Descricao & ". Integração Realizada Parcialmente!"
                        DsLancamento = "Motivo: Existem Contas não Cadastradas no Contábil! Os lançamentos que utilizam essas contas não foram importados."
                        DsLocalArquivoLog = "Local do Arquivo de Log: " & My.Application.Info.DirectoryPath & "\Log_Exportacao\" & Ds_Nome_Arquivo_Log
                        InsertComandos = "Contas Não Cadastradas: " & Caminho
                        Call Gravar_Mensagem_TreeView(frm_Integracao_Mivorio_Tributario.TreeView, DsCabec, False, DsLancamento, DsLocalArquivoLog, InsertComandos, True)

                    End If

                Else

                    DsCabec = "Nenhum Registro Localizado para Integração!"
                    Call Gravar_Mensagem_TreeView(frm_Integracao_Mivorio_Tributario.TreeView, DsCabec, False, "", "", "", True)

                End If

                Call Loading_Fim()

                ' True only when naoIntegrados stayed empty.
                Return naoIntegrados.Count = 0

            Catch ex As Exception
                ' Duration shows the same interval twice, as total minutes and as total seconds,
                ' e.g. 0.500000 minutes and 30.000000 seconds.
                Call Loading_Fim()
                t_fimArquivo = Now()
                t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
                Dim Duracao As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"
                Call Gravar_Log_Exportacao(True, Ds_Nome_Arquivo_Log, frm_Integracao_Mivorio_Tributario.TreeView, ex.Message, MethodBase.GetCurrentMethod().Name, "Inicio: " & t_inicioArquivo.ToString() & "  Fim: " & t_fimArquivo.ToString() & " Tempo Decorrido: " & Duracao, False)
            End Try

        End Function

        ''' <summary>
        ''' Integra as linhas CCTOCTBQ100 caso a origem seja Contas a Receber, Contas a Pagar ou Lançamento Diário
        ''' </summary>
        Private Sub IntegrarCctoctbq100(ByVal lcto As Global.nMivorio.IntegracaoContabil.IntegracaoCtb)
            ' Origin 9 or 6 needs a linked receivable payment, 5 a linked payable payment, and 2
            ' or 3 a linked daily checking-account entry. Each lookup runs before its origin test,
            ' so queries are made for every clause until one matches, even for origins that clause
            ' can never accept.
            Dim origem As Integer = lcto.OrigemDoLancamento.Cd_Origem

            If (BuscarCodigoVinculado(lcto.CodigoLancamento, "TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS") > 0 AndAlso (origem = 9 OrElse origem = 6)) _
                OrElse (BuscarCodigoVinculado(lcto.CodigoLancamento, "TBL_FINANCEIRO_TITULOS_APAGAR_BAIXAS") > 0 AndAlso origem = 5) _
                OrElse (BuscarCodigoVinculadoLancamentoDiario(lcto.CodigoLancamento) AndAlso (origem = 2 OrElse origem = 3)) Then

                ' Only origin 9 maps to CONTAS_A_RECEBER; origins 6, 5, 2 and 3 all arrive here
                ' with CONTAS_A_PAGAR.
                Dim tipoOrigem As Utilitarios.TipoIntegracao = If(origem = 9, Utilitarios.TipoIntegracao.CONTAS_A_RECEBER, Utilitarios.TipoIntegracao.CONTAS_A_PAGAR)
                Dim usuario As Integer = CInt(Variaveis.Codigo_Usuario)

                ' Both repositories come from fields set by ProcessarIntegracaoContabil, so any
                ' other caller must assign them first; the user code is converted with CInt from
                ' Variaveis.Codigo_Usuario.
                Dim integracaoCtbQ100 As New IntegracaoLancamentoQ100(_repositorioEmpresarial, _repositorioFirebird, lcto.DadosDoLancamento.Cd_Empresa, lcto.DadosDoLancamento.Cd_Filial, usuario, "Manual", tipoOrigem)

                integracaoCtbQ100.IntegrarQ100(lcto)
            End If

        End Sub

        ''' <summary>
        ''' Returns True when the daily entry's checking account has a CD_VINCULADO that is set and
        ''' converts to True under late binding, so a stored 0 gives False, as does a Nothing query
        ''' result. The query goes through RepositorioBaseEmpresarial.ObterInstancia, not the
        ''' _repositorioEmpresarial field.
        ''' </summary>
        Private Function BuscarCodigoVinculadoLancamentoDiario(ByVal codigoLancamento As Int64) As Boolean
            Dim sql As New StringBuilder()
            sql.AppendLine("SELECT TBL_FINANCEIRO_CONTA_CORRENTE.CD_VINCULADO")
            sql.AppendLine("FROM TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS")
            sql.AppendLine("INNER JOIN TBL_FINANCEIRO_CONTA_CORRENTE ON TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS.CD_CONTA_CORRENTE = TBL_FINANCEIRO_CONTA_CORRENTE.CD_CONTA_CORRENTE")
            ' The code is an Int64 formatted straight into the text, so this value contributes
            ' only digits and a possible sign.
            sql.AppendLine(String.Format("WHERE CD_LANCAMENTO = {0}", codigoLancamento))

            Dim obj As Object = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(sql.ToString())

            If obj IsNot Nothing AndAlso obj.CD_VINCULADO IsNot Nothing AndAlso obj.CD_VINCULADO Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Returns the checking account's CD_VINCULADO for the matching payment, or 0 when the
        ''' query result or the column is Nothing; IntegrarCctoctbq100 treats any value above 0 as
        ''' linked.
        ''' </summary>
        Private Function BuscarCodigoVinculado(ByVal codigoLancamento As Int32, ByVal tabelaOrigem As String) As Int32
            Dim sql As New StringBuilder()
            sql.AppendLine("SELECT TBL_FINANCEIRO_CONTA_CORRENTE.CD_VINCULADO")
            ' The table name goes into the FROM and JOIN text as given. Any name other than the
            ' receivable table takes the payable branch, whose join names
            ' TBL_FINANCEIRO_TITULOS_APAGAR_BAIXAS directly, so only the two payment table names
            ' fit.
            sql.AppendLine(String.Format("FROM {0}", tabelaOrigem))
            sql.AppendLine(String.Format("INNER JOIN TBL_FINANCEIRO_CONTA_CORRENTE ON {0}.CD_CONTA_CORRENTE = TBL_FINANCEIRO_CONTA_CORRENTE.CD_CONTA_CORRENTE", tabelaOrigem))

            If tabelaOrigem = "TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS" Then
                sql.AppendLine("INNER JOIN TBL_FINANCEIRO_TITULOS_ARECEBER ON TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS.CD_LANCAMENTO = TBL_FINANCEIRO_TITULOS_ARECEBER.CD_LANCAMENTO")
                ' A receivable payment matches either by its own CD_LANCAMENTO or by
                ' CD_NOTA_FATURAMENTO.
                sql.AppendLine(String.Format("WHERE TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS.CD_LANCAMENTO = {0}", codigoLancamento))
                sql.AppendLine(String.Format(" OR CD_NOTA_FATURAMENTO = {0}", codigoLancamento))
            Else
                sql.AppendLine("INNER JOIN TBL_FINANCEIRO_TITULOS_APAGAR ON TBL_FINANCEIRO_TITULOS_APAGAR_BAIXAS.CD_LANCAMENTO = TBL_FINANCEIRO_TITULOS_APAGAR.CD_LANCAMENTO")
                ' A payable payment matches by CD_ENTRADA_COMPRA, CD_NOTA_EMITIDA or the title's
                ' CD_LANCAMENTO, so one number can match through any of the three columns.
                sql.AppendLine(String.Format("WHERE CD_ENTRADA_COMPRA = {0}", codigoLancamento))
                sql.AppendLine(String.Format("  OR CD_NOTA_EMITIDA = {0}", codigoLancamento))
                sql.AppendLine(String.Format("  OR TBL_FINANCEIRO_TITULOS_APAGAR.CD_LANCAMENTO = {0}", codigoLancamento))
            End If

            Dim obj As Object = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(sql.ToString())

            If obj IsNot Nothing AndAlso obj.CD_VINCULADO IsNot Nothing Then
                ' CInt throws on a value that cannot convert, and nothing here catches it.
                Return CInt(obj.CD_VINCULADO)
            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Walks the TBL_ENTIDADES rows chosen by Filtro and passes each CD_ENTIDADE to one of two
        ''' Mivorio_Tributario person-account routines; progress counters and timing live on the
        ''' form, not on this class. An error ends the loop, is only logged, and the sub returns
        ''' normally.
        ''' </summary>
        Private Shared Sub ProcessarIntegracaoPessoaContabil(ByVal Classe As String, ByVal Ds_Nome_Arquivo_Log As String, ByVal Filtro As String, ByVal X_Cliente As Boolean, ByVal codigoEmpresa As Integer)

            Dim DsCabec As String = String.Empty
            Dim rs_Registro As New ADODB.Recordset
            Dim tem_Registro As String = String.Empty
            Dim v_Grupo_Descricao_Padrao As String = String.Empty

            Try

                DsCabec = "Integração Contábil - Pessoa Contábil - " & Classe

                Call Gravar_Mensagem_TreeView(frm_Integracao_Mivorio_Tributario.TreeView, DsCabec, True, "", "", "", True)

                frm_Integracao_Mivorio_Tributario.t_inicioArquivo = Now()

                'Agrega o Log de Exportacao
                Call Gravar_Log_Exportacao(False, Ds_Nome_Arquivo_Log, frm_Integracao_Mivorio_Tributario.TreeView, "", "", "", True)

                Call Loading_Inicia()

                With rs_Registro
                    .ActiveConnection = CnBanco
                    ' A client-side cursor makes RecordCount report the real row count, which the
                    ' empty check and the progress bar depend on.
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    ' Filtro is appended as raw SQL after WHERE, so it must be a complete
                    ' condition; an empty filter leaves WHERE with nothing after it and Open
                    ' fails.
                    tem_Registro = _
                        "SELECT CD_ENTIDADE " & _
                        "FROM DBO.TBL_ENTIDADES WHERE " & Filtro & " ORDER BY CD_ENTIDADE"

                    .Open(tem_Registro, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                    tem_Registro = String.Empty

                    If .RecordCount > 0 Then

                        frm_Integracao_Mivorio_Tributario.Nr_Registro = .RecordCount
                        frm_Integracao_Mivorio_Tributario.Nr_Registro_Atual = 1
                        frm_Integracao_Mivorio_Tributario.ProgressBar.Visible = True
                        frm_Integracao_Mivorio_Tributario.ProgressBar.Value = 0
                        frm_Integracao_Mivorio_Tributario.ProgressBar.Maximum = .RecordCount

                        Application.DoEvents()

                        Dim NMivorioTributario As New Mivorio_Tributario

                        ' Percorre todos os Registros e faz a Inclusão.
                        .MoveFirst()

                        ' MoveNext at the end of each pass is what eventually reaches EOF and ends
                        ' the loop.
                        Do While Not .EOF

                            frm_Integracao_Mivorio_Tributario.Text = "Gerando: - " & Format(frm_Integracao_Mivorio_Tributario.Nr_Registro_Atual / frm_Integracao_Mivorio_Tributario.Nr_Registro * 100, "Standard") & "% Concluído"
                            frm_Integracao_Mivorio_Tributario.txt_Processados.Text = "Registro: " & frm_Integracao_Mivorio_Tributario.Nr_Registro_Atual & " de " & frm_Integracao_Mivorio_Tributario.Nr_Registro & " " & Classe & ": " & .Fields("CD_ENTIDADE").Value
                            Application.DoEvents()

                            'Busca do Código do Grupo de Pessoa Contábil Padrão
                            If v_Grupo_Descricao_Padrao = "" Then

                                ' The default-group check runs once, since after the first record
                                ' the string is no longer empty. It uses
                                ' Codigo_Empresa_Mivorio_Tributario, while the per-entity call
                                ' below uses the codigoEmpresa argument; CBool needs the returned
                                ' text to convert to a Boolean or the Catch is reached.
                                v_Grupo_Descricao_Padrao = NMivorioTributario.IsGrupoPessoaPadrao(Codigo_Empresa_Mivorio_Tributario)

                                If CBool(v_Grupo_Descricao_Padrao) Then
                                    NMivorioTributario.SetGrupoPessoaPadrao(Codigo_Empresa_Mivorio_Tributario)
                                End If

                            End If

                            ' The routine is chosen anew for every record; only the first path
                            ' receives X_Cliente and codigoEmpresa.
                            If IntegrarWebServiceCtaCtbDetalhamento() = False Then
                                NMivorioTributario.Pessoa_Conta_Ctb(.Fields("CD_ENTIDADE").Value, X_Cliente, False, False, codigoEmpresa)
                            Else
                                NMivorioTributario.Pessoa_Conta_Ctb_Tabela_Entidade(.Fields("CD_ENTIDADE").Value, True, False)
                            End If


                            frm_Integracao_Mivorio_Tributario.ProgressBar.Value = frm_Integracao_Mivorio_Tributario.ProgressBar.Value + 1
                            frm_Integracao_Mivorio_Tributario.Nr_Registro_Atual = frm_Integracao_Mivorio_Tributario.Nr_Registro_Atual + 1

                            Application.DoEvents()

                            .MoveNext()

                        Loop

                    End If

                    .Close()

                End With

                rs_Registro = Nothing

                Call Loading_Fim()

            Catch ex As Exception
                ' Only the time span and the message are logged here; the caller gets no signal
                ' that the loop stopped early.
                frm_Integracao_Mivorio_Tributario.t_fimArquivo = Now()
                frm_Integracao_Mivorio_Tributario.t_diferencaArquivo = frm_Integracao_Mivorio_Tributario.t_fimArquivo.Subtract(frm_Integracao_Mivorio_Tributario.t_inicioArquivo)
                Dim Duracao As String = frm_Integracao_Mivorio_Tributario.t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & frm_Integracao_Mivorio_Tributario.t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"
                Call Gravar_Log_Exportacao(True, Ds_Nome_Arquivo_Log, frm_Integracao_Mivorio_Tributario.TreeView, ex.Message, MethodBase.GetCurrentMethod().Name, "Inicio: " & frm_Integracao_Mivorio_Tributario.t_inicioArquivo.ToString() & "  Fim: " & frm_Integracao_Mivorio_Tributario.t_fimArquivo.ToString() & " Tempo Decorrido: " & Duracao, False)
            End Try

        End Sub

        ''' <summary>
        ''' Keeps only entries with both credit and debit accounts set. A new DobradoCtbQE is
        ''' created after each add, so the next call to CarregarLancamento gets an instance not
        ''' already in the list.
        ''' </summary>
        Public Shared Function LancamentosDobrados(ByVal Lancamentos As List(Of LancamentoContabil)) As List(Of ILancamentoCtbQE)
            Dim lstLanctoCtb As New List(Of ILancamentoCtbQE)
            Dim dobrado As New DobradoCtbQE
            Try
                For Each linhaArquivo As LancamentoContabil In Lancamentos
                    If Not IsNothing(linhaArquivo.Cd_Conta_Credito) AndAlso Not IsNothing(linhaArquivo.Cd_Conta_Debito) Then
                        lstLanctoCtb.Add(CarregarLancamento(dobrado, linhaArquivo))
                        dobrado = New DobradoCtbQE
                    End If
                Next
            Catch ex As Exception
                ' The line number comes from the top frame of the exception's stack trace; entries
                ' added before the error are still returned.
                Dim st As New StackTrace(True)
                st = New StackTrace(ex, True)
                Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name & vbNewLine & "Linha: " & st.GetFrame(0).GetFileLineNumber().ToString(), GetType(LancamentoContabil).Name)
            End Try
            Return lstLanctoCtb
        End Function

        ''' <summary>
        ''' Keeps entries with a credit account and no debit account. Together with the other two
        ''' functions, each entry with at least one account lands in exactly one of the three lists,
        ''' and entries with neither appear in none.
        ''' </summary>
        Public Shared Function LancamentosDeCreditos(ByVal Lancamentos As List(Of LancamentoContabil)) As List(Of ILancamentoCtbQE)
            Dim lstLanctoCtb As New List(Of ILancamentoCtbQE)
            Dim credito As New CreditoCtbQE
            Try
                For Each linhaArquivo As LancamentoContabil In Lancamentos
                    If Not IsNothing(linhaArquivo.Cd_Conta_Credito) AndAlso IsNothing(linhaArquivo.Cd_Conta_Debito) Then
                        lstLanctoCtb.Add(CarregarLancamento(credito, linhaArquivo))
                        credito = New CreditoCtbQE
                    End If
                Next
            Catch ex As Exception
                Dim st As New StackTrace(True)
                st = New StackTrace(ex, True)
                Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name & vbNewLine & "Linha: " & st.GetFrame(0).GetFileLineNumber().ToString(), GetType(LancamentoContabil).Name)
            End Try
            Return lstLanctoCtb
        End Function

        ''' <summary>
        ''' Keeps entries with a debit account and no credit account; errors are reported as in the
        ''' other two functions and the partial list is returned.
        ''' </summary>
        Public Shared Function LancamentosDeDebitos(ByVal Lancamentos As List(Of LancamentoContabil), Optional ByVal GerarArquivo As Boolean = False) As List(Of ILancamentoCtbQE)
            Dim lstLanctoCtb As New List(Of ILancamentoCtbQE)
            Dim debito As New DebitoCtbQE
            Try
                For Each linhaArquivo As LancamentoContabil In Lancamentos
                    If IsNothing(linhaArquivo.Cd_Conta_Credito) AndAlso Not IsNothing(linhaArquivo.Cd_Conta_Debito) Then
                        lstLanctoCtb.Add(CarregarLancamento(debito, linhaArquivo))
                        debito = New DebitoCtbQE
                    End If
                Next
            Catch ex As Exception
                Dim st As New StackTrace(True)
                st = New StackTrace(ex, True)
                Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name & vbNewLine & "Linha: " & st.GetFrame(0).GetFileLineNumber().ToString(), GetType(LancamentoContabil).Name)
            End Try
            Return lstLanctoCtb
        End Function


    End Class
End Namespace

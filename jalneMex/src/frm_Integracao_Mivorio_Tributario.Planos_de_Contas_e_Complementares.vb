' Imports a chart of accounts from the Mivorio tax system into DBO.TBL_CONTABIL_PLANO_CONTAS and
' starts the complementary E111/E113 integrations from the same form. IntegrarPlanoDeContasCTB
' loads the tax-side plans and the plans already registered for the company, keeps only codes not
' yet present, and hands them one at a time to GravarPlanosDeContas. That method either links an
' existing row that has the same CPF/CNPJ and attribute, or inserts a new row through an ADODB
' recordset. The outcome of each account goes into two string lists, integrated and not
' integrated, which are written as text logs under Log_Exportacao and summarised in the TreeView.
' The form-level fields t_inicioArquivo, t_fimArquivo and Ds_Nome_Arquivo_Log are set at the start
' of a run and read again at its end.
Imports ADODB
Imports System.IO
Imports Mivorio.Empresarial.Utilitarios
Imports nMivorio.IntegracaoContabil.Contabilidade.Interface
Imports jalneMex.Contabilidade
Imports Mivorio.Empresarial.IntegracaoTributario
Imports Mivorio.Empresarial.Entities.Contabil
Imports nMivorio.Utils

Partial Public Class frm_Integracao_Mivorio_Tributario
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when any checked item in ckd_Origem_Lcto_Contabil shows exactly "Desdobramento
    ''' de Custos", compared by case-sensitive String.Equals. If an exception occurs, it is reported
    ''' through Trata_Erros and the value reached so far is returned.
    ''' </summary>
    Private Function RealizarDesdobramentoDoCentroDeCustos() As Boolean

        Dim realizarDesdobramento As Boolean = False

        Try

            ' The loop does not stop at the first match, but further matches cannot change the
            ' result.
            For Each item As Integer In ckd_Origem_Lcto_Contabil.CheckedIndices

                If "Desdobramento de Custos".Equals(ckd_Origem_Lcto_Contabil.GetItemText(ckd_Origem_Lcto_Contabil.Items(item))) Then
                    realizarDesdobramento = True
                End If

            Next

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Local do Erro: " & GetType(frm_Integracao_Mivorio_Tributario).Name & vbNewLine & _
                                                          "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")

        End Try

        Return realizarDesdobramento

    End Function

    ''' <summary>
    ''' Builds the suffix appended to log lines. It is empty when the value is DBNull or its text is
    ''' empty, for example "123" gives ", Nr Cpf/Cnpj: 123".
    ''' </summary>
    Private Function DadosComplementares(Nr_CpfCnpj As Object) As String

        Dim ls_infcomplementares As String = String.Empty

        If Not IsDBNull(Nr_CpfCnpj) AndAlso Not String.IsNullOrEmpty(Nr_CpfCnpj.ToString()) Then
            ls_infcomplementares = String.Format(", Nr Cpf/Cnpj: {0}", Nr_CpfCnpj.ToString())
        End If

        Return ls_infcomplementares

    End Function

    ''' <summary>
    ''' Processes each plan independently. A plan with a non-blank CPF/CNPJ is first matched against
    ''' existing company rows with the same CPF/CNPJ and X_ATRIBUTO. Any match, linked or already
    ''' linked, suppresses the insert and adds the plan to neither list. Otherwise a new row is
    ''' inserted and logged in Integrados. Per-item failures go to NaoIntegrados and the loop
    ''' continues with the next plan.
    ''' </summary>
    Private Sub GravarPlanosDeContas(ListaDePlanos As List(Of IPlanoDeContasQE), ByRef Integrados As List(Of String), ByRef NaoIntegrados As List(Of String))

        ' One recordset is reused for every insert; it is opened and closed per item and must be
        ' closed before the next use.
        Dim rs As New Recordset

        Dim ls_sql As String

        Try

            For Each item As IPlanoDeContasQE In ListaDePlanos

                ' Counts existing rows matching this plan's CPF/CNPJ and attribute; only zero
                ' leads to an insert.
                Dim li_AtualizacaoTipo As Long = 0
                Dim rsPlanoDeConta As Recordset = Nothing

                Try

                    If Not IsDBNull(item.Nr_CpfCnpj) AndAlso Trim(item.Nr_CpfCnpj) <> "" Then

                        rsPlanoDeConta = New Recordset

                        rsPlanoDeConta.ActiveConnection = CnBanco
                        rsPlanoDeConta.CursorLocation = CursorLocationEnum.adUseClient

                        ' Updates the status bar, and DoEvents lets the form repaint before the
                        ' query blocks.
                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configurações Markup."

                        System.Windows.Forms.Application.DoEvents()

                        With rsPlanoDeConta
                            If .State <> 0 Then .Close()

                            ' Quotes are doubled so the CPF/CNPJ stays one SQL string literal;
                            ' Codigo_Empresa is concatenated unquoted as a number.
                            ls_sql = "SELECT * FROM DBO.TBL_CONTABIL_PLANO_CONTAS " & _
                                     "WHERE (CD_EMPRESA = " & Codigo_Empresa & ") " & _
                                     " AND (NR_CPFCNPJ = '" & Replace(item.Nr_CpfCnpj & "", "'", "''") & "')"

                            Funcoes.Abrir_RecordSet(rsPlanoDeConta, ls_sql)

                            ls_sql = String.Empty

                            If .RecordCount > 0 Then

                                While .EOF = False

                                    ' The DBNull test must come first, because AndAlso then skips
                                    ' comparing a null field with the plan's attribute.
                                    If Not IsDBNull(.Fields("X_ATRIBUTO").Value) AndAlso .Fields("X_ATRIBUTO").Value = item.X_Atributo Then

                                        ' Only an empty link is filled in, and an existing link is
                                        ' left unchanged. The row still counts as a match, so no
                                        ' duplicate insert follows.
                                        If (IsDBNull(.Fields("CD_CONTA_VINCULADA").Value)) Then

                                            ' The UPDATE targets every row with this company,
                                            ' CPF/CNPJ and attribute, not just the current record,
                                            ' so duplicate rows all receive the same linked
                                            ' account.
                                            CnBanco.Execute("UPDATE DBO.TBL_CONTABIL_PLANO_CONTAS SET CD_CONTA_VINCULADA = " & item.Cd_Conta & " " &
                                                                        "WHERE (CD_EMPRESA = " & Codigo_Empresa & ")" &
                                                                                " AND (NR_CPFCNPJ = '" & Replace(item.Nr_CpfCnpj & "", "'", "''") & "')" &
                                                                                " AND (X_ATRIBUTO = '" & Replace(item.X_Atributo & "", "'", "''") & "')")

                                        End If

                                        li_AtualizacaoTipo += 1

                                    End If

                                    .MoveNext()

                                End While

                            End If

                            rsPlanoDeConta.Close()
                            rsPlanoDeConta = Nothing
                        End With

                    End If

                    ' Also reached when the plan has no CPF/CNPJ, because the lookup above is
                    ' skipped and the counter stays zero.
                    If li_AtualizacaoTipo = 0 Then

                        With rs

                            If .State = ObjectStateEnum.adStateOpen Then .Close()

                            .ActiveConnection = CnBanco

                            .CursorLocation = CursorLocationEnum.adUseClient

                            ' Filters on CD_CONTA = 0 only to obtain an updatable recordset
                            ' carrying the table's columns for AddNew.
                            ls_sql = "SELECT * FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE (CD_CONTA = 0)"

                            ' A dynamic cursor with pessimistic locking lets AddNew and Update
                            ' write straight to the table.
                            .Open(ls_sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                        End With

                        ls_sql = String.Empty

                        rs.AddNew()

                        rs("CD_USUARIO").Value = item.Cd_Usuario
                        rs("CD_USUARIOAT").Value = item.Cd_Usuarioat
                        rs("CD_CONTA").Value = item.Cd_Conta
                        ' The lookup above filters by Codigo_Empresa, while the inserted row takes
                        ' the company from the plan itself.
                        rs("CD_EMPRESA").Value = item.Cd_Empresa
                        rs("DS_CONTA").Value = item.Ds_Conta
                        rs("DS_CLASSIFICACAO").Value = item.Ds_Classificacao
                        rs("DS_ABREVIACAO").Value = item.Ds_Abreviacao
                        rs("NR_CPFCNPJ").Value = item.Nr_CpfCnpj
                        rs("NR_NIVEL").Value = item.Nr_Nivel
                        ' The nature is stored as its string form.
                        rs("NR_NATUREZA").Value = item.Nr_Natureza.ToString()
                        rs("X_TIPO").Value = item.X_Tipo
                        rs("X_ATIVO").Value = item.X_Ativo
                        rs("X_ATRIBUTO").Value = item.X_Atributo
                        rs("DT_CADASTRO").Value = item.Dt_Cadastro
                        rs("DT_ATUALIZACAO").Value = item.Dt_Atualizacao

                        ' A duplicate key raises here and is classified in the Catch below.
                        rs.Update()

                        ' The plan is logged as integrated only after Update has succeeded.
                        Integrados.Add(String.Format("Código da Conta: {0}, Descrição: {1}, Abreviatura: {2}, Tipo da Conta: {3}{4}",
                            item.Cd_Conta, item.Ds_Conta, item.Ds_Abreviacao, item.TipoDeConta.GetEnumDescription(),
                            DadosComplementares(item.Nr_CpfCnpj)))

                        rs.Close()

                    End If

                Catch Ex As Exception
                    If rsPlanoDeConta IsNot Nothing AndAlso rsPlanoDeConta.State <> 0 Then rsPlanoDeConta.Close()
                    ' A primary-key violation is recorded as not integrated. Any other failure is
                    ' also recorded as not integrated, together with its error message.
                    If rs.State = ObjectStateEnum.adStateOpen Then
                        ' CancelUpdate discards the pending AddNew so the shared recordset can
                        ' close cleanly and be reopened for the next plan.
                        rs.CancelUpdate()
                        rs.Close()
                    End If
                    ' A primary-key violation is recognised by the constraint name appearing in
                    ' the message text.
                    If Ex.Message.Contains("PK_TBL_CONTABIL_PLANO_CONTAS") Then

                        NaoIntegrados.Add(String.Format("Código da Conta: {0}, Descrição: {1}, Abreviatura: {2}, Tipo da Conta: {3}{4}",
                            item.Cd_Conta, item.Ds_Conta, item.Ds_Abreviacao, item.TipoDeConta.GetEnumDescription(),
                            DadosComplementares(item.Nr_CpfCnpj)))

                    Else

                        NaoIntegrados.Add(String.Format("Código da Conta: {0}, Descrição: {1}, Abreviatura: {2}, Tipo da Conta: {3}{4}, Erro: {5}",
                            item.Cd_Conta, item.Ds_Conta, item.Ds_Abreviacao, item.TipoDeConta.GetEnumDescription(),
                            DadosComplementares(item.Nr_CpfCnpj), Ex.Message))

                    End If

                End Try

            Next

        Catch ex As Exception

            ' Reached only by failures outside the per-item Try; any remaining plans in the list
            ' are then skipped.
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)

        Finally

            rs = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' TotalMinutes and TotalSeconds each express the whole interval rather than minutes plus
    ''' leftover seconds, for example 90 s gives "1.500000 minutos e 90.000000 segundos".
    ''' </summary>
    Private Function ObterTempoTotalProcesso(Inicio As DateTime, Fim As DateTime) As String

        Dim diferenca As TimeSpan = Fim.Subtract(Inicio)

        Return "Inicio: " & Inicio.ToString() & "  Fim: " & Fim.ToString() & " Tempo Decorrido: " & diferenca.TotalMinutes.ToString("0.000000") & " minutos e " & diferenca.TotalSeconds.ToString("0.000000") & " segundos"

    End Function

    ''' <summary>
    ''' Writes the "nothing to integrate" pair of lines; the times arrive as already formatted
    ''' strings.
    ''' </summary>
    Private Sub NaoImportados(HoraInicial As String, HoraFinal As String, Tempo_Decorrido As String)

        Gravar_Mensagem_TreeView(Me.TreeView, "Nenhum Registro Localizado para Integração!", False, "", "", "", False)
        Gravar_Mensagem_TreeView(Me.TreeView, "Inicio: " & HoraInicial & "  Fim: " & HoraFinal & " Tempo Decorrido: " & Tempo_Decorrido, False, "", "", "", False)

    End Sub

    ''' <summary>
    ''' Main flow: confirm, load both sides, filter already existing codes, insert one by one with
    ''' progress feedback, then write the logs and the TreeView summary. Any unexpected error ends
    ''' the run through the outer Catch, which logs it.
    ''' </summary>
    Private Sub IntegrarPlanoDeContasCTB()

        Dim tituloIntegracao As String = "Integração Contábil - Importação do Plano de Contas - Mivorio Tributário"

        ' Replaced by the number of accounts to integrate once that number is known.
        Dim contasRemanecentes As Integer = 1

        Dim conta As Integer = 0

        Dim contagem As Integer = 0

        Dim ls_msg As String = String.Empty
        Dim ls_Detalhe As String = String.Empty
        Dim ls_comando As String = String.Empty
        Dim ls_contasNaoIntegradas As String = String.Empty

        Dim integrados As New List(Of String)

        Dim naoIntegrados As New List(Of String)

        ' Both paths point to the same folder; different file names are appended later.
        Dim pathLogsSucesso As String = My.Application.Info.DirectoryPath & "\Log_Exportacao\"

        Dim pathLogsError As String = My.Application.Info.DirectoryPath & "\Log_Exportacao\"

        Dim tick As String = String.Empty

        ' Holds exactly one plan per GravarPlanosDeContas call and is recreated after each call,
        ' so no plan is sent twice.
        Dim integradosBackground As New List(Of IPlanoDeContasQE)

        Try

            If MsgBox("Confirma Importação do Plano de Contas?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.No Then
                Exit Sub
            End If

            Me.Text = NomeTela
            Me.txt_Processados.Text = String.Empty

            ' Names the log after the timestamp from Busca_DataHora_Servidor, formatted as
            ' yyyy_MM_dd-HHmmss; later steps reuse this name for both log files.
            Ds_Nome_Arquivo_Log = "Importacao_Plano_De_Contas_" & Busca_DataHora_Servidor(4).ToString("yyyy_MM_dd-HHmmss") & ".txt"

            ls_msg = tituloIntegracao

            Gravar_Mensagem_TreeView(Me.TreeView, ls_msg, True, "", "", "", True)

            t_inicioArquivo = Busca_DataHora_Servidor(4)

            Gravar_Log_Exportacao(False, Ds_Nome_Arquivo_Log, Me.TreeView, "", "", "", True)

            Loading_Inicia()

            Dim Mivorio As New Mivorio_Tributario
            Dim planosDeContasTributarioEntity As List(Of IPlanoDeContasQE)

            ' Group-based companies use the group import; all others use the plain import.
            If Mivorio.IsGrupoPessoaPadrao(Codigo_Empresa_Mivorio_Tributario) Then

                planosDeContasTributarioEntity = Mivorio.Importar_Plano_Contas_Ctb_Grupo()

            Else

                planosDeContasTributarioEntity = Mivorio.Importar_Plano_Contas_Ctb()

            End If

            Variaveis.st_Status.Text = "Aguarde... Obtendo Planos Contas do Mivorio Empresarial."
            Application.DoEvents()

            ' The already registered plans are used only to exclude codes from the import list.
            Dim planosDeContasEmpresarialEntity As List(Of PlanoDeContas) = PlanoDeContas.CarregarTodosPlanos(CInt(Codigo_Empresa), Nothing)

            Variaveis.st_Status.Text = "Aguarde... Integrando Contas."
            Application.DoEvents()

            Dim contasIntegrar As New List(Of IPlanoDeContasQE)()

            If planosDeContasTributarioEntity.Count > 0 Then

                Variaveis.st_Status.Text = "Aguarde... Removendo Planos de Contas existentes da Lista de Integração."
                Application.DoEvents()

                If planosDeContasEmpresarialEntity.Count > 0 Then

                    For Each plano As IPlanoDeContasQE In planosDeContasTributarioEntity

                        ' Matching is by Cd_Conta alone, for example tax codes 10, 20 and 30
                        ' against an existing 20 leave 10 and 30 to integrate.
                        If planosDeContasEmpresarialEntity.Where(Function(n) n.Cd_Conta = plano.Cd_Conta).ToList().Count = 0 Then
                            contasIntegrar.Add(plano)
                        End If

                    Next

                Else

                    contasIntegrar.AddRange(planosDeContasTributarioEntity.ToList())

                End If

                Variaveis.st_Status.Text = "Aguarde... Integrando Plano de Contas."
                Application.DoEvents()

                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ' Value is raised once per account, so it reaches Maximum exactly when the loop
                ' ends.
                ProgressBar.Maximum = contasIntegrar.Count

                Application.DoEvents()

                contasRemanecentes = contasIntegrar.Count

                For Each item As IPlanoDeContasQE In contasIntegrar

                    contagem += 1

                    ProgressBar.Value += 1
                    Application.DoEvents()

                    Try

                        integradosBackground.Add(item)

                        ' Percentage of accounts processed, for example 3 of 12 gives 25.00; the
                        ' divisor is non-zero because the loop only runs when items exist.
                        Me.Text = "Gerando: " & Format(contagem / contasRemanecentes * 100, "Standard") & "% Concluído"

                        Me.txt_Processados.Text = _
                            "Registro: " & contagem & " de " & contasRemanecentes & " - Importando a " & _
                            String.Format("Conta: {0} - Descrição: {1}", item.Cd_Conta, item.Ds_Conta)

                        Application.DoEvents()

                        ' GravarPlanosDeContas handles its own per-item errors, so the Catch below
                        ' mostly covers failures in the UI updates before it.
                        GravarPlanosDeContas(integradosBackground, integrados, naoIntegrados)

                        integradosBackground = New List(Of IPlanoDeContasQE)

                    Catch ExcPlanoDeConta As Exception

                        naoIntegrados.Add(String.Format("Código da Conta: {0}, Descrição: {1}, Abreviatura: {2}, Tipo da Conta {3}", item.Cd_Conta, item.Ds_Conta, item.Ds_Abreviacao, item.TipoDeConta.GetEnumDescription()))

                    End Try

                Next

                ' The end time comes from the same source as the start time, so the elapsed time
                ' is consistent.
                t_fimArquivo = Busca_DataHora_Servidor(4)
                t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
                tick = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"

                Variaveis.st_Status.Text = "Integração Concluída. Pronto."
                Application.DoEvents()

                ' Counts only inserted rows; accounts linked to existing rows are not included.
                conta = integrados.Count

                If Not Directory.Exists(pathLogsSucesso) Then
                    Directory.CreateDirectory(pathLogsSucesso)
                End If

                If integrados.Count > 0 Then

                    pathLogsSucesso = pathLogsSucesso & Variaveis.Ds_Nome_Arquivo_Log

                    ' Opened in append mode with the system default encoding, so a repeated run
                    ' within the same second adds to the existing file.
                    Using sw As New StreamWriter(pathLogsSucesso, True, System.Text.Encoding.Default)
                        sw.Write(String.Join(vbNewLine, integrados).ToString())
                        sw.Close()
                        sw.Dispose()
                    End Using

                    ' The success message appears when no account selected for import was
                    ' rejected.
                    If naoIntegrados.Count = 0 AndAlso contasRemanecentes > 0 Then
                        ls_msg = tituloIntegracao & " - Gerada com Sucesso!"
                        Gravar_Mensagem_TreeView(Me.TreeView, ls_msg, False, "", "Contas Importadas: " & pathLogsSucesso, "", True)
                        Gravar_Mensagem_TreeView(Me.TreeView, ObterTempoTotalProcesso(t_inicioArquivo, t_fimArquivo), False, "", "", "", True)
                    End If

                End If

                ' Any rejected account makes the run partial, whether or not others were inserted.
                If naoIntegrados.Count > 0 Then

                    pathLogsError = pathLogsError & "Nao_Integrados_" & Variaveis.Ds_Nome_Arquivo_Log

                    ' This constructor overwrites an existing file and writes UTF-8.
                    Using sw As New StreamWriter(pathLogsError)
                        sw.Write(String.Join(vbNewLine, naoIntegrados).ToString())
                        sw.Close()
                        sw.Dispose()
                    End Using

                    ' Example: 8 inserted out of 10 selected gives "apenas 8 de 10".
                    ls_msg = "ATENÇÃO! Foram integrados apenas " & conta & " de " & contasRemanecentes & " registros selecionados na Integração: " & tituloIntegracao & ". Integração realizada parcialmente!"
                    ls_Detalhe = "Motivo: Existem contas cadastradas no Mivorio Tributário que não foram importadas."
                    ' Points to the success log, which has a different name from the
                    ' rejected-accounts file.
                    ls_comando = "Local do arquivo de log: " & My.Application.Info.DirectoryPath & "\Log_Exportacao\" & Variaveis.Ds_Nome_Arquivo_Log
                    ls_contasNaoIntegradas = "Contas não integradas: " & pathLogsError

                    Gravar_Mensagem_TreeView(Me.TreeView, ls_msg, False, ls_Detalhe, ls_comando, ls_contasNaoIntegradas, True)
                    Gravar_Mensagem_TreeView(Me.TreeView, ObterTempoTotalProcesso(t_inicioArquivo, t_fimArquivo), False, "", "", "", True)

                End If

                ' Reached when every account was only linked to an existing row, which is then
                ' reported as no records found.
                If integrados.Count = 0 AndAlso naoIntegrados.Count = 0 Then
                    NaoImportados(t_inicioArquivo.ToString(), t_fimArquivo.ToString(), tick)
                End If

            Else

                ' No accounts came from the tax system, so the run ends with the "nothing found"
                ' message.
                t_fimArquivo = Busca_DataHora_Servidor(4)
                t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
                tick = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"

                NaoImportados(t_inicioArquivo.ToString(), t_fimArquivo.ToString(), tick)

            End If

            Loading_Fim()

            Variaveis.st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch Ex As Exception

            Loading_Fim()

            ' Uses local time, unlike the other steps, which take their time from
            ' Busca_DataHora_Servidor.
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            tick = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"

            Gravar_Log_Exportacao(True, Ds_Nome_Arquivo_Log, Me.TreeView, Ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name, "Inicio: " & t_inicioArquivo.ToString() & "  Fim: " & t_fimArquivo.ToString() & " Tempo Decorrido: " & tick, False)

        End Try

    End Sub

    ''' <summary>
    ''' Each validation of the initial document number overwrites the final number with the same
    ''' value.
    ''' </summary>
    Private Sub txt_NrDocumento_Inicial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_NrDocumento_Inicial.Validating

        Try

            txt_NrDocumento_Final.Text = txt_NrDocumento_Inicial.Text

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)

        End Try

    End Sub
    ''' <summary>
    ''' Asks for confirmation, then flags every invalid field in the ErrorProvider before checking
    ''' them together. The user therefore sees all problems at once, and neither integration starts
    ''' unless all fields pass.
    ''' </summary>
    Private Sub IntegrarComplementaresE111E113()

        Dim ls_msg As String

        ls_msg = "Confirma Integração Complementares E111-E113?"
        If MsgBox(ls_msg, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then
            Exit Sub
        End If

        ' IsDate parses according to the current culture settings.
        If Not IsDate(txt_DtInicial.Text) Then
            Provider_Erro(Variaveis.ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
        End If

        If Not IsDate(txt_DtFinal.Text) Then
            Provider_Erro(Variaveis.ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
        End If

        If Not IsNumeric(txt_Empresa.Text) Then
            Provider_Erro(Variaveis.ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
        End If

        If Not IsNumeric(txt_Filial.Text) Then
            Provider_Erro(Variaveis.ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
        End If

        If Verifica_ErrorProvider(Me, Variaveis.ErrorProvider) Then
            MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Seta_Foco_Erro(Variaveis.ErrorProvider, Me)
            Exit Sub
        End If

        'Chama as subs de integração de complementares E111-E113
        IntegrarComplementaresE111()
        ' Runs only after the E111 integration has returned.
        IntegrarComplementaresE113()

    End Sub

End Class

' Sends accounting entries to the Mivorio tax integration. On load, the form fills in the company,
' branch, period and integration settings, and finds the database connection through Conexoes.ini
' and the company's integration configuration. Each of the two generation routines selects entry
' codes from SQL Server through ADO for the chosen company and date range. It then hands every
' code to one Mivorio_Tributario instance while it updates the title, counter and progress bar.
' Both routines reset and share the form's log file name, start time and record counters, and the
' exit button goes through the same shortcut key that the KeyDown handler uses to close the form.
Imports TalneTix.DBO
Imports System.Text

Partial Public Class frm_Integracao_Mivorio_Tributario
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' e.Shift is Boolean, so comparing it with 0 makes each shortcut work only while Shift is not
    ''' held. Cd_Sair closes the form, and Cd_InfoTab calls Informacao_Tabelas for this form with
    ''' two empty strings. Any exception goes to Trata_Erros with the handler's name appended.
    ''' </summary>
    Private Sub frm_Integracao_Mivorio_Tributario_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False
                Me.Close()
            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = 0 Then
                e.Handled = False
                Informacao_Tabelas(Me, "", "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Every key press on the form is passed to Enter_Tab together with this form. WinForms only
    ''' delivers child controls' key presses to the form when KeyPreview is on.
    ''' </summary>
    Private Sub frm_Integracao_Mivorio_Tributario_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the tax-integration connection and shows it on screen. It first registers the
    ''' connections from Conexoes.ini, then loads one row with the SQL from
    ''' RetornarSqlPesquisaConexao. If it gets Nothing, the label tells the user where to configure
    ''' a connection and the code box is cleared. The result is False after any exception, which has
    ''' already been reported; Load ignores the result.
    ''' </summary>
    Private Function Configura_Conexao(Optional codigoConexao As Integer = 0) As Boolean
        Try
            CarregarCaminhoArquivoConexoes()
            ' The code below treats Nothing as no connection configured, and sets the connection
            ' string, label and code box accordingly.
            ConexaoBancoDadosFireBird = New RepositorioBase().BuscarPorQuery(Of GerenciadorFirebirdPostgreSql)(RetornarSqlPesquisaConexao(codigoConexao))
            Ds_Conexao_FB = If(ConexaoBancoDadosFireBird Is Nothing, String.Empty, ConexaoBancoDadosFireBird.RetornarStringConexao())
            lblConexaoBanco.Text = If(ConexaoBancoDadosFireBird Is Nothing,
                "Não existe conexão configurada, acesse Gerenciador Empresa, Configuração de Exportação Contábil, Conexão Banco, e configure a conexão.",
                ConexaoBancoDadosFireBird.Descricao.ToUpper())
            txtConexao.Text = If(ConexaoBancoDadosFireBird Is Nothing, String.Empty, ConexaoBancoDadosFireBird.Codigo)
            ' The result depends on the connection string, not on the object, so a found
            ' connection whose string comes back empty still yields False.
            Configura_Conexao = (Not String.IsNullOrEmpty(Ds_Conexao_FB))
        Catch ex As Exception
            Trata_Erros($"{ex.Message}{vbCr}Natureza do Evento: {Reflection.MethodInfo.GetCurrentMethod.Name}", Name)
            Configura_Conexao = False
        End Try
    End Function

    ''' <summary>
    ''' Registers the connections listed in Conexoes.ini, beside the program, that are not yet in
    ''' TBL_EMPRESAS_INTEGRACAO_CONEXAO_TRIBUTARIO, so Configura_Conexao can find them.
    ''' </summary>
    Private Sub CarregarCaminhoArquivoConexoes()
        Dim leitura As New LeituraConexoes(My.Application.Info.DirectoryPath & "\Conexoes.ini")
        leitura.LerArquivo()
    End Sub

    ''' <summary>
    ''' Builds the connection lookup. With codigoConexao 0, the connection is found through the
    ''' company's integration configuration: txt_Empresa = "12" gives a join with CD_EMPRESA = 12,
    ''' and a non-numeric company field gives CD_EMPRESA = 0. Any other value selects that
    ''' connection directly, e.g. 5 gives WHERE ... CD_CONEXAO = 5. The column aliases match
    ''' properties such as Codigo and Descricao that Configura_Conexao reads back.
    ''' </summary>
    Private Function RetornarSqlPesquisaConexao(Optional codigoConexao As Integer = 0) As String
        Dim sql As StringBuilder = New StringBuilder()
        sql.AppendLine("SELECT CD_CONEXAO as Codigo, ")
        sql.AppendLine("       DS_CONEXAO as Descricao, ")
        sql.AppendLine("	   DS_SERVIDOR as DescricaoServidor, ")
        sql.AppendLine("	   DS_NOME_BANCO as NomeBanco, ")
        sql.AppendLine("	   NR_PORTA as NumeroPorta, ")
        sql.AppendLine("	   DS_SENHA as Senha, ")
        sql.AppendLine("	   DS_USUARIO as Usuario ")
        sql.AppendLine("FROM TBL_EMPRESAS_INTEGRACAO_CONEXAO_TRIBUTARIO ")
        ' Equals boxes both Integers, so this branch is taken only for codigoConexao = 0. The join
        ' condition continues on the next line with the company filter.
        If Equals(codigoConexao, 0) Then
            sql.AppendLine("INNER JOIN TBL_EMPRESAS_CONFIGURACOES_INTEGRACAO on TBL_EMPRESAS_CONFIGURACOES_INTEGRACAO.CD_CONEXAO_INTEGRACAO = TBL_EMPRESAS_INTEGRACAO_CONEXAO_TRIBUTARIO.CD_CONEXAO AND ")
            sql.AppendLine($"                                                   TBL_EMPRESAS_CONFIGURACOES_INTEGRACAO.CD_EMPRESA = {If(IsNumeric(txt_Empresa.Text), CLng(txt_Empresa.Text), 0)} ")
        Else
            sql.AppendLine($"WHERE TBL_EMPRESAS_INTEGRACAO_CONEXAO_TRIBUTARIO.CD_CONEXAO = {codigoConexao} ")
        End If

        Return sql.ToString()
    End Function

    ''' <summary>
    ''' Prepares the form in a fixed order: tab order across first, images and saved form settings,
    ''' the company and branch codes from the globals and their names, then the connection, the
    ''' period and the integration flags. Configura_Conexao runs after txt_Empresa is filled because
    ''' the connection query reads that field. A failure anywhere skips the remaining steps and is
    ''' reported through Trata_Erros.
    ''' </summary>
    Private Sub frm_Integracao_Mivorio_Tributario_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Dim tcDefault As New nMivorio.TabOrder.TabOrderManager(Me)
        Try
            Dim scheme As nMivorio.TabOrder.TabOrderManager.TabScheme = nMivorio.TabOrder.TabOrderManager.TabScheme.AcrossFirst

            tcDefault.SetTabOrder(scheme)

            NomeTela = Me.Text

            Carrega_Imagens()
            Carrega_Configuracoes_Formulario(Me)

            txt_Empresa.Text = Codigo_Empresa
            txt_Filial.Text = Codigo_Filial

            If IsNumeric(txt_Empresa.Text) Then
                st_Status.Text = "Aguarde... Buscando Nome Empresa."
                ' DoEvents lets the status text repaint before the lookup blocks the form.
                Application.DoEvents()

                lbl_Empresa.Text = Busca_Campo_Tabela(Me.Name, "DS_EMPRESA", "TBL_EMPRESAS", "CD_EMPRESA = " + CStr(CLng(txt_Empresa.Text)), "")

                ' The branch name is fetched only when both codes are numeric, because the branch
                ' lookup also filters by company.
                If IsNumeric(txt_Filial.Text) Then
                    lbl_Filial.Text = Busca_Campo_Tabela(Me.Name, "DS_FILIAL", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " + CStr(CLng(txt_Filial.Text)) + " And CD_EMPRESA = " + CStr(CLng(txt_Empresa.Text)), "")
                End If
            End If

            Configura_Conexao()

            ' The period comes from the main form's status text. The first 10 characters are the
            ' start date, characters 11 to 13 are skipped, and the end date starts at character
            ' 14; Mid stops at the end of the string if fewer than 24 characters remain.
            txt_DtInicial.Text = Mid(frm_Principal.st_Periodo.Text, 1, 10)
            txt_DtFinal.Text = Mid(frm_Principal.st_Periodo.Text, 14, 24)
            ' Each setting is read through retornarValorConsulta, with False or 0 as the second
            ' argument. The flags use the global Codigo_Empresa, while the Mivorio branch and
            ' company codes use the text boxes and turn non-numeric values into 0.
            atualizaProdutoSaida = retornarValorConsulta(Of Boolean)($"SELECT X_WEBSERVICE_ATUALIZA_PRODUTO_SAIDA FROM TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE CD_EMPRESA = {Codigo_Empresa}", False, False)
            saidaProdutoReferencia = retornarValorConsulta(Of Boolean)($"SELECT X_WEBSERVICE_SAIDA_PRODUTO_REFERENCIA FROM TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE CD_EMPRESA = {Codigo_Empresa}", False, False)
            Codigo_Filial_Mivorio_Tributario = retornarValorConsulta(Of Integer)($"SELECT CD_FILIAL_MIVORIO FROM TBL_EMPRESAS_FILIAIS WHERE CD_EMPRESA = {If(IsNumeric(txt_Empresa.Text), CLng(txt_Empresa.Text), 0)} AND CD_FILIAL = {If(IsNumeric(txt_Filial.Text), CLng(txt_Filial.Text), 0)}", 0, False)
            CodigoEmpresaMivorioTributario = retornarValorConsulta(Of Integer)($"SELECT CD_EMPRESA_MIVORIO FROM TBL_EMPRESAS_FILIAIS WHERE CD_EMPRESA = {If(IsNumeric(txt_Empresa.Text), CLng(txt_Empresa.Text), 0)} AND CD_FILIAL = {If(IsNumeric(txt_Filial.Text), CLng(txt_Filial.Text), 0)}", 0, False)
            ' X_INTEGRAR_PRODUTO_REFERENCIA is read as an Integer, and any non-zero value turns
            ' integrarProdutoPorReferencia on.
            integrarProdutoPorReferencia = retornarValorConsulta(Of Integer)($"SELECT X_INTEGRAR_PRODUTO_REFERENCIA FROM TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE CD_EMPRESA = {Codigo_Empresa}", 0, False) <> 0

        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Images are picked by fixed position in img_Menus. An index outside the list raises an
    ''' exception, which goes to Trata_Erros and leaves the buttons after it without images.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            bar_Menu.ImageList = img_Menus

            btn_Ajuda.Image = img_Menus.Images.Item(7)
            btn_Executar.Image = img_Menus.Images.Item(20)
            btn_Sair.Image = img_Menus.Images.Item(9)
            btnInformacao.Image = img_Menus.Images.Item(8)
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Sends every daily current-account entry of the chosen company and period to the tax
    ''' integration. After the user confirms, the date and company fields are validated. Then the
    ''' start time is stored, the log is opened, the entry codes are selected, and each one is
    ''' passed to LctoCtb_Lancamentos_Diarios in the order the query returns them. Declining the
    ''' confirmation or failing validation leaves without logging or querying.
    ''' </summary>
    Private Sub Gerar_Arquivo_Lancamentos_Contabeis_Lancamentos_Diarios()
        Dim TrataSn As String
        Dim SQL As String

        Dim Rst As ADODB.Recordset

        ' The log name carries the current time without colons, e.g. 14:05:09 gives
        ' LD_Exp_140509_.txt, so runs in different seconds write to different files.
        Ds_Nome_Arquivo_Log = "LD_Exp_" & Replace(TimeString, ":", "") & "_.txt"

        Try
            If MsgBox("Confirma Integração Lançamentos Contábeis LD.?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then
                Exit Sub
            Else
                If Not IsDate(txt_DtInicial.Text) Then
                    Call Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
                End If

                If Not IsDate(txt_DtFinal.Text) Then
                    Call Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
                End If

                If Not IsNumeric(txt_Empresa.Text) Then
                    Call Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
                End If

                ' Verifica_ErrorProvider is checked only after all three fields have been flagged.
                ' The user sees every invalid field together, and Seta_Foco_Erro moves focus to
                ' one of them.
                If Verifica_ErrorProvider(Me, ErrorProvider) Then
                    MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)

                    Call Seta_Foco_Erro(ErrorProvider, Me)

                    Exit Sub
                Else
                    frm_Chamou = Name

                    ' The exception handler subtracts this start time from the failure time to
                    ' report how long the run took.
                    t_inicioArquivo = Now

                    Call Gravar_Log_Exportacao(False, Ds_Nome_Arquivo_Log, TreeView, "", "", "", True)
                    '*************************************************************
                    TrataSn = ""

                    TrataSn = "(CD_LANCAMENTO > 0)"

                    TrataSn = TrataSn & " AND (CD_EMPRESA = " & CLng(txt_Empresa.Text) & ")"

                    ' Dates are written as yyyy-MM-dd and converted with an explicit style, so the
                    ' filter does not rely on the server's date settings. BETWEEN includes both
                    ' ends of the range.
                    TrataSn = TrataSn & " AND (DT_LANCAMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)" _
                                               & " AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
                    '*************************************************************

                    Call Loading_Inicia()

                    Rst = New ADODB.Recordset

                    With Rst
                        .ActiveConnection = CnBanco
                        ' A client-side cursor makes ADO fetch the whole result, so RecordCount
                        ' holds the real row count instead of -1. The check and the progress bar
                        ' maximum below depend on that count.
                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    End With

                    SQL = "SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE " & TrataSn

                    Rst.Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                    SQL = String.Empty

                    ' When there are no rows, the user is told nothing was found, and the
                    ' recordset is still closed and the loading indicator ended below.
                    If Rst.RecordCount > 0 Then
                        Me.Nr_Registro = Rst.RecordCount
                        Me.Nr_Registro_Atual = 1

                        Me.ProgressBar.Visible = True
                        Me.ProgressBar.Value = 0
                        Me.ProgressBar.Maximum = Rst.RecordCount

                        Application.DoEvents()

                        ' One Mivorio_Tributario instance handles every entry in the run. Each
                        ' call gets the entry code converted with CInt and two False flags.
                        Dim transferirLancamentoTributario As Mivorio_Tributario
                        transferirLancamentoTributario = New Mivorio_Tributario

                        Rst.MoveFirst()
                        While Not Rst.EOF
                            ' Nr_Registro_Atual starts at 1, so the title counts the record about
                            ' to be processed: record 3 of 8 shows 37.50% with the Standard
                            ' format.
                            Me.Text = "Gerando: - " & Format(((Me.Nr_Registro_Atual / Me.Nr_Registro) * 100), "Standard") & "% Concluído"
                            txt_Processados.Text = "Registro: " & Me.Nr_Registro_Atual & " de " & Me.Nr_Registro & " Lcto: " & Rst.Fields("CD_LANCAMENTO").Value
                            Application.DoEvents()
                            transferirLancamentoTributario.LctoCtb_Lancamentos_Diarios(CInt(Rst.Fields("CD_LANCAMENTO").Value), False, False)
                            ' The bar climbs in step with Nr_Registro_Atual and reaches Maximum,
                            ' the record count, after the last row.
                            Me.ProgressBar.Value = Me.ProgressBar.Value + 1
                            Me.Nr_Registro_Atual = Me.Nr_Registro_Atual + 1
                            Application.DoEvents()

                            Rst.MoveNext()
                        End While

                        MsgBox("Integração - Lançamentos Diarios Gerada com Sucesso!", vbInformation, My.Application.Info.Title)
                    Else
                        MsgBox("Nenhum Registro Localizado para Integração!", vbExclamation, My.Application.Info.Title)
                    End If

                    Rst.Close()
                    Rst = Nothing

                    Call Loading_Fim()
                End If
            End If
        Catch ex As Exception
            ' When a run fails, the recordset is closed only if it is still open, and the loading
            ' indicator is ended. The error and the time elapsed since t_inicioArquivo are then
            ' written to the same log file named at the start.
            If Rst IsNot Nothing Then
                If Rst.State = ADODB.ObjectStateEnum.adStateOpen Then Rst.Close()
                Rst = Nothing
                Call Loading_Fim()
            End If

            Me.t_fimArquivo = Now
            Me.t_diferencaArquivo = Me.t_fimArquivo.Subtract(t_inicioArquivo)

            ' Both figures describe the whole duration, not minutes plus a remainder: 90 seconds
            ' reads 1.500000 minutos e 90.000000 segundos.
            Dim NrTempoDecorrido As String = Me.t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & Me.t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"

            Call Gravar_Log_Exportacao(True, Ds_Nome_Arquivo_Log, TreeView, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name, "Inicio: " & Me.t_inicioArquivo.ToString & "  Fim: " & Me.t_fimArquivo.ToString & " Tempo Decorido: " & NrTempoDecorrido, False)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same flow as the daily-entry routine, applied to current-account transfers. It
    ''' filters TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS by CD_TRANSFERENCIA and
    ''' DT_TRANSFERENCIA, logs to a TRF_Exp_ file, and sends each code to
    ''' LctoCtb_Lancamentos_Diarios_Transferencias.
    ''' </summary>
    Private Sub Gerar_Arquivo_Lancamentos_Contabeis_Lancamentos_Transferencias()
        Dim TrataSn As String
        Dim SQL As String

        Dim Rst As ADODB.Recordset

        ' Overwrites the shared Ds_Nome_Arquivo_Log, so the exception handler below writes to this
        ' run's file.
        Ds_Nome_Arquivo_Log = "TRF_Exp_" & Replace(TimeString, ":", "") & "_.txt"

        Try
            If MsgBox("Confirma Integração Lançamentos Contábeis Transferências.?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then
                Exit Sub
            Else
                If Not IsDate(txt_DtInicial.Text) Then
                    Call Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
                End If

                If Not IsDate(txt_DtFinal.Text) Then
                    Call Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
                End If

                If Not IsNumeric(txt_Empresa.Text) Then
                    Call Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
                End If

                If Verifica_ErrorProvider(Me, ErrorProvider) Then
                    MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)

                    Call Seta_Foco_Erro(ErrorProvider, Me)

                    Exit Sub
                Else
                    frm_Chamou = Name

                    t_inicioArquivo = Now

                    Call Gravar_Log_Exportacao(False, Ds_Nome_Arquivo_Log, TreeView, "", "", "", True)
                    '*************************************************************
                    TrataSn = ""

                    TrataSn = "(CD_TRANSFERENCIA > 0)"

                    TrataSn = TrataSn & " AND (CD_EMPRESA = " & CLng(txt_Empresa.Text) & ")"

                    ' Uses the same inclusive, style-converted date range as the daily routine,
                    ' here applied to DT_TRANSFERENCIA.
                    TrataSn = TrataSn & " AND (DT_TRANSFERENCIA BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)" _
                                               & " AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
                    '*************************************************************

                    Call Loading_Inicia()

                    Rst = New ADODB.Recordset

                    With Rst
                        .ActiveConnection = CnBanco
                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    End With

                    SQL = "SELECT CD_TRANSFERENCIA FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS WHERE " & TrataSn

                    Rst.Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                    SQL = String.Empty

                    ' RecordCount is reliable here only because of the client-side cursor set
                    ' above.
                    If Rst.RecordCount > 0 Then
                        Me.Nr_Registro = Rst.RecordCount
                        Me.Nr_Registro_Atual = 1

                        Me.ProgressBar.Visible = True
                        Me.ProgressBar.Value = 0
                        Me.ProgressBar.Maximum = Rst.RecordCount

                        Application.DoEvents()

                        Dim transferencia As Mivorio_Tributario
                        transferencia = New Mivorio_Tributario

                        Rst.MoveFirst()
                        While Not Rst.EOF
                            Me.Text = "Gerando: - " & Format(((Me.Nr_Registro_Atual / Me.Nr_Registro) * 100), "Standard") & "% Concluído"
                            txt_Processados.Text = "Registro: " & Me.Nr_Registro_Atual & " de " & Me.Nr_Registro & " Lcto: " & Rst.Fields("CD_TRANSFERENCIA").Value
                            Application.DoEvents()
                            ' The transfer code goes through CInt, so a value outside the Integer
                            ' range raises an exception and ends the run through the handler
                            ' below.
                            transferencia.LctoCtb_Lancamentos_Diarios_Transferencias(CInt(Rst.Fields("CD_TRANSFERENCIA").Value), False, False)
                            Me.ProgressBar.Value = Me.ProgressBar.Value + 1
                            Me.Nr_Registro_Atual = Me.Nr_Registro_Atual + 1
                            Application.DoEvents()

                            Rst.MoveNext()
                        End While

                        MsgBox("Integração - Lançamentos Transferências Gerada com Sucesso!", vbInformation, My.Application.Info.Title)
                    Else
                        MsgBox("Nenhum Registro Localizado para Integração!", vbExclamation, My.Application.Info.Title)
                    End If

                    Rst.Close()
                    Rst = Nothing

                    Call Loading_Fim()
                End If
            End If
        Catch ex As Exception
            If Rst IsNot Nothing Then
                If Rst.State = ADODB.ObjectStateEnum.adStateOpen Then Rst.Close()
                Rst = Nothing
                Call Loading_Fim()
            End If

            Me.t_fimArquivo = Now
            Me.t_diferencaArquivo = Me.t_fimArquivo.Subtract(t_inicioArquivo)

            Dim NrTempoDecorrido As String = Me.t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & Me.t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"

            Call Gravar_Log_Exportacao(True, Ds_Nome_Arquivo_Log, TreeView, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name, "Inicio: " & Me.t_inicioArquivo.ToString & "  Fim: " & Me.t_fimArquivo.ToString & " Tempo Decorido: " & NrTempoDecorrido, False)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the file named in the double-clicked log node. Text that starts with the 16-character
    ''' prefix Arquivo Gerado: yields whatever follows it. Other text containing .txt has the first
    ''' matching label stripped, e.g. Contas Importadas: followed by a path leaves just the path.
    ''' </summary>
    Private Sub TreeView_DoubleClick(sender As Object, e As System.EventArgs) Handles TreeView.DoubleClick
        Dim Mensagem As String = String.Empty

        Try
            If Mid(TreeView.Nodes.Item(TreeView.SelectedNode.Index).Text, 1, 16) = "Arquivo Gerado: " Then
                Mensagem = Split(TreeView.Nodes.Item(TreeView.SelectedNode.Index).Text, "Arquivo Gerado: ")(1)
            ElseIf TreeView.Nodes.Item(TreeView.SelectedNode.Index).Text.Contains(".txt") Then
                Dim Texto As String = String.Empty

                If TreeView.Nodes.Item(TreeView.SelectedNode.Index).Text.Contains("Local do arquivo de log: ") Then
                    Texto = "Local do arquivo de log: "
                ElseIf TreeView.Nodes.Item(TreeView.SelectedNode.Index).Text.Contains("Contas Importadas: ") Then
                    Texto = "Contas Importadas: "
                ElseIf TreeView.Nodes.Item(TreeView.SelectedNode.Index).Text.Contains("Contas Não Cadastradas: ") Then
                    Texto = "Contas Não Cadastradas: "
                ElseIf TreeView.Nodes.Item(TreeView.SelectedNode.Index).Text.Contains("Contas Não Integradas: ") Then
                    Texto = "Contas Não Integradas: "
                End If

                Mensagem = TreeView.Nodes.Item(TreeView.SelectedNode.Index).Text.Replace(Texto, "")
            End If

            ' An empty Mensagem means the node is not a file entry, so nothing happens. Otherwise
            ' the file is started with its associated program only if it exists, and a failure to
            ' start it shows that the file does not exist.
            If Not String.IsNullOrEmpty(Mensagem) Then
                If System.IO.File.Exists(Mensagem) Then
                    Try
                        Process.Start(Mensagem)
                    Catch ex As Exception
                        MsgBox("O Arquivo não Existe!", vbExclamation, My.Application.Info.Title)
                    End Try
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' The exit button sends the key named for Cd_Sair, so the KeyDown handler closes the form the
    ''' same way the shortcut does.
    ''' </summary>
    Private Sub btn_Sair_Click(sender As Object, e As System.EventArgs) Handles btn_Sair.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_DtInicial_GotFocus(sender As Object, e As System.EventArgs) Handles txt_DtInicial.GotFocus
        Call ComFocus(txt_DtInicial, "Data Inicial.", 0)
    End Sub

    Private Sub txt_DtInicial_LostFocus(sender As Object, e As System.EventArgs) Handles txt_DtInicial.LostFocus
        Call SemFocus(txt_DtInicial, 1)
    End Sub

    ''' <summary>
    ''' Each typed character's code goes to Numeros and is replaced by the character whose code
    ''' comes back, so Numeros decides what the start-date box accepts.
    ''' </summary>
    Private Sub txt_DtInicial_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
End Class

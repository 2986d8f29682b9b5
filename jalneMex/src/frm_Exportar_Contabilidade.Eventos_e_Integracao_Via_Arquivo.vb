' Looks up the invoice series typed on the accounting export form, drives the checklists that
' choose which accounting entry origins to export, and runs the file-based accounting integration.
' The series field is checked against the active series of the chosen company and branch with a
' parameterized ADODB query; the description label is filled, or the field is flagged and keeps
' focus. Checking the first option enables the origins group, unchecking it clears and disables
' that group, and the select-all box follows the origins checklist in both directions. The
' integration validates dates and company, asks for confirmation, creates the output folder and
' loads the matching entries once into ListaDeLancamentos. It then hands each checked origin, with
' the same folder and timestamped file name, to a LancamentoContabil writer, and reports the
' outcome in the TreeView.
#Region "Imports"

Imports ADODB
Imports System.IO
Imports System.Reflection
Imports jalneMex.Contabilidade

#End Region

Partial Public Class frm_Exportar_Contabilidade
    Inherits System.Windows.Forms.Form

#Region "Variáveis de Acesso Global"

#End Region

#Region "Classe de Eventos de Formulário"

    Private Sub txt_SerieNF_GotFocus(sender As Object, e As EventArgs) Handles txt_SerieNF.GotFocus

        ' Passes the hint text and index 1 to ComFocus; the LostFocus handler passes the same
        ' index 1 to SemFocus.
        ComFocus(txt_SerieNF, "Código da Série da Nota-Fiscal.", 1)

    End Sub
    Private Sub txt_SerieNF_LostFocus(sender As Object, e As EventArgs) Handles txt_SerieNF.LostFocus

        Call SemFocus(txt_SerieNF, 1)

    End Sub
    ''' <summary>
    ''' Each typed character is passed by its code to Numeros and replaced by the character whose
    ''' code it returns, so what this field accepts is decided entirely by Numeros.
    ''' </summary>
    Private Sub txt_SerieNF_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_SerieNF.KeyPress

        ' Carrega o Método de Verificação de Teclas Inválidas
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub
    ''' <summary>
    ''' The key whose code equals Cd_Campo_Pesq opens the same series search as the button, with the
    ''' KeyEventArgs passed on as plain EventArgs.
    ''' </summary>
    Private Sub txt_SerieNF_KeyDown(sender As Object, e As KeyEventArgs) _
        Handles txt_SerieNF.KeyDown

        Try

            ' Verifica se a tecla Pressionada é a da Pesquisa
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_SerieNF_Click(sender, e)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub
    Private Sub txt_SerieNF_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles txt_SerieNF.Validating

        Try

            Dim CnPesqTela As Recordset
            Dim CmdScript As String

            ' An empty field clears the description and passes validation without any query.
            If txt_SerieNF.Text = "" Then
                lbl_SerieNF.Text = ""
                Exit Sub
            End If

            ' Text equal to Variaveis.txt_DescCampo is accepted as is, with no lookup.
            If txt_SerieNF.Text = Variaveis.txt_DescCampo Then Exit Sub

            ' Non-numeric text skips the query and sets no error, so validation lets focus leave
            ' the field.
            If IsNumeric(txt_SerieNF.Text) = True Then

                Variaveis.st_Status.Text = "Aguarde... Pesquisando Série da Nota-Fiscal"
                ' Lets the status text repaint before the query blocks the UI thread.
                Application.DoEvents()

                CnPesqTela = New ADODB.Recordset
                With CnPesqTela
                    ' A client-side cursor makes ADO fetch the rows locally, so RecordCount below
                    ' returns the real row count rather than -1.
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                CmdScript = "SELECT CD_SINTEGRA, DS_SERIE, DS_ESPECIE_NF " & _
                            "FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS " & _
                            "WHERE (CD_SERIE = ?) AND (CD_FILIAL = ?) AND " & _
                            "(CD_EMPRESA = ?) AND (X_ATIVO = 1)"

                ' ADODB binds the "?" placeholders by position, so the parameters must be appended
                ' in the order series, branch, company; only active rows (X_ATIVO = 1) can match.
                Dim CmdPesquisa As New ADODB.Command
                With CmdPesquisa
                    .ActiveConnection = Variaveis.cnBanco
                    .CommandText = CmdScript
                    .Parameters.Append(.CreateParameter("CD_SERIE", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 50, txt_SerieNF.Text))
                    .Parameters.Append(.CreateParameter("CD_FILIAL", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 50, txt_Filial.Text))
                    .Parameters.Append(.CreateParameter("CD_EMPRESA", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 50, txt_Empresa.Text))
                End With

                CnPesqTela.Open(CmdPesquisa, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                CmdScript = String.Empty

                ' No row keeps focus in the field via e.Cancel and shows the provider message;
                ' otherwise the first row's DS_SERIE fills the label and the error is cleared.
                If CnPesqTela.RecordCount = 0 Then
                    Call Provider_Erro(Variaveis.ErrorProvider, txt_SerieNF, "Nenhum Registro com este Código")
                    e.Cancel = True
                Else
                    lbl_SerieNF.Text = Convert.ToString(CnPesqTela("DS_SERIE").Value)
                    Call Provider_Erro(Variaveis.ErrorProvider, txt_SerieNF, "")
                End If

                ' Closes the recordset on both outcomes before the reference is released.
                CnPesqTela.Close()

                CnPesqTela = Nothing

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_SerieNF_Click(sender As Object, e As EventArgs) Handles btn_SerieNF.Click

        Try

            ' The shared Variaveis.frm_Nome is assigned before Centra_Pesquisa opens the series
            ' search form, so it already holds this form's name plus "_Serie" when that form is
            ' shown.
            Variaveis.frm_Nome = Me.Name & "_Serie"

            Centra_Pesquisa(My.Forms.frm_PesqFilial_Serie_NF, "frm_Filial_Serie_NF", False)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' ItemCheck fires before the state changes, so GetItemChecked returns the old state: if item 0
    ''' was unchecked it is being checked, which enables the origins and focuses them; if it was
    ''' checked it is being cleared, which disables them. SelectedIndex is read rather than e.Index,
    ''' so only a change while item 0 is selected has an effect.
    ''' </summary>
    Private Sub ckd_Opcoes_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles ckd_Opcoes.ItemCheck
        Try
            If ckd_Opcoes.SelectedIndex = 0 AndAlso Not ckd_Opcoes.GetItemChecked(ckd_Opcoes.SelectedIndex) = True Then
                Call ControlarExibicaoDosLancamentos(True)
                ckd_Origem_Lcto_Contabil.Focus()
            ElseIf ckd_Opcoes.SelectedIndex = 0 AndAlso ckd_Opcoes.GetItemChecked(ckd_Opcoes.SelectedIndex) = True Then
                Call ControlarExibicaoDosLancamentos(False)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Local do Erro: " & GetType(frm_Integracao_Mivorio_Tributario).Name & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' CheckedIndices still holds the old state here. With 5 origins all checked (count 5),
    ''' unchecking one clears select-all; with 4 checked (count 4 = 5 - 1), checking the last one
    ''' sets it. Setting Checked in code does not raise Click, so ControlarSelecaoLancamentos is not
    ''' re-run from here.
    ''' </summary>
    Private Sub ckd_Origem_Lcto_Contabil_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles ckd_Origem_Lcto_Contabil.ItemCheck
        Try
            If e.NewValue = CheckState.Unchecked AndAlso ckd_Origem_Lcto_Contabil.CheckedIndices.Count = ckd_Origem_Lcto_Contabil.Items.Count Then
                ckb_Selecionar_Todos.Checked = False
            ElseIf e.NewValue = CheckState.Checked AndAlso ckd_Origem_Lcto_Contabil.CheckedIndices.Count = ckd_Origem_Lcto_Contabil.Items.Count - 1 Then
                ckb_Selecionar_Todos.Checked = True
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Local do Erro: " & GetType(frm_Integracao_Mivorio_Tributario).Name & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' Sets every origin to the given state; each SetItemChecked raises the ItemCheck handler
    ''' above, which keeps select-all in step.
    ''' </summary>
    Private Sub ControlarSelecaoLancamentos(ByVal X_Selecionou As Boolean)
        Try
            For index As Integer = 0 To ckd_Origem_Lcto_Contabil.Items.Count - 1
                ckd_Origem_Lcto_Contabil.SetItemChecked(index, X_Selecionou)
            Next
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Local do Erro: " & GetType(frm_Integracao_Mivorio_Tributario).Name & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' False unchecks the checked origins, disables the group and clears select-all; True only
    ''' enables the group and keeps existing checks. Both branches then select the first origin,
    ''' which throws into the Catch when the list is empty.
    ''' </summary>
    Private Sub ControlarExibicaoDosLancamentos(Optional ByVal X_Selecionou As Boolean = False)
        Try

            If Not X_Selecionou Then

                For Each index As Integer In ckd_Origem_Lcto_Contabil.CheckedIndices

                    ckd_Origem_Lcto_Contabil.SetItemChecked(index, False)

                Next

                grp_Lcto_Contabil.Enabled = False

                ckb_Selecionar_Todos.Checked = False

            Else

                grp_Lcto_Contabil.Enabled = True

            End If

            ckd_Origem_Lcto_Contabil.SelectedIndex = 0

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Local do Erro: " & GetType(frm_Integracao_Mivorio_Tributario).Name & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' Click runs after the box has toggled, so its new Checked value is applied to every origin.
    ''' </summary>
    Private Sub ckb_Selecionar_Todos_Click(sender As Object, e As EventArgs) Handles ckb_Selecionar_Todos.Click
        Try
            Call ControlarSelecaoLancamentos(ckb_Selecionar_Todos.Checked)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Local do Erro: " & GetType(frm_Integracao_Mivorio_Tributario).Name & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub


#End Region

#Region "Classe de Integração Via Arquivo - TXT "

    ''' <summary>
    ''' Each passing field clears its provider error and sets Retorno True; each failing one sets
    ''' its message. The final word is Verifica_ErrorProvider over the whole form: when it reports
    ''' errors the user is warned, focus moves to the field in error and False is returned. If all
    ''' three fields fail, Retorno is never set and stays False.
    ''' </summary>
    Private Function ValidarDadosObrigatorios() As Boolean
        Dim Retorno As Boolean = False

        Try

            '*****Validações obrigatórias
            If Not IsDate(txt_DtInicial.Text) Then
                Call Provider_Erro(Variaveis.ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
            Else
                Call Provider_Erro(Variaveis.ErrorProvider, txt_DtInicial, "")
                Retorno = True
            End If

            If Not IsDate(txt_DtFinal.Text) Then
                Call Provider_Erro(Variaveis.ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
            Else
                Call Provider_Erro(Variaveis.ErrorProvider, txt_DtFinal, "")
                Retorno = True
            End If

            If Not IsNumeric(txt_Empresa.Text) Then
                Call Provider_Erro(Variaveis.ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            Else
                Call Provider_Erro(Variaveis.ErrorProvider, txt_Empresa, "")
                Retorno = True
            End If

            If Verifica_ErrorProvider(Me, Variaveis.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Call Seta_Foco_Erro(Variaveis.ErrorProvider, Me)
                Retorno = False
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Local do Erro: " & GetType(frm_Integracao_Mivorio_Tributario).Name & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "")
        End Try

        Return Retorno

    End Function
    ''' <summary>
    ''' Select Case on a fixed text matches it against each checked origin's text, so the result is
    ''' True only when an origin named exactly "Desdobramento Centro de Custos" is checked; with
    ''' nothing checked it is False.
    ''' </summary>
    Private Function RealizarDesdobramentoDoCentroDeCustos() As Boolean
        Dim Retorno As Boolean = False
        Try
            For Each index As Integer In ckd_Origem_Lcto_Contabil.CheckedIndices
                Select Case "Desdobramento Centro de Custos"
                    Case ckd_Origem_Lcto_Contabil.GetItemText(ckd_Origem_Lcto_Contabil.Items(index)) : Retorno = True
                End Select
            Next
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Local do Erro: " & GetType(frm_Integracao_Mivorio_Tributario).Name & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "")
        End Try

        Return Retorno
    End Function
    Private Sub IntegrarLancamentosContabeis()
        Try

            ' Start time used for the elapsed time shown at the end.
            Dim vLocal_Insercao As Date = Now

            If Not ValidarDadosObrigatorios() Then Exit Sub

            ' A disabled group means option 0 is off, so the run is refused even if origins are
            ' still checked.
            If ckd_Origem_Lcto_Contabil.CheckedIndices.Count = 0 Or Not grp_Lcto_Contabil.Enabled Then

                MsgBox("NÃO FOI POSSÍVEL EXECUTAR ESTA OPERAÇÃO SEM QUE HAJA ITENS SELECIONADOS.", MsgBoxStyle.Information, My.Application.Info.Title)
                Exit Sub

            Else

                Dim tOperacao As String = String.Empty

                ' The confirmation uses the plural wording only when more than one origin is
                ' checked.
                If ckd_Origem_Lcto_Contabil.CheckedIndices.Count > 1 Then
                    tOperacao = "Confirma Realizar a Integração Contábil Via Arquivos dos Itens Selecionados?"
                Else
                    tOperacao = "Confirma Realizar a Integração Contábil Via Arquivo do Item Selecionado?"
                End If

                Application.DoEvents()

                If MsgBox(tOperacao, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then

                    Variaveis.st_Status.Text = "Integração Contábil Via Arquivo Cancelada."

                    Exit Sub

                Else

                    ' CreateDirectory also creates any missing parent folders of the chosen path.
                    If Not Directory.Exists(txt_Caminho_Arquivo.Text) Then Directory.CreateDirectory(txt_Caminho_Arquivo.Text)

                End If

            End If

            ' Base filters are company, branch, positive entry code and date range. Single quotes
            ' in the typed codes are doubled so they stay literal inside the SQL strings, and
            ' CDate parses the date boxes with the current culture before they are written as
            ' yyyy-MM-dd literals.
            Dim ListaDeCriterios As New List(Of String) From {
                $"TBL_CONTABIL_LANCAMENTOS_CTB.CD_EMPRESA = '{txt_Empresa.Text.Replace("'", "''")}'",
                $"TBL_CONTABIL_LANCAMENTOS_CTB.CD_FILIAL = '{txt_Filial.Text.Replace("'", "''")}'",
                "TBL_CONTABIL_LANCAMENTOS_CTB.CD_LANCAMENTO > 0",
                $"TBL_CONTABIL_LANCAMENTOS_CTB.DT_LANCAMENTO BETWEEN CONVERT(DATETIME, '{Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd")}', 102) AND CONVERT(DATETIME, '{Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd")}', 102)"
            }

            ' The document range is added only when both bounds are filled; for example 100 and
            ' 250 give "NR_DOCUMENTO BETWEEN 100 AND 250". Non-numeric bounds make CLng throw,
            ' which ends the run in the Catch.
            If Not String.IsNullOrWhiteSpace(txt_NrDocumento_Inicial.Text) AndAlso Not String.IsNullOrWhiteSpace(txt_NrDocumento_Final.Text) Then
                ListaDeCriterios.Add($"TBL_CONTABIL_LANCAMENTOS_CTB.NR_DOCUMENTO BETWEEN {CLng(txt_NrDocumento_Inicial.Text)} AND {CLng(txt_NrDocumento_Final.Text)}")
            End If

            Dim CmdQuery As String = QueryCarregarLancamentos(ListaDeCriterios)

            ' ListaDeLancamentos is replaced on every run and loaded once; all list-based writers
            ' below read this same list.
            ListaDeLancamentos = New List(Of LancamentoContabil)(New LancamentoContabil().CarregarLancamentos(CmdQuery, Me.Name, True, Nothing))

            ' The local variable shares the function's name, so the call needs Me. to reach the
            ' function rather than the variable.
            Dim RealizarDesdobramentoDoCentroDeCustos As Boolean = False

            RealizarDesdobramentoDoCentroDeCustos = Me.RealizarDesdobramentoDoCentroDeCustos()

            Dim Arquivo As String = String.Empty
            ' The file name comes from the current time to the second, as
            ' Lanc_CTB_yyyy_MM_dd-HH_mm_ss.txt; every writer gets this name and the folder path
            ' ending in a backslash, and two runs within the same second produce the same name.
            Dim Da_Exporta As String = String.Format("Lanc_CTB_{0:yyyy_MM_dd-HH_mm_ss}.txt", Date.Now)
            Dim Nr_Path As String = String.Format("{0}\", txt_Caminho_Arquivo.Text)

            ' Dispatch is by the item's displayed text, so these cases must match the checklist
            ' texts exactly; unmatched items, such as the cost-centre split option, do nothing
            ' here. The cheque writer gets the raw filter fields instead of the loaded list, and
            ' the three invoice writers get an empty string and True as extra arguments.
            For Each index As Integer In ckd_Origem_Lcto_Contabil.CheckedIndices
                Select Case ckd_Origem_Lcto_Contabil.GetItemText(ckd_Origem_Lcto_Contabil.Items(index))
                    Case "Transferência entre Contas Correntes"
                        LancamentoContabil.IntegrarArquivosTransferenciaEntreContasCorrentes(ListaDeLancamentos, Nr_Path, Da_Exporta, RealizarDesdobramentoDoCentroDeCustos)
                    Case "Saídas Lançamentos Diários"
                        LancamentoContabil.IntegrarArquivosSaidasLancamentosDiarios(ListaDeLancamentos, Nr_Path, Da_Exporta, RealizarDesdobramentoDoCentroDeCustos)
                    Case "Saídas via Contas à Pagar"
                        LancamentoContabil.IntegrarArquivosSaidasViaContasAPagar(ListaDeLancamentos, Nr_Path, Da_Exporta, RealizarDesdobramentoDoCentroDeCustos)
                    Case "Saídas via Contas à Pagar - Baixas"
                        LancamentoContabil.IntegrarArquivosSaidasViaContasAPagarBaixas(ListaDeLancamentos, Nr_Path, Da_Exporta, RealizarDesdobramentoDoCentroDeCustos)
                    Case "Entradas via Contas à Receber"
                        LancamentoContabil.IntegrarArquivosEntradasViaContasAReceber(ListaDeLancamentos, Nr_Path, Da_Exporta, RealizarDesdobramentoDoCentroDeCustos)
                    Case "Entradas via Contas à Receber - Baixas"
                        LancamentoContabil.IntegrarArquivosEntradasViaContasAReceberBaixas(ListaDeLancamentos, Nr_Path, Da_Exporta, RealizarDesdobramentoDoCentroDeCustos)
                    Case "Entradas Lançamentos Diários"
                        LancamentoContabil.IntegrarArquivosEntradasLancamentosDiarios(ListaDeLancamentos, Nr_Path, Da_Exporta, RealizarDesdobramentoDoCentroDeCustos)
                    Case "Movimentação Cheques Recebidos"
                        LancamentoContabil.IntegrarArquivosMovimentacaoChequesRecebidos(txt_Empresa.Text, txt_Filial.Text, txt_DtInicial.Text, txt_DtFinal.Text, Nr_Path, Da_Exporta)
                    Case "Requisição Contabilização"
                        LancamentoContabil.IntegrarArquivosRequisicaoContabilizacao(ListaDeLancamentos, Nr_Path, Da_Exporta, RealizarDesdobramentoDoCentroDeCustos)
                    Case "Notas de Venda"
                        LancamentoContabil.IntegrarNotaFiscalDeVenda(ListaDeLancamentos, Nr_Path, Da_Exporta, "", RealizarDesdobramentoDoCentroDeCustos, True)
                    Case "Outras Notas"
                        LancamentoContabil.IntegrarOutrasNotas(ListaDeLancamentos, Nr_Path, Da_Exporta, "", RealizarDesdobramentoDoCentroDeCustos, True)
                    Case "Notas de Entrada - Compra"
                        LancamentoContabil.IntegrarNotaFiscalDeEntrada(ListaDeLancamentos, Nr_Path, Da_Exporta, "", RealizarDesdobramentoDoCentroDeCustos, True)
                End Select
            Next

            Dim vLocal_Final As Date = Date.Now

            Dim vTime_InsercaoGeral As TimeSpan = vLocal_Final - vLocal_Insercao

            ' Success is judged by reading the file back: a missing or empty file is reported as
            ' no records exported.
            If File.Exists(txt_Caminho_Arquivo.Text & "\" & Da_Exporta) Then

                Using vArquivo As New StreamReader(txt_Caminho_Arquivo.Text & "\" & Da_Exporta)
                    Arquivo = vArquivo.ReadToEnd
                End Using

                If Not String.IsNullOrEmpty(Arquivo) Then
                    TreeView.Nodes.Add(String.Format("Arquivo Gerado: {0}\{1}", txt_Caminho_Arquivo.Text, Da_Exporta))
                    ' Both figures are full totals of the same span, not minutes plus remaining
                    ' seconds; for 90 seconds it shows 1.500000 minutes and 90.000000 seconds.
                    TreeView.Nodes.Add(String.Format("Tempo decorrido: {0:0.000000} minutos e {1:0.000000} segundos", vTime_InsercaoGeral.TotalMinutes, vTime_InsercaoGeral.TotalSeconds))
                    TreeView.Nodes.Add("Operação Concluída com Sucesso.")
                    TreeView.Nodes.Add("")
                Else
                    TreeView.Nodes.Add("Nenhum registro foi exportado para Integração Contábil Via Arquivo.")
                    TreeView.Nodes.Add("Verifique os critérios informados.")
                    TreeView.Nodes.Add("")
                End If
            Else
                TreeView.Nodes.Add("Nenhum registro foi exportado para Integração Contábil Via Arquivo.")
                TreeView.Nodes.Add("Verifique os critérios informados.")
                TreeView.Nodes.Add("")
            End If

            Application.DoEvents()

            Variaveis.st_Status.Text = "Pronto."

            ' Reached only when no exception occurred; the Catch does not call Loading_Fim or
            ' reset the status text.
            Loading_Fim()

        Catch ex As Exception
            Trata_Erros($"{ex.Message}{vbNewLine}Local do Erro: {GetType(frm_Integracao_Mivorio_Tributario).Name}{vbNewLine}Natureza do Evento: {MethodBase.GetCurrentMethod().Name}", "")
        End Try
    End Sub


#End Region

End Class

' Lists agrochemical stock movements for a branch and sends or cancels them, either one row at a
' time through the Cidasc service or as a batch through the SIGA integration service. On load the
' form reads the user's permissions, resolves the SIGA service, and checks whether SIGA is
' configured for the current branch; that flag picks which Cidasc constructor is used and which
' transmit path the Execute button takes. Pesquisar builds a WHERE clause from the filters and
' binds the returned movements to the grid. The user ticks untransmitted rows. The Execute button
' sends them, then paints each row green or red and stores the response text.
Imports System.Text
Imports ADODB
Imports Ninject
Imports nMivorio.TabOrder
Imports Mivorio.Empresarial.Dominio.Entidades.Cidasc
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Servico.Cidasc
Imports System.ComponentModel
Imports Mivorio.Empresarial.Negocios.Servicos.Interfaces
Imports Mivorio.Empresarial.Negocios.Dtos
Imports Mivorio.Empresarial.Enumerador
Imports nMivorio.Tools
Imports nMivorio.Utils.Extensions
Imports nMivorio.Utils

Public Class FrmTransmitirMovimentacoesAgrotoxicos

    ''' <summary>
    ''' Holds the result of Get_Permissao_Usuario from Load; LiberarRecursos closes it when the form
    ''' closes.
    ''' </summary>
    Private codigoAtual As Object = 0
    Private tbPermissoes As Recordset
    ''' <summary>
    ''' Assigned only in InicializarFiltros, so any call to Pesquisar or ExportarAgrotoxico before
    ''' that point would hit Nothing.
    ''' </summary>
    Dim servicoCidasc As Cidasc
    Private _integracaoSigaServico As IIntegracaoSigaServico
    ''' <summary>
    ''' Declared as Object so it can take the Dados value of the service response; it is used
    ''' late-bound as a Boolean in If and in Enabled assignments.
    ''' </summary>
    Private _isIntegracaoSigaAtiva As Object = False

#Region "Rotinas"

    Private Sub ConfigurarGrid()
        ' ReadOnly stops the user from editing cells, so the X_TRANSMITIR checkbox changes only
        ' through the code in dgvMovimentacoes_CellContentClick and SelecionarTodos.
        dgvMovimentacoes.AllowUserToAddRows = False
        dgvMovimentacoes.ReadOnly = True
        dgvMovimentacoes.Columns("ItemLancamento").Width = 80
        dgvMovimentacoes.Columns("CodigoLancamento").Width = 80
        dgvMovimentacoes.Columns("CodigoEmpresa").Width = 80
        dgvMovimentacoes.Columns("CodigoFilial").Width = 80
        dgvMovimentacoes.Columns("TipoOperacao").Width = 100
        dgvMovimentacoes.Columns("Operacao").Width = 80
        dgvMovimentacoes.Columns("NotaFiscal").Width = 150
        dgvMovimentacoes.Columns("DataOperacao").Width = 120
        dgvMovimentacoes.Columns("QuantidadeMovimentada").Width = 80
    End Sub

    Private Sub CarregarIconeBotoes()
        Try
            bar_Menu.ImageList = img_Menus
            btn_Ajuda.Image = img_Menus.Images(7)
            btn_Pesquisar.Image = img_Menus.Images(3)
            btn_Executar.Image = img_Menus.Images(20)
            btn_Sair.Image = img_Menus.Images(9)
            btn_Todos.Image = img_Menus.Images(58)
            btn_Nenhum.Image = img_Menus.Images(17)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub ExecutarAcaoTeclaAtalho(ByVal KeyCode As Keys, ByVal Shift As Boolean)
        ' Shortcuts fire only without Shift, so a Shift combination with the same key does nothing
        ' here.
        If Shift = False Then
            Select Case KeyCode
                Case Variaveis.Cd_InfoTab
                    Informacao_Tabelas(Me, "", "")
                Case Variaveis.Cd_Pesquisar
                    Pesquisar()
                Case Variaveis.Cd_Sair
                    Me.Close()
                Case Keys.F5
                    ' F5 is handled here directly, in addition to the configurable shortcut codes
                    ' in Variaveis.
                    ChamarPesquisasSecundariosDigitacao()
            End Select
        End If
    End Sub

    Private Sub LiberarRecursos()
        ' The recordset is closed only if it is still open; it is then dropped before the form
        ' itself is disposed.
        If tbPermissoes.State = ObjectStateEnum.adStateOpen Then tbPermissoes.Close()
        tbPermissoes = Nothing

        LiberarForm(Me)
    End Sub

    Public Sub LiberarForm(ByVal Formulario As Form)

        Try
            ' Clears the shared caller and form-name globals that btnFilial_Click sets before it
            ' opens the branch search.
            frm_Nome = ""
            frm_Chamou = ""
            'Atualiza a Barra de Status.
            frm_Principal.st_Status.Text = "Liberando Módulo da Memória."
            ' DoEvents lets the status bar repaint before Dispose, which may take a moment.
            Application.DoEvents()

            Formulario.Dispose()

            'Atualiza Barra de Status.
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

    End Sub

    Private Sub ChamarPesquisasSecundariosDigitacao()
        ' Maps a focused textbox to its search button by name, for example txtFilial to btnFilial,
        ' and clicks the button if one exists anywhere in the form's control tree. Replace swaps
        ' every "txt" in the name, not only the prefix.
        If TypeOf Me.ActiveControl Is TextBox Then
            Dim btnPesquisaSecundarios As Control() = Controls.Find(Me.ActiveControl.Name.Replace("txt", "btn"), True)
            If btnPesquisaSecundarios.Count > 0 Then
                CType(btnPesquisaSecundarios.First, Button).PerformClick()
            End If
        End If
    End Sub

    Private Sub SelecionarTodos(Optional selecionar = True)
        Try
            If dgvMovimentacoes.RowCount = 0 Then Return

            frm_Principal.st_Status.Text = "Aguarde... Marcando Registros."
            Application.DoEvents()

            For i As Integer = 0 To dgvMovimentacoes.RowCount - 1
                ' A row is ticked only when selecting and its StatusTransmissao is 0. For example,
                ' with selecionar True, a row with status 1 gets False. Calling with False clears
                ' every row.
                dgvMovimentacoes.Rows(i).Cells.Item("X_TRANSMITIR").Value = If(selecionar AndAlso dgvMovimentacoes.Rows(i).Cells.Item("StatusTransmissao").Value = 0, selecionar, False)
            Next

            Application.DoEvents()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub Pesquisar()
        ' Validation runs before the Try, so an invalid form exits without showing the loading
        ' indicator.
        If ValidaPesquisa() = False Then Exit Sub
        Try
            Loading_Inicia()
            rtxtErroResponse.Clear()
            ' Combo index 0 searches movements to send; any other index searches movements to
            ' cancel. The list is wrapped in a BindingList and a BindingSource, which replaces the
            ' previous grid contents.
            Dim movimentacoes = New BindingList(Of MovimentacaoAgrotoxico)(servicoCidasc.BuscarMovimentacoes(ObterParametrosPesquisa(), If(cmbTipoExportacao.SelectedIndex = 0, CidascTipoExportacao.Enviar, CidascTipoExportacao.Cancelar)))
            Dim bsMovimentacoes As New BindingSource(movimentacoes, Nothing)
            dgvMovimentacoes.DataSource = bsMovimentacoes

        Catch ex As Exception
            Trata_Erros($"{ex.Message}{vbNewLine}Natureza Do Evento: {System.Reflection.MethodInfo.GetCurrentMethod.Name}", Me.Name)
        Finally
            ' Finally always closes the loading indicator, even when the service call throws.
            Loading_Fim()
        End Try
    End Sub

    Private Function ValidaPesquisa() As Boolean
        ' CheckProviders must run first so that a blank branch is flagged before the form's
        ' ErrorProvider is inspected.
        CheckProviders()
        If Verifica_ErrorProvider(Me, ErrorProvider) Then
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
            ' Moves focus to the control that has the error, then reports the search as blocked.
            Seta_Foco_Erro(ErrorProvider, Me)
            Return False
        End If

        Return True
    End Function

    Private Sub CheckProviders()
        Provider_Erro(ErrorProvider, txtFilial, If(txtFilial.Text = String.Empty, "Campo obrigatório", ""))
    End Sub

    Private Sub FrmTransmitirMovimentacoesAgrotoxicos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim tof As New TabOrderManager(Me)
        Try
            tof.SetTabOrder(TabOrderManager.TabScheme.AcrossFirst)

            ' Permissions and menu setup come before VerificarIntegracaoSiga.
            ' VerificarIntegracaoSiga must run before InicializarFiltros, because
            ' InicializarFiltros reads _isIntegracaoSigaAtiva to build servicoCidasc and enable
            ' the period fields.
            Get_Permissao_Usuario(tbPermissoes, Me)
            Dicas_BarraMenu(Me, bar_Menu)
            CarregarIconeBotoes()

            _integracaoSigaServico = IoC.Kernel.Get(Of IIntegracaoSigaServico)()

            VerificarIntegracaoSiga()
            InicializarFiltros()
            ' Column widths are set after InicializarFiltros, whose combo selection may already
            ' have run a search and bound the grid.
            ConfigurarGrid()
        Catch ex As LoginSenhaNaoCadastrado
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Application.Info.Title)
            ' BeginInvoke posts the Close to the message queue, so the form closes after Load has
            ' finished rather than during it.
            BeginInvoke(CType(Sub() Me.Close(), MethodInvoker))
        Catch ex As Exception
            Trata_Erros($"{ex.Message}{vbNewLine}Natureza Do Evento: {System.Reflection.MethodInfo.GetCurrentMethod.Name}", Me.Name)
        End Try
    End Sub

    Private Sub VerificarIntegracaoSiga()
        ' Uses the logged-in branch from Variaveis, not the branch typed in txtFilial.
        _isIntegracaoSigaAtiva = _integracaoSigaServico.IsIntegracaoConfigurada(Variaveis.Codigo_Filial).Dados
    End Sub

    Private Sub FrmTransmitirMovimentacoesAgrotoxicos_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ExecutarAcaoTeclaAtalho(e.KeyCode, e.Shift)
    End Sub

    Private Sub FrmTransmitirMovimentacoesAgrotoxicos_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        Enter_Tab(Me, e)
    End Sub

    Private Sub FrmTransmitirMovimentacoesAgrotoxicos_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        LiberarRecursos()
    End Sub

    Private Sub SomenteNumeros_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtUltimaTransmissao.KeyPress, txtPeriodo.KeyPress, txtFilial.KeyPress, txtNumeroNota.KeyPress, txtPeriodoFinal.KeyPress
        ' Every key in these fields is replaced by the character that Numeros returns for its
        ' character code.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub Periodo_Validating(sender As Object, e As CancelEventArgs) Handles txtPeriodo.Validating
        ValidarDataInformada(txtPeriodo)
    End Sub

    Private Sub PeriodoFinal_Validating(sender As Object, e As CancelEventArgs) Handles txtPeriodoFinal.Validating
        ValidarDataInformada(txtPeriodoFinal)
    End Sub

    Private Sub ValidarDataInformada(dataTextBox As TextBox)
        ' Clears any earlier error first. A blank date is accepted as is, and a filled one is
        ' passed to Format_Data without cancelling validation, unlike
        ' txtDataEmissaoNotaFiscal_Validating.
        Provider_Erro(ErrorProvider, dataTextBox, "")

        If Not String.IsNullOrWhiteSpace(dataTextBox.Text) Then
            Format_Data(dataTextBox, dataTextBox.Text)
        End If
    End Sub

#End Region

#Region "Eventos"

    Private Sub cmbExportacaoTipo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTipoExportacao.SelectedIndexChanged
        ' Index 0 (send) forces the first operation type and disables the note-number, operation
        ' and emission-date filters; ObterParametrosPesquisa ignores those filters in that mode
        ' anyway. Either branch runs a new search.
        If cmbTipoExportacao.SelectedIndex = 0 Then
            cmbTipoOperacao.SelectedIndex = 0
            cmbTipoOperacao.Enabled = False
            txtNumeroNota.Enabled = False
            txtDataEmissaoNotaFiscal.Enabled = False
            Pesquisar()
        Else
            cmbTipoOperacao.Enabled = True
            txtNumeroNota.Enabled = True
            txtDataEmissaoNotaFiscal.Enabled = True
            Pesquisar()
        End If
    End Sub

    Private Sub dvgMovimentacoes_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvMovimentacoes.CellFormatting
        ' Only the displayed text changes; the cell keeps the short code, so the transmit and
        ' cancel calls still receive values such as "VE". The codes match those returned by
        ' ObterTipoOperacao.
        If dgvMovimentacoes.Columns(e.ColumnIndex).Name = "TipoOperacao" Then
            Select Case e.Value
                Case "AC"
                    e.Value = "ACERTO"
                Case "CO"
                    e.Value = "COMPRA"
                Case "DE"
                    e.Value = "DEVOLUÇÃO"
                Case "TR"
                    e.Value = "TRANFERÊNCIA"
                Case "VE"
                    e.Value = "VENDA"
                Case "US"
                    e.Value = "USO"
            End Select
        ElseIf dgvMovimentacoes.Columns(e.ColumnIndex).Name = "Operacao" Then
            Select Case e.Value
                Case "E"
                    e.Value = "ENTRADA"
                Case "S"
                    e.Value = "SAÍDA"
            End Select
        End If
    End Sub

    Private Sub AtualizarGridIntegracaoSiga(resposta As ServicoResposta(Of List(Of IntegracaoSigaRetornoDto)))
        ' Errors are shown, but the loop still runs, so any per-row results in Dados are applied
        ' even when the whole call reports failure.
        If Not resposta.IsSucesso Then
            MsgBox(String.Join(vbNewLine, resposta.Erros.ConvertAll(Function(x) x.MensagemErro)), MsgBoxStyle.Exclamation, My.Application.Info.Title)
        End If

        For Each row As DataGridViewRow In dgvMovimentacoes.Rows
            Const colunaLancamento = "CodigoLancamento"
            Const codigoItem = "ItemLancamento"

            Dim lancamentoLinha = row.Cells(colunaLancamento).Value.ToString.ToLongNew
            Dim itemLinha = row.Cells(codigoItem).Value.ToString.ToLongNew

            ' Dados may be Nothing; the null-conditional then yields Nothing and the row is left
            ' as it was. Rows are matched on both the entry code and the item number.
            Dim retornoRow = resposta.Dados?.FirstOrDefault(Function(x) x.CodigoLancamento = lancamentoLinha AndAlso
                                                                            x.CodigoItem = itemLinha)

            If retornoRow IsNot Nothing Then
                row.Cells("StatusTransmissao").Value = If(retornoRow.IsSucesso, 1, 0)
                row.Cells("responseError").Value = retornoRow.MensagemErro
                row.DefaultCellStyle.BackColor = If(retornoRow.IsSucesso, Color.Green, Color.Red)
                ' Overwritten for each matched row, so after the loop the text box holds the last
                ' matched row's message.
                rtxtErroResponse.Text = retornoRow.MensagemErro & vbNewLine
            End If

        Next
    End Sub

    Private Function ObterRegistrosSelecionadosGrid() As List(Of DataGridViewRow)
        ' IsNewRow is excluded, and CBool turns an unset checkbox into False through the
        ' Nothing-to-False conversion.
        Return dgvMovimentacoes.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow AndAlso CBool(r.Cells("X_TRANSMITIR").Value)).ToList()
    End Function

    Private Sub Exportado(retorno As ResponseCidasc, ByRef row As DataGridViewRow)
        ' Treated as success when the service returns a code (send) or when the first message is
        ' the cancellation-success text (cancel). Success sets StatusTransmissao to 1, which
        ' blocks the row from being ticked again.
        If Not String.IsNullOrEmpty(retorno.Codigo) OrElse retorno?.Mensagem(0) = "Movimentação de agrotóxico cancelada com sucesso" Then
            dgvMovimentacoes.Rows(row.Index).Cells("responseError").Value = "Registro Transmitido com Sucesso."
            dgvMovimentacoes.Rows(row.Index).Cells("StatusTransmissao").Value = 1

            rtxtErroResponse.Text = dgvMovimentacoes.Rows(row.Index).Cells("responseError").Value
            row.DefaultCellStyle.BackColor = Color.Green
        Else
            ' On failure StatusTransmissao is left as it was, so the row can be selected and
            ' retried.
            dgvMovimentacoes.Rows(row.Index).Cells("responseError").Value = ObterErroResponse(retorno)
            row.DefaultCellStyle.BackColor = Color.Red

            rtxtErroResponse.Text = dgvMovimentacoes.Rows(row.Index).Cells("responseError").Value
        End If
    End Sub

    Private Function ExportarAgrotoxico(codigoDoLancamento As Integer, itemDoLancamento As Integer, tipoDaOperacao As String) As ResponseCidasc
        Dim retorno As ResponseCidasc

        ' Combo index 0 sends the movement; any other index cancels it. Both calls use the
        ' company, branch and user from Variaveis.
        If cmbTipoExportacao.SelectedIndex = 0 Then
            retorno = servicoCidasc.TransmitirMovimentacaoAgrotoxico(Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial, codigoDoLancamento, itemDoLancamento, tipoDaOperacao, Variaveis.Codigo_Usuario)
        Else
            retorno = servicoCidasc.CancelarMovimentacaoAgrotoxico(Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial, codigoDoLancamento, itemDoLancamento, tipoDaOperacao, Variaveis.Codigo_Usuario)

        End If

        Return retorno
    End Function

    Private Sub btn_Todos_Click(sender As Object, e As EventArgs) Handles btn_Todos.Click
        SelecionarTodos()
    End Sub

    Private Sub btn_Nenhum_Click(sender As Object, e As EventArgs) Handles btn_Nenhum.Click
        SelecionarTodos(False)
    End Sub

    Private Sub dgvMovimentacoes_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvMovimentacoes.RowEnter
        If e.RowIndex >= 0 Then
            ' Shows the stored response for the row just entered; the null-conditional gives an
            ' empty box when no response has been stored.
            rtxtErroResponse.Text = dgvMovimentacoes.Rows(e.RowIndex).Cells("responseError").Value?.ToString
        End If
    End Sub

    Private Sub txtDataEmissaoNotaFiscal_Validating(sender As Object, e As CancelEventArgs) Handles txtDataEmissaoNotaFiscal.Validating

        Try
            ' A blank emission date is allowed, and it is then left out of the search.
            If Trim(txtDataEmissaoNotaFiscal.Text) = "" Then Exit Sub

            If Format_Data(txtDataEmissaoNotaFiscal, txtDataEmissaoNotaFiscal.Text) = False Then
                ' Cancel keeps focus in the box until a date that Format_Data accepts is typed.
                e.Cancel = True
            Else
                ' Round-trips the text through CDate, which rewrites it in the current culture's
                ' short date form.
                txtDataEmissaoNotaFiscal.Text = CDate(txtDataEmissaoNotaFiscal.Text)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub txtFilial_Validating(sender As Object, e As CancelEventArgs) Handles txtFilial.Validating
        Dim sSQL As String
        Try
            If txtFilial.Text = "" Then
                Provider_Erro(ErrorProvider, txtFilial, "Código da Filial é Obrigatório.")
                Exit Sub
            ElseIf txtFilial.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txtFilial.Text) Then
                'Atualiza Barra de Status.
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Filial."
                Application.DoEvents()

                ' Looks up the branch description by numeric code. An empty result marks the field
                ' invalid, which then blocks Pesquisar through ValidaPesquisa.
                sSQL = retornarValorConsulta(Of String)($"SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = {CLng(txtFilial.Text)}", Nothing, False)
                If sSQL = "" Then
                    Provider_Erro(ErrorProvider, txtFilial, "Nenhuma Filial com este Código")
                Else
                    lblFilial.Text = sSQL
                    Provider_Erro(ErrorProvider, txtFilial, "")
                End If
            Else
                ' Non-numeric text clears the description and gets the same required-field error
                ' as a blank entry.
                lblFilial.Text = ""
                Provider_Erro(ErrorProvider, txtFilial, "Código da Filial é Obrigatório.")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try

        If txtFilial.Text = String.Empty Then txtFilial.Text = Variaveis.Codigo_Filial
    End Sub

    Private Function ObterParametrosPesquisa() As String
        Dim sql As New StringBuilder
        ' Builds the WHERE clause one line per condition. For example, company 1, branch 3, cancel
        ' mode, note "12" and operation index 2 give "WHERE Empresa = 1", "AND Filial = 3", "AND
        ' nrNotaFiscal = '12'", "AND csTipoOperacao = 'CO'".
        sql.AppendLine($"WHERE Empresa = {Variaveis.Codigo_Empresa}")
        ' A blank branch box falls back to the logged-in branch; otherwise the text is parsed with
        ' Long.Parse, which throws on non-numeric input.
        sql.AppendLine($"AND Filial = {If(txtFilial.Text <> String.Empty, Long.Parse(txtFilial.Text).ToString(), Variaveis.Codigo_Filial.ToString())}")

        ' Send mode filters only by the operation date range and returns early, so the note,
        ' operation-type and emission-date filters never apply to it.
        If cmbTipoExportacao.SelectedIndex = 0 Then
            If txtFilial.Text <> String.Empty Then
                sql.Append($"AND dtOperacao BETWEEN '{CStr(DateMivorio.FormatarDataUniversal(txtPeriodo.Text)).Replace("'", "''")}' AND '{CStr(DateMivorio.FormatarDataUniversal(txtPeriodoFinal.Text)).Replace("'", "''")}'")
            End If

            Return sql.ToString()
        End If

        If txtNumeroNota.Text <> String.Empty Then
            ' Single quotes are doubled so that a quote in the typed note stays inside the SQL
            ' string literal.
            Dim numeroNota As String = txtNumeroNota.Text.Replace("'", "''")
            sql.AppendLine($"AND nrNotaFiscal = '{numeroNota}'")
        End If

        ' Index 0 means no operation-type filter; indexes 1 to 6 map to codes through
        ' ObterTipoOperacao.
        If cmbTipoOperacao.SelectedIndex > 0 Then
            sql.AppendLine($"AND csTipoOperacao = '{ObterTipoOperacao()}'")
        End If

        If txtDataEmissaoNotaFiscal.Text <> String.Empty Then
            sql.Append($"AND dtOperacao = '{CStr(DateMivorio.FormatarDataUniversal(txtDataEmissaoNotaFiscal.Text)).Replace("'", "''")}'")
        End If

        Return sql.ToString()
    End Function

    Private Function ObterErroResponse(retorno As ResponseCidasc) As String
        ' Joins all the response messages with no separator between them.
        Return String.Join("", retorno.Mensagem.Select(Function(t) t))
    End Function

    Private Sub InicializarFiltros()
        Dim dataUltimaTransmissaoSql As String
        Dim repositorioBase = New RepositorioBase()
        ' MAX returns NULL when no transmissions exist for this company and branch, which leads to
        ' an empty last-transmission box below.
        Dim queryUltimaTransmissao = "SELECT FORMAT(MAX(DT_TRANSMISSAO), 'd', 'pt-br') " &
                                     $"FROM TBL_MOVIMENTACOES_AGROTOXICOS_TRANSMITIDOS WHERE CD_EMPRESA = {Variaveis.Codigo_Empresa} AND CD_FILIAL = {Variaveis.Codigo_Filial}"

        dataUltimaTransmissaoSql = repositorioBase.BuscarPorQuery(Of String)(queryUltimaTransmissao)

        servicoCidasc = If(_isIntegracaoSigaAtiva, New Cidasc(),
                    New Cidasc(Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial))

        txtUltimaTransmissao.Text = If(Not String.IsNullOrEmpty(dataUltimaTransmissaoSql),
                                       DateTime.Parse(dataUltimaTransmissaoSql).ToString("dd/MM/yyyy"),
                                       "")

        txtFilial.Text = Variaveis.Codigo_Filial
        ' The default range is seven calendar days including today; for example, day 10 gives day
        ' 4 to day 10.
        txtPeriodo.Text = DateTime.Now.AddDays(-6).ToShortDateString()
        txtPeriodoFinal.Text = DateTime.Now.ToShortDateString()

        txtUltimaTransmissao.Enabled = False
        ' The period fields are editable only when SIGA integration is active.
        txtPeriodo.Enabled = _isIntegracaoSigaAtiva
        lbPeriodoIntervalo.Enabled = _isIntegracaoSigaAtiva
        txtPeriodoFinal.Enabled = _isIntegracaoSigaAtiva
        ' Setting index 0 raises SelectedIndexChanged if the index changes, which runs the first
        ' search.
        cmbTipoExportacao.SelectedIndex = 0

        ' Runs the branch validation directly to fill in the branch description; Nothing is passed
        ' because that handler never reads its CancelEventArgs.
        txtFilial_Validating(txtFilial, Nothing)
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Pesquisar()
    End Sub

    Private Sub btnFilial_Click(sender As Object, e As EventArgs) Handles btnFilial.Click
        Try
            ' frm_Nome tells the search form which form opened it; LiberarForm clears it again.
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqFilial, "frm_Filial", False)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub dgvMovimentacoes_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvMovimentacoes.CellContentClick
        ' Only rows with StatusTransmissao 0 can be toggled. The expression maps Nothing or False
        ' to True and anything else to False, so each click flips the checkbox.
        If dgvMovimentacoes.Columns(e.ColumnIndex).Name = "X_TRANSMITIR" AndAlso dgvMovimentacoes.CurrentRow.Cells("StatusTransmissao").Value = 0 Then
            dgvMovimentacoes.CurrentRow.Cells("X_TRANSMITIR").Value = (If(dgvMovimentacoes.CurrentRow.Cells("X_TRANSMITIR").Value IsNot Nothing, If(
                                                                      dgvMovimentacoes.CurrentRow.Cells("X_TRANSMITIR")?.Value = 0, 0, 1), 0) = 0)
        End If
    End Sub

    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click

    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Me.Close()
    End Sub

    Private Function ObterTipoOperacao() As String
        ' Index 0 is the no-filter entry and maps to an empty string; the caller only calls this
        ' for indexes above 0.
        Select Case cmbTipoOperacao.SelectedIndex
            Case 1
                Return "AC"
            Case 2
                Return "CO"
            Case 3
                Return "DE"
            Case 4
                Return "TR"
            Case 5
                Return "VE"
            Case 6
                Return "US"
            Case Else
                Return ""
        End Select
    End Function

    Private Async Sub btn_Executar_Click(sender As Object, e As EventArgs) Handles btn_Executar.Click
        Try
            Loading_Inicia()
            dgvMovimentacoes.ClearSelection()

            ' The SIGA path sends all ticked rows in one batch; the other path calls Cidasc once
            ' per ticked row.
            If _isIntegracaoSigaAtiva Then
                Await MovimentarAgrotoxicosSiga()
            Else

                For Each row As DataGridViewRow In dgvMovimentacoes.Rows
                    If Not row.IsNewRow AndAlso CBool(row.Cells("X_TRANSMITIR").Value) Then
                        Try
                            Exportado(ExportarAgrotoxico(row.Cells("CodigoLancamento").Value, row.Cells("ItemLancamento").Value, row.Cells("TipoOperacao").Value), row)

                        Catch ex As UsuarioNaoAutenticado
                            ' After an authentication failure the service logs in and the row is
                            ' retried once. If the retry throws, the exception leaves this Catch
                            ' and reaches the outer handler, which ends the loop.
                            servicoCidasc.Login()

                            Exportado(ExportarAgrotoxico(row.Cells("CodigoLancamento").Value, row.Cells("ItemLancamento").Value, row.Cells("TipoOperacao").Value), row)
                        Catch ex As LoginSenhaNaoCadastrado
                            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Application.Info.Title)
                            ' A missing login or password stops the whole batch, because every
                            ' later row would fail the same way.
                            Exit For
                        Catch ex As Exception
                            ' Any other error marks only this row red and the loop goes on to the
                            ' next row.
                            dgvMovimentacoes.Rows(row.Index).Cells("responseError").Value = ex.Message
                            row.DefaultCellStyle.BackColor = Color.Red
                        End Try
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Application.Info.Title)
        Finally
            ' Every checkbox is cleared after each run, whether it succeeded or not; a failed row
            ' must be ticked again to retry.
            SelecionarTodos(False)
            Loading_Fim()
        End Try
    End Sub

    Private Async Function MovimentarAgrotoxicosSiga() As Task

        If cmbTipoExportacao.SelectedIndex = 0 Then
            AtualizarGridIntegracaoSiga(Await RegistrarMovimentacaoAgrotoxicoSiga())
        ElseIf cmbTipoExportacao.SelectedIndex = 1 Then
            AtualizarGridIntegracaoSiga(Await CancelarMovimentacaoAgrotoxicoSiga())
        Else
            ' Any index other than send or cancel is reported as unavailable, using the enum
            ' description for that index.
            MsgBox($"Tipo de exportação '{cmbTipoExportacao.SelectedIndex.ToEnum(Of CidascTipoExportacao)(Nothing).Value.GetEnumDescription()}', não disponível!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
        End If
    End Function

    Private Async Function RegistrarMovimentacaoAgrotoxicoSiga() As Task(Of ServicoResposta(Of List(Of IntegracaoSigaRetornoDto)))
        Dim rows = ObterRegistrosSelecionadosIntegracaoSiga()

        ' The branch is taken from txtFilial here, as an Integer through ToInt. The cancel batch
        ' uses ToLongNew, and the per-row Cidasc path uses Variaveis.Codigo_Filial.
        Dim dto = New RegistrarMovimentacoesAgrotoxicoSigaEnvioDto(Variaveis.Codigo_Empresa,
                                                                   txtFilial.Text.ToInt,
                                                                   Variaveis.Codigo_Usuario,
                                                                   rows)

        Return Await _integracaoSigaServico.RegistrarMovimentacoesAgrotoxicoApiAsync(dto)
    End Function

    Private Function ObterRegistrosSelecionadosIntegracaoSiga() As List(Of MovimentacaoAgrotoxicoSigaEnvioNotaFiscalDto)
        ' Converts each ticked row into a DTO holding the entry code, item number and operation
        ' code. CInt throws if a cell value cannot be converted.
        Return ObterRegistrosSelecionadosGrid().ConvertAll(
            Function(linha)
                Return New MovimentacaoAgrotoxicoSigaEnvioNotaFiscalDto(CInt(linha.Cells("CodigoLancamento").Value),
                                                                        CInt(linha.Cells("ItemLancamento").Value),
                                                                        CStr(linha.Cells("TipoOperacao").Value))
            End Function)
    End Function

    Private Async Function CancelarMovimentacaoAgrotoxicoSiga() As Task(Of ServicoResposta(Of List(Of IntegracaoSigaRetornoDto)))
        Dim rows = ObterRegistrosSelecionadosIntegracaoSiga()

        ' The cancel DTO carries no user code, unlike the register DTO.
        Dim dto = New CancelarMovimentacaoAgrotoxicoSigaEnvioDto(Variaveis.Codigo_Empresa,
                                                                 txtFilial.Text.ToLongNew,
                                                                 rows)


        Return Await _integracaoSigaServico.CancelarMovimentacaoAgrotoxicoApiAsync(dto)
    End Function
#End Region

End Class

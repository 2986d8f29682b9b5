' Runs a Windows Forms screen that searches receituário records, lists them in a grid and lets the
' user check pending rows and then transmit or cancel them. The combo index chooses the mode: 0
' transmits and any other index cancels. Load resolves the Siga integration service and reads its
' flag before InicializarFiltros, which uses that flag to build the Cidasc client and to enable
' the period fields. On execute, an active integration sends all checked rows in one async call
' and matches each returned item back to its row. Otherwise each checked row goes through the
' Cidasc client one at a time. Either way the grid is recoloured green or red, StatusTransmissao
' is updated and every checkbox is cleared at the end.
Imports Mivorio.Empresarial.Dominio.Entidades.Cidasc
Imports System.Text
Imports Mivorio.Empresarial.Negocios.Dtos
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Repositorio
Imports Ninject
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Utilitarios.Enums
Imports Mivorio.Empresarial.Negocios.Servicos.Interfaces
Imports nMivorio.Tools
Imports nMivorio.Utils
Imports nMivorio.Utils.Extensions
Imports Mivorio.Empresarial.Enumerador

Public Class FrmTransmitirReceituarios

    Dim codigoAtual = 0
    ''' <summary>
    ''' Number of days subtracted from today to prefill the start of the search period.
    ''' </summary>
    Dim DiasPermitidosTransmissao = 15
    ''' <summary>
    ''' Set once in Load from the integration service. It decides which Cidasc constructor is used,
    ''' whether the period boxes are editable and which branch Trasmitir takes.
    ''' </summary>
    Private _isIntegracaoSigaAtiva = False

    ''' <summary>
    ''' Filled by Get_Permissao_Usuario in Load and closed in LiberarRecursos only when its State is
    ''' 1 (open).
    ''' </summary>
    Private tbPermissoes As ADODB.Recordset
    ''' <summary>
    ''' Built in InicializarFiltros. Pesquisar and the non-Siga branch of Trasmitir use it for
    ''' searching, transmitting, cancelling and re-login.
    ''' </summary>
    Private cidasc As Mivorio.Empresarial.Servico.Cidasc.Cidasc
    Private _integracaoSigaServico As IIntegracaoSigaServico

#Region "Funções"

    ''' <summary>
    ''' Each button takes a fixed index from the shared menu image list. Any failure, such as a
    ''' missing index, is reported through Trata_Erros instead of stopping Load.
    ''' </summary>
    Private Sub CarregarIconeBotoes()
        Try
            bar_Menu.ImageList = Variaveis.img_Menus
            btn_Ajuda.Image = Variaveis.img_Menus.Images(7)
            btn_Pesquisar.Image = Variaveis.img_Menus.Images(3)
            btn_Executar.Image = Variaveis.img_Menus.Images(20)
            btn_Sair.Image = Variaveis.img_Menus.Images(9)
            btn_Todos.Image = Variaveis.img_Menus.Images(58)
            btn_Nenhum.Image = Variaveis.img_Menus.Images(17)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Shortcuts act only when Shift is not held. F5 forwards to the lookup button paired with the
    ''' focused text box.
    ''' </summary>
    Private Sub ExecutarAcaoTeclaAtalho(ByVal KeyCode As System.Windows.Forms.Keys, ByVal Shift As Boolean)
        If Shift = False Then
            Select Case KeyCode
                ' Tecla Atalho Informações das Tabelas
                Case Variaveis.Cd_InfoTab
                    Call Informacao_Tabelas(Me, "", "")
                    Exit Sub

                    ' Tecla Atalho Pesquisar
                Case Variaveis.Cd_Pesquisar
                    Call Pesquisar()
                    Exit Sub

                    ' Tecla Atalho Sair
                Case Variaveis.Cd_Sair
                    Me.Close()
                    Exit Sub

                    ' Tecla Atalho Pesquisas Secundárias
                Case Keys.F5
                    ChamarPesquisasSecundariosDigitacao()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Runs from FormClosed. The recordset is closed before its reference is dropped, and then the
    ''' form itself is disposed.
    ''' </summary>
    Private Sub LiberarRecursos()
        If tbPermissoes.State = 1 Then tbPermissoes.Close()
        tbPermissoes = Nothing
        LiberarForm(Me)
    End Sub

    ''' <summary>
    ''' Clears the shared caller names and shows progress in the main form's status bar. DoEvents
    ''' lets the status text paint before Dispose runs.
    ''' </summary>
    Public Sub LiberarForm(ByVal Formulario As Form)
        Try

            Variaveis.frm_Nome = ""
            Variaveis.frm_Chamou = ""
            frm_Principal.st_Status.Text = "Liberando Módulo da Memória."
            Application.DoEvents()

            Formulario.Dispose()

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' The lookup button is found by name convention. With txtFilial focused, the search is for
    ''' "btnFilial" in all nested controls, and the first match is clicked. Nothing happens if no
    ''' control has that name.
    ''' </summary>
    Private Sub ChamarPesquisasSecundariosDigitacao()
        Dim objPesquisa As Control()
        If TypeOf ActiveControl Is TextBox Then
            'Remove txt e coloca btn para capturar botão
            objPesquisa = Controls.Find(ActiveControl.Name.Replace("txt", "btn"), True)
            If objPesquisa.Count > 0 Then CType(objPesquisa.First, Button).PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Takes an Object so both True and False can be passed, and converts it with CBool. A row is
    ''' checked only when selecting and its StatusTransmissao is 0. For example, with selecionar
    ''' True a row with status 1 is still set to False, so rows already sent can never be
    ''' bulk-selected.
    ''' </summary>
    Private Sub SelecionarTodos(Optional selecionar As Object = True)
        Try
            If dgvReceituarios.RowCount = 0 Then Return
            frm_Principal.st_Status.Text = "Aguarde... Marcando Registros."
            Application.DoEvents()
            For i = 0 To dgvReceituarios.RowCount - 1
                dgvReceituarios.Rows(i).Cells("X_TRANSMITIR").Value =
                    If(CBool(selecionar) AndAlso dgvReceituarios.Rows(i).Cells("StatusTransmissao").Value = 0,
                    selecionar, False)
            Next
            Application.DoEvents()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub


#End Region

#Region "Form Load"

    ''' <summary>
    ''' Order matters here: the service must be resolved and the Siga flag read before
    ''' InicializarFiltros, which reads that flag to choose the Cidasc constructor and to enable the
    ''' date fields.
    ''' </summary>
    Private Sub FrmTransmitirMovimentacoesAgrotoxicos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim tab As New nMivorio.TabOrder.TabOrderManager(Me)
        Try
            dgvReceituarios.Rows.Clear()
            tab.SetTabOrder(nMivorio.TabOrder.TabOrderManager.TabScheme.AcrossFirst)

            Call Get_Permissao_Usuario(tbPermissoes, Me)
            Call Dicas_BarraMenu(Me, bar_Menu)
            CarregarIconeBotoes()


            _integracaoSigaServico = IoC.Kernel.Get(Of IIntegracaoSigaServico)()
            VerificarIntegracaoSiga()

            Me.InicializarFiltros()

            ConfigurarGrid()

        Catch ex As LoginSenhaNaoCadastrado
            MsgBox(ex.Message, vbCritical, My.Application.Info.Title)
            BeginInvoke(New MethodInvoker(Sub() Me.Close()))
        Catch ex As Exception
            Call Trata_Erros($"{ex.Message}{vbNewLine}Natureza Do Evento: {System.Reflection.MethodBase.GetCurrentMethod().Name}", Me.Name)
        End Try
    End Sub

    Private Sub VerificarIntegracaoSiga()
        ' Only the Dados part of the service response is kept, so any errors carried by that
        ' response are not shown here.
        _isIntegracaoSigaAtiva = _integracaoSigaServico.IsIntegracaoConfigurada(Variaveis.Codigo_Filial).Dados
    End Sub

    ''' <summary>
    ''' The grid is configured again once the form is visible, repeating the widths set during Load.
    ''' </summary>
    Private Sub FrmTransmitirMovimentacoesAgrotoxicos_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ConfigurarGrid()
    End Sub

    ''' <summary>
    ''' Columns are looked up by name, so each of these names must exist in the grid's column set.
    ''' ReadOnly blocks direct edits, which is why the checkbox column is toggled in code by
    ''' CellContentClick.
    ''' </summary>
    Private Sub ConfigurarGrid()
        dgvReceituarios.AllowUserToAddRows = False
        dgvReceituarios.ReadOnly = True

        dgvReceituarios.Columns("CodigoLancamento").Width = 80
        dgvReceituarios.Columns("CodigoEmpresa").Width = 80
        dgvReceituarios.Columns("CodigoFilial").Width = 80
        dgvReceituarios.Columns("Registro").Width = 80
        dgvReceituarios.Columns("CreaSC").Width = 110
        dgvReceituarios.Columns("CodigoReceituario").Width = 80
        dgvReceituarios.Columns("DocumentoProdutor").Width = 130
    End Sub

    Private Sub InicializarFiltros()

        ' SQL Server FORMAT returns the latest transmission date for the current company and
        ' branch as a pt-br short date string. It is NULL when nothing has been transmitted yet.
        Dim query = "SELECT FORMAT(MAX(DT_TRANSMISSAO), 'd', 'pt-br') " &
                    $"FROM TBL_RECEITUARIOS_TRANSMITIDOS WHERE CD_EMPRESA = {Variaveis.Codigo_Empresa} AND CD_FILIAL = {Variaveis.Codigo_Filial}"

        Dim ultimaTransmissao As String = New RepositorioBase().BuscarPorQuery(Of String)(query)
        ' With the integration active the parameterless constructor is used; otherwise the client
        ' is bound to the current company and branch.
        Me.cidasc = If(_isIntegracaoSigaAtiva,
                       New Mivorio.Empresarial.Servico.Cidasc.Cidasc,
                       New Mivorio.Empresarial.Servico.Cidasc.Cidasc(Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial))

        ' The formatted text is parsed back with the current culture and rewritten as dd/MM/yyyy.
        ' An empty result leaves the box blank.
        Me.txtUltimaTransmissao.Text = If(Not String.IsNullOrEmpty(ultimaTransmissao), Date.Parse(ultimaTransmissao).ToString("dd/MM/yyyy"), "")

        Me.txtFilial.Text = Variaveis.Codigo_Filial
        ' For example, if today is the 20th and the constant is 15, the period starts on the 5th
        ' and ends today.
        Me.txtPeriodo.Text = Date.Now.AddDays(DiasPermitidosTransmissao * -1).ToShortDateString()
        Me.txtPeriodoFinal.Text = Date.Now.ToShortDateString()
        Me.txtUltimaTransmissao.Enabled = False
        ' The date range can be edited only when the integration is active; otherwise the
        ' prefilled 15-day window is used as is.
        Me.txtPeriodo.Enabled = _isIntegracaoSigaAtiva
        Me.lbPeriodoIntervalo.Enabled = _isIntegracaoSigaAtiva
        Me.txtPeriodoFinal.Enabled = _isIntegracaoSigaAtiva
        Me.txtFilial.Text = Variaveis.Codigo_Filial

        ' If the index was not already 0, this raises SelectedIndexChanged, which runs Pesquisar,
        ' so the grid can be filled during Load.
        Me.cmbTipoExportacao.SelectedIndex = 0
    End Sub

#End Region

#Region "Funções e Sub-Rotinas"

    Private Sub FrmTransmitirMovimentacoesAgrotoxicos_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ExecutarAcaoTeclaAtalho(e.KeyCode, e.Shift)
    End Sub

    Private Sub FrmTransmitirMovimentacoesAgrotoxicos_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Call Enter_Tab(Me, e)
    End Sub

    Private Sub FrmTransmitirMovimentacoesAgrotoxicos_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        LiberarRecursos()
    End Sub

    ''' <summary>
    ''' Searches only when the branch field passes validation. Index 0 asks for records to transmit
    ''' and any other index asks for records to cancel. The result is wrapped in a BindingList
    ''' inside a BindingSource so the grid binds to it. Loading_Fim is in Finally so the loading
    ''' indicator always closes, even on error.
    ''' </summary>
    Private Sub Pesquisar()
        If ValidaPesquisa() Then
            Try
                Call Loading_Inicia()
                Me.rtxtErroResponse.Clear()

                Dim tipoExportacao = If(cmbTipoExportacao.SelectedIndex = 0, CidascTipoExportacao.Transmitir, CidascTipoExportacao.Cancelar)

                Dim receituarios = cidasc.BuscarReceituarios(ObterParametrosPesquisa(), tipoExportacao)
                Dim receituariosOrdenados = New ComponentModel.BindingList(Of Receituario)(receituarios)

                dgvReceituarios.DataSource = New BindingSource(receituariosOrdenados, Nothing)
            Catch ex As Exception
                Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
            Finally
                Call Loading_Fim()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns a WHERE clause, not a full query. For example, company 1, branch "3" and receituário
    ''' "12" with no period give "WHERE CD_EMPRESA = 1", "AND CD_FILIAL = '3'" and "AND
    ''' CD_RECEITUARIO = 12" on separate lines.
    ''' </summary>
    Private Function ObterParametrosPesquisa() As String
        Dim sql As New StringBuilder

        sql.AppendLine($"WHERE CD_EMPRESA = {Variaveis.Codigo_Empresa}")

        ' The emission-date range applies only in transmit mode. Cancel searches ignore the period
        ' boxes.
        If Me.cmbTipoExportacao.SelectedIndex = 0 AndAlso Not String.IsNullOrWhiteSpace(Me.txtPeriodo.Text) Then
            sql.Append($"AND DT_EMISSAO BETWEEN '{DateMivorio.FormatarDataUniversal(Me.txtPeriodo.Text)}' AND '{DateMivorio.FormatarDataUniversal(Me.txtPeriodoFinal.Text)}'")
        End If

        ' The branch is quoted as text, and any single quote typed into it is doubled.
        If Not String.IsNullOrWhiteSpace(Me.txtFilial.Text) Then sql.AppendLine($"AND CD_FILIAL = '{txtFilial.Text.Replace("'", "''")}'")


        ' Val reads only the leading number, so "12a" becomes 12 and "abc" becomes 0.
        If Not String.IsNullOrWhiteSpace(Me.txtNumeroReceituario.Text) Then sql.AppendLine($"AND CD_RECEITUARIO = {CLng(Val(txtNumeroReceituario.Text))}")

        If Not String.IsNullOrWhiteSpace(Me.txtResponsavelTecnico.Text) Then sql.AppendLine($"AND CD_RESPTECNICO = {CLng(Val(txtResponsavelTecnico.Text))}")

        ' Passing Nothing as the event args refreshes lblFilial and the error provider without
        ' setting e.Cancel, because the handler checks e for Nothing first.
        txtFilial_Validating(Me.txtFilial, Nothing)

        Return sql.ToString
    End Function

    Private Sub btnFilial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilial.Click
        Try
            ' Records this form as the caller so the shared branch lookup knows where to return
            ' its result.
            Variaveis.frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqFilial, "frm_Filial", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub CheckProviders()
        ' An empty branch sets the error; any other text clears it, even text that is not a valid
        ' branch.
        Provider_Erro(ErrorProvider, txtFilial, If(txtFilial.Text = String.Empty, "Campo obrigatório", ""))
    End Sub

    Private Function ValidaPesquisa() As Boolean
        CheckProviders()

        ' Any control still holding an ErrorProvider message blocks the search and moves focus to
        ' the first control in error.
        If Verifica_ErrorProvider(Me, ErrorProvider) = True Then
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
            Call Seta_Foco_Erro(ErrorProvider, Me)
            Return False
        End If

        Return True
    End Function

    Private Sub txtFilial_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) _
        Handles txtFilial.Validating
        Try
            If txtFilial.Text = "" Then
                Call Provider_Erro(ErrorProvider, txtFilial, "Código da Filial é Obrigatório.")
                Exit Sub
            End If

            ' Text equal to the shared Variaveis.txt_DescCampo value is left without lookup or
            ' error change.
            If txtFilial.Text = Variaveis.txt_DescCampo Then Exit Sub

            If IsNumeric(txtFilial.Text) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Filial."
                Application.DoEvents()
                Dim Descricao As String

                Descricao =
                    retornarValorConsulta(Of String)(
                        "SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & txtFilial.Text, Nothing,
                        False)

                ' An empty description means no branch has this code. When called as a real
                ' Validating event, focus is kept in the box by cancelling.
                If Descricao = "" Then
                    Call Provider_Erro(ErrorProvider, txtFilial, "Nenhuma Filial com este Código")
                    If e IsNot Nothing Then e.Cancel = True
                Else
                    lblFilial.Text = Descricao
                    Call Provider_Erro(ErrorProvider, txtFilial, "")
                End If
            Else
                lblFilial.Text = ""
                Call Provider_Erro(ErrorProvider, txtFilial, "Código da Filial é Obrigatório.")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
        ' Whatever happened above, an empty box is refilled with the logged-in branch code.
        If txtFilial.Text = String.Empty Then
            txtFilial.Text = Variaveis.Codigo_Filial
        End If
    End Sub

    Private Sub SomenteNumeros_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles txtNumeroReceituario.KeyPress, txtResponsavelTecnico.KeyPress, txtFilial.KeyPress, txtPeriodoFinal.KeyPress, txtPeriodo.KeyPress

        ' Every typed character of these five boxes is passed through Numeros by its character
        ' code, and the returned code replaces the keystroke.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub


    Private Sub Periodo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPeriodo.Validating
        Call ValidarDataInformada(txtPeriodo)
    End Sub

    Private Sub PeriodoFinal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPeriodoFinal.Validating
        Call ValidarDataInformada(txtPeriodoFinal)
    End Sub

    ''' <summary>
    ''' The previous error is cleared first, and a blank date is accepted as is. Only non-empty text
    ''' is passed to Format_Data.
    ''' </summary>
    Private Sub ValidarDataInformada(ByVal dataTextBox As TextBox)
        Call Provider_Erro(ErrorProvider, dataTextBox, "")
        If String.IsNullOrWhiteSpace(dataTextBox.Text) Then Return

        Call Format_Data(dataTextBox, dataTextBox.Text)
    End Sub

    Private Sub dgvReceituarios_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvReceituarios.CellContentClick
        ' Because the grid is read-only, the checkbox is toggled here. Only rows with
        ' StatusTransmissao 0 can change. A cell equal to vbFalse maps to 0, then False, and is
        ' flipped to True; any other value maps to 1, then True, and is flipped to False.
        If (Me.dgvReceituarios.Columns(e.ColumnIndex).Name = "X_TRANSMITIR") Then
            If dgvReceituarios.CurrentRow.Cells("StatusTransmissao").Value = 0 Then
                dgvReceituarios.CurrentRow.Cells("X_TRANSMITIR").Value = Not CBool(If(dgvReceituarios.CurrentRow.Cells("X_TRANSMITIR")?.Value = vbFalse, 0, 1))
            End If
        End If
    End Sub

#End Region

#Region "Transmissão"

    Private Sub btn_Todos_Click(sender As Object, e As EventArgs) Handles btn_Todos.Click
        SelecionarTodos(True)
    End Sub

    Private Sub btn_Nenhum_Click(sender As Object, e As EventArgs) Handles btn_Nenhum.Click
        SelecionarTodos(False)
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Me.Pesquisar()
    End Sub

    ''' <summary>
    ''' Each checked row becomes one DTO built from its launch code, receituário number, material
    ''' code and origin, with the origin text turned into the enum.
    ''' </summary>
    Private Function ObterRegistrosSelecionadosIntegracaoSiga() As List(Of ReceituarioAgronomicoSigaEnvioNotaFiscalDto)
        Return ObterRegistrosSelecionadosGrid().ConvertAll(Function(linha) New ReceituarioAgronomicoSigaEnvioNotaFiscalDto(
                                                                      CInt(linha.Cells("CodigoLancamento").Value),
                                                                      CLng(linha.Cells("NumeroReceituario").Value),
                                                                      CInt(linha.Cells("CodigoMaterial").Value),
                                                                      ObterOrigemLancamento(CStr(linha.Cells("OrigemLancamento").Value))
                                                                      ))
    End Function

    Private Function ObterOrigemLancamento(origem As String) As EOrigemNotaFiscalIntegracaoReceituario
        ' The origin cell holds the enum's description text, not its name or number, and the value
        ' is found by matching that description.
        Return UtilitarioEnumerador.BuscarValorEnumDescricao(Of EOrigemNotaFiscalIntegracaoReceituario)(origem)
    End Function


    Private Sub AtualizarGridIntegracaoSiga(resposta As ServicoResposta(Of List(Of IntegracaoSigaRetornoDto)))
        ' A failed response shows all its error messages, but the grid is still walked because
        ' Dados may carry results for individual items.
        If Not resposta.IsSucesso Then
            MsgBox(String.Join(vbNewLine, resposta.Erros.ConvertAll(Function(x) x.MensagemErro)), vbExclamation, My.Application.Info.Title)
        End If

        For Each linha As DataGridViewRow In dgvReceituarios.Rows
            Dim codigoLancamentoLinha = linha.Cells("CodigoLancamento").Value.ToString.ToLongNew
            Dim codigoMaterialLinha = linha.Cells("CodigoMaterial").Value.ToString.ToLongNew
            Dim origemLinha = ObterOrigemLancamento(CStr(linha.Cells("OrigemLancamento").Value))

            ' A row matches a result only when launch code, material code and origin are all
            ' equal. When Dados is Nothing no row matches and none is changed.
            Dim resultadoItem = resposta.Dados?.FirstOrDefault(Function(x) x.CodigoLancamento = codigoLancamentoLinha AndAlso
                                                                            x.CodigoMaterial = codigoMaterialLinha AndAlso
                                                                            x.Origem = origemLinha)

            If resultadoItem IsNot Nothing Then
                ' A successful item gets status 1, which keeps it from being checked again by
                ' SelecionarTodos or by clicking.
                linha.Cells("StatusTransmissao").Value = If(resultadoItem.IsSucesso, 1, 0)
                linha.Cells("responseError").Value = resultadoItem.MensagemErro
                linha.DefaultCellStyle.BackColor = If(resultadoItem.IsSucesso, Color.Green, Color.Red)
                ' Each match replaces the box text, so after the loop it shows the message of the
                ' last matched row.
                rtxtErroResponse.Text = resultadoItem.MensagemErro + vbNewLine
            End If
        Next
    End Sub

    Private Function ObterRegistrosSelecionadosGrid() As List(Of DataGridViewRow)
        ' Only rows whose checkbox cell converts to True are returned, in grid order.
        Return Me.dgvReceituarios.Rows.
            Cast(Of DataGridViewRow).
            Where(Function(r)
                      Return Not r.IsNewRow AndAlso
                      CBool(r.Cells("X_TRANSMITIR").Value)
                  End Function).
            ToList
    End Function

    Private Sub Exportado(ByVal retorno As ResponseCidasc, ByRef row As DataGridViewRow)
        ' Success means the service returned a non-empty Codigo, or its first message is exactly
        ' the deletion text returned by a cancel.
        If Not String.IsNullOrEmpty(retorno?.Codigo) OrElse
            retorno?.Mensagem(0) = "Registro Excluido Com Sucesso" Then

            Me.dgvReceituarios.Rows.Item(row.Index).Cells("responseError").Value = "Registro Transmitido com Sucesso."
            ' Only success sets status 1. A failure leaves the status as it was and stores the
            ' joined service messages instead.
            Me.dgvReceituarios.Rows.Item(row.Index).Cells("StatusTransmissao").Value = 1
            rtxtErroResponse.Text = Me.dgvReceituarios.Rows.Item(row.Index).Cells("responseError").Value
            row.DefaultCellStyle.BackColor = Color.Green
        Else
            Me.dgvReceituarios.Rows.Item(row.Index).Cells("responseError").Value = Me.ObterErroResponse(retorno)
            rtxtErroResponse.Text = Me.dgvReceituarios.Rows.Item(row.Index).Cells("responseError").Value
            row.DefaultCellStyle.BackColor = Color.Red
        End If
    End Sub

    Private Function ExportarReceituario(ByVal lancamento As Integer,
                                         ByVal numeroReceita As Long,
                                         ByVal material As Integer,
                                         ByVal origem As String) As ResponseCidasc

        ' Transmitting sends the material code; cancelling identifies the record without it.
        If Me.cmbTipoExportacao.SelectedIndex = 0 Then
            Return cidasc.TransmitirReceituario(Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial, lancamento, numeroReceita, material, Variaveis.Codigo_Usuario, origem)
        Else
            Return cidasc.CancelarReceituario(Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial, lancamento, numeroReceita, Variaveis.Codigo_Usuario, origem)
        End If

    End Function

    Private Function ObterErroResponse(ByVal retorno As ResponseCidasc) As String
        ' Each message is followed by a newline, so ["A", "B"] becomes "A" newline "B" newline.
        Return String.Join(String.Empty, retorno.Mensagem.Select(Function(x) x + vbNewLine))
    End Function

#End Region

    Private Sub btnResponsavelTecnico_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnResponsavelTecnico.Click
        ChamarFormularioPesquisaReponsavelTecnico()

        ' The code is reset to 0 before the dialog opens, so a positive value means the user
        ' picked an entry. The description label is then filled from TBL_ENTIDADES.
        If Variaveis.Codigo_Pesquisado > 0 Then
            txtResponsavelTecnico.Text = Variaveis.Codigo_Pesquisado
            Call BuscaNomePesquisaSecundaria(txtResponsavelTecnico.Text, "TBL_ENTIDADES", lblResponsavelTecnico,
                                             txtResponsavelTecnico, "DS_ENTIDADE", "CD_ENTIDADE", "", True)
        End If
    End Sub

    Private Sub ChamarFormularioPesquisaReponsavelTecnico()
        Variaveis.frm_Nome = Me.Name

        ' Reset so a value left over from an earlier lookup is not taken as this dialog's
        ' selection.
        Variaveis.Codigo_Pesquisado = 0

        Dim SQL As New System.Text.StringBuilder

        SQL.AppendLine("SELECT TBL_ENTIDADES.CD_ENTIDADE,")
        SQL.AppendLine("       DS_ENTIDADE,")
        SQL.AppendLine("       NR_CREA,")
        SQL.AppendLine("       NR_CPFCNPJ")
        SQL.AppendLine("FROM TBL_ENTIDADES")

        Dim parametrosPesquisa As New ParametrosPesquisa

        parametrosPesquisa.tituloFormulario = "Pesquisa Responsável Técnico"

        parametrosPesquisa.AdicionarColunaGrid("Código", "CD_ENTIDADE", False, 80, True, False, DataGridViewContentAlignment.NotSet)
        parametrosPesquisa.AdicionarColunaGrid("Entidade", "DS_ENTIDADE", True, 200, True, True, DataGridViewContentAlignment.NotSet)
        parametrosPesquisa.AdicionarColunaGrid("CREA", "NR_CREA", False, 200, False, False, DataGridViewContentAlignment.NotSet)
        parametrosPesquisa.AdicionarColunaGrid("CPF/CNPJ", "NR_CPFCNPJ", False, 200, False, False, DataGridViewContentAlignment.NotSet)

        parametrosPesquisa.tabelaPesquisa = "TBL_ENTIDADES"
        ' Lists only employees whose branch list is empty, or contains the current branch. The
        ' stored list has its spaces removed and is wrapped in semicolons, so "1; 3" becomes
        ' ";1;3;" and matches ";3;" for branch 3 but not for branch 13.
        parametrosPesquisa.filtroSqlPesquisa =
            $"(X_FUNCIONARIO = 1) AND (DS_FILIAL_ENTIDADE IS NULL OR DS_FILIAL_ENTIDADE LIKE '' OR (';' + REPLACE(DS_FILIAL_ENTIDADE, ' ', '') + ';') LIKE '%;{Variaveis.Codigo_Filial};%')"
        parametrosPesquisa.sqlPesquisa = SQL.ToString

        Dim frmPesquisa = New frmPesquisaPadraoPraticagem(parametrosPesquisa)
        SQL = Nothing
        frmPesquisa.ShowDialog()
    End Sub

    Private Sub dgvReceituarios_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvReceituarios.RowEnter
        ' Shows the stored result message of the row being entered, or clears the box when there
        ' is none.
        If e.RowIndex >= 0 Then rtxtErroResponse.Text = dgvReceituarios.Rows(e.RowIndex).Cells("responseError").Value?.ToString
    End Sub

    Private Sub cmbTipoExportacao_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTipoExportacao.SelectedIndexChanged
        ' Changing between transmit and cancel reruns the search, because each mode asks for
        ' different records and only transmit uses the period filter.
        Pesquisar()
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Close()
    End Sub

    ''' <summary>
    ''' Transmits or cancels every checked row. With the integration active, all checked rows go in
    ''' one async call and the grid is updated from the per-item results. Otherwise each row is sent
    ''' separately through the Cidasc client.
    ''' </summary>
    Private Async Function Trasmitir() As Task
        Try
            Call Loading_Inicia()

            dgvReceituarios.ClearSelection() ' Limpa as linhas selecionadas para remover o destaque do background

            If _isIntegracaoSigaAtiva Then
                If cmbTipoExportacao.SelectedIndex = 0 Then
                    Dim respostaTransmitir = Await TransmitirReceituariosSiga()
                    AtualizarGridIntegracaoSiga(respostaTransmitir)
                ElseIf cmbTipoExportacao.SelectedIndex = 1 Then
                    Dim respostaCancelar = Await CancelarReceituariosSiga()
                    AtualizarGridIntegracaoSiga(respostaCancelar)
                Else
                    ' Reached only for a combo index other than 0 or 1. The index is converted to
                    ' the export type to show its description.
                    MsgBox($"Tipo de exportação '{cmbTipoExportacao.SelectedIndex.ToEnum(Of CidascTipoExportacao)(Nothing).GetEnumDescription}', não disponível!", vbExclamation, My.Application.Info.Title)
                End If

            Else
                For Each linha As DataGridViewRow In dgvReceituarios.Rows
                    If (Not linha.IsNewRow AndAlso CBool(linha.Cells("X_TRANSMITIR").Value)) Then
                        Try
                            ' An empty Crea value is raised as an error so the generic handler
                            ' below marks only this row red.
                            If linha.Cells("CreaSC").Value = String.Empty Then Throw New Exception("O campo Crea deve ser informado.")

                            Exportado(ExportarReceituario(CInt(linha.Cells("CodigoLancamento").Value),
                                                      CLng(linha.Cells("NumeroReceituario").Value),
                                                      CInt(linha.Cells("CodigoMaterial").Value),
                                                      CStr(linha.Cells("OrigemLancamento").Value)), linha)
                        Catch ex As UsuarioNaoAutenticado
                            cidasc.Login()
                            Exportado(ExportarReceituario(CInt(linha.Cells("CodigoLancamento").Value),
                                                      CLng(linha.Cells("NumeroReceituario").Value),
                                                      CInt(linha.Cells("CodigoMaterial").Value),
                                                      CStr(linha.Cells("OrigemLancamento").Value)), linha)
                        Catch ex As LoginSenhaNaoCadastrado
                            ' Missing credentials stop the loop for all remaining rows. The outer
                            ' Finally still clears the checkboxes and ends the loading indicator.
                            MsgBox(ex.Message, vbCritical, My.Application.Info.Title)
                            Exit Function
                        Catch ex As Exception
                            dgvReceituarios.Rows(linha.Index).Cells("responseError").Value = ex.Message
                            linha.DefaultCellStyle.BackColor = Color.Red
                        End Try
                    End If
                Next
            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbCritical, My.Application.Info.Title)
        Finally
            ' Every run ends with all rows unchecked, whatever the outcome.
            SelecionarTodos(False)
            Call Loading_Fim()
        End Try
    End Function

    Private Async Function TransmitirReceituariosSiga() As Task(Of ServicoResposta(Of List(Of IntegracaoSigaRetornoDto)))
        Dim registrosSelecionados As List(Of ReceituarioAgronomicoSigaEnvioNotaFiscalDto) = ObterRegistrosSelecionadosIntegracaoSiga()
        ' The branch is read from the filter box, not from the logged-in branch, together with the
        ' current company and user.
        Dim respostaTransmitirSiga = Await _integracaoSigaServico.CadastrarReceituariosAgronomicoApiAsync(
                                         New CadastrarReceituariosAgronomicoSigaEnvioDto(
                                         Variaveis.Codigo_Empresa, txtFilial.Text.ToInt, Variaveis.Codigo_Usuario, registrosSelecionados))

        Return respostaTransmitirSiga
    End Function

    Private Async Function CancelarReceituariosSiga() As Task(Of ServicoResposta(Of List(Of IntegracaoSigaRetornoDto)))
        Dim dadosCancelar As List(Of ReceituarioAgronomicoSigaEnvioNotaFiscalDto) = ObterRegistrosSelecionadosIntegracaoSiga()
        ' Unlike transmission, the cancel request carries no user code.
        Dim respostaCancelarSiga = Await _integracaoSigaServico.CancelarReceituariosAgronomicosApiAsync(
                                         New CancelarReceituarioAgronomicoSigaEnvioDto(
                                         Variaveis.Codigo_Empresa, txtFilial.Text.ToInt, dadosCancelar))

        Return respostaCancelarSiga
    End Function

    ''' <summary>
    ''' Async Sub is the form an event handler needs here. Awaiting keeps the UI thread free while
    ''' the async service calls run.
    ''' </summary>
    Private Async Sub btn_Executar_Click(sender As Object, e As EventArgs) Handles btn_Executar.Click
        Await Trasmitir()
    End Sub

End Class

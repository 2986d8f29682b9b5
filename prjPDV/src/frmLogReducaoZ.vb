' A form that lists the Redução Z records of one company, branch and printer and lets the user
' transmit a pending one. Searches are driven by the date boxes, the number box, the status combo,
' the search button and a shortcut key; each one goes through PesquisarReducaoZ, which validates
' the fields, asks PdvRepositorio for the records and rebinds the grid. Validation marks the
' fields through frm_Principal.ErrorProvider. After a transmission through frm_Principal, the
' status combo is moved to match the result, and the grid is searched again.
Imports System.ComponentModel
Imports System.Threading
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Entities.PDV
Imports Mivorio.Empresarial.Repositorio.PDV

Public Class frmLogReducaoZ
    Private ReadOnly _repositorioPdv As PdvRepositorio
    ''' <summary>
    ''' Declared As Object, so the Integer codes from the constructor are boxed and passed to
    ''' ObterTodasReducoesZ without conversion.
    ''' </summary>
    Private ReadOnly _codigoEmpresa, _codigoFilial, _codigoImpressora As Object

    Public Sub New(ByVal codigoEmpresa As Integer, codigoFilial As Integer, ByVal codigoImpressora As Integer)

        InitializeComponent()
        Me.ShowInTaskbar = False
        Me.MinimizeBox = False
        Me.AutoScroll = False
        Me.KeyPreview = True
        Me.WindowState = FormWindowState.Maximized

        Try
            Call Dicas_BarraMenu(Me, tsBarraMenu)
            Call Carrega_Configuracoes_Formulario(Me)
            CarregarIconeBotoes()

            ' The repository and the codes are assigned inside the Try, after the menu and icon
            ' helpers. If one of those helpers throws, these fields stay Nothing.
            _repositorioPdv = New PdvRepositorio(RepositorioBaseEmpresarial.ObterInstancia())
            _codigoEmpresa = codigoEmpresa
            _codigoFilial = codigoFilial
            _codigoImpressora = codigoImpressora

        Catch Erro As Exception
            Call Trata_Erros(String.Format("{0}{1}Natureza Do Evento: {2}", Erro.Message, vbNewLine, System.Reflection.MethodBase.GetCurrentMethod().Name), Me.Name)
        End Try
    End Sub

    Private Sub txtDtReducaoZ_Validating(sender As Object, e As CancelEventArgs) Handles txtDtReducaoZInicial.Validating
        ValidarDataInicialReducaoZ()
    End Sub

    Private Sub txtDtReducaoZ_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDtReducaoZInicial.KeyPress
        ' The typed character is replaced by whatever Numeros returns for its character code, so
        ' that function alone decides which keys reach the box.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txtNrReducaoZ_Validating(sender As Object, e As CancelEventArgs) Handles txtNrReducaoZ.Validating
        ValidarNumeroReducaoZ()
    End Sub

    Private Sub txtNrReducaoZ_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNrReducaoZ.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub btnFechar_Click(sender As Object, e As EventArgs) Handles btnFechar.Click
        Close()
    End Sub

    Private Sub frmLogReducaoZ_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ExecutarAcaoTeclaAtalho(e.KeyCode, e.Shift)
    End Sub

    Private Sub frmLogReducaoZ_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        Enter_Tab(Me, e)
    End Sub

    Private Sub txtNrReducaoZ_KeyDown(sender As Object, e As KeyEventArgs) Handles txtNrReducaoZ.KeyDown
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Tab Then
            ' ValidarDataFinalReducaoZ also validates the initial date, so one call checks both
            ' ends of the range before searching.
            If ValidarDataFinalReducaoZ() Then
                PesquisarReducaoZ()
            End If
        End If
    End Sub

    Private Sub txtDtReducaoZFinal_Validating(sender As Object, e As CancelEventArgs) Handles txtDtReducaoZFinal.Validating
        ValidarDataFinalReducaoZ()
    End Sub

    ''' <summary>
    ''' Handles the final date box, not the number box. Pressing Enter or Tab there runs the same
    ''' validate-then-search as the number box does.
    ''' </summary>
    Private Sub txtNrReducaoFinallZ_KeyDown(sender As Object, e As KeyEventArgs) Handles txtDtReducaoZFinal.KeyDown
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Tab Then
            If ValidarDataFinalReducaoZ() Then
                PesquisarReducaoZ()
            End If
        End If
    End Sub

    Private Sub cmbStatus_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbStatus.SelectedIndexChanged
        ' This also fires when InformarStatusTransmissao sets SelectedIndex in code, so a
        ' transmission result triggers a search by itself whenever the index actually changes.
        LimparErros()
        PesquisarReducaoZ()
    End Sub

    Private Sub btnPesquisar_Click(sender As Object, e As EventArgs) Handles btnPesquisar.Click
        PesquisarReducaoZ()
    End Sub

    Private Sub dgvLogReducaoZ_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvLogReducaoZ.CellContentClick
        Try
            If TypeOf dgvLogReducaoZ.Columns(e.ColumnIndex) Is DataGridViewButtonColumn Then
                ' The rest of the handler runs only for clicks on the button column named
                ' Transmitir. Clicks on other cells do nothing.
                If dgvLogReducaoZ.Columns(e.ColumnIndex).Name Is "Transmitir" Then

                    If Not dgvLogReducaoZ.CurrentRow.Cells("Transmitida").Value Then
                        ' vbDefaultButton2 makes No the default, so pressing Enter on the prompt
                        ' cancels the transmission.
                        If MsgBox("Confirma transmissão da Redução Z código " & dgvLogReducaoZ.CurrentRow.Cells("Codigo").Value & "?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then
                            Return
                        End If

                        Dim statusTransmissao As String = frm_Principal.EnviarReducaoZFisco(False, dgvLogReducaoZ.CurrentRow.Cells("Codigo").Value)
                        ' The error description is read from the row before the grid is refreshed,
                        ' so it is the value from before this transmission.
                        Dim descricaoTransmissao As Object = dgvLogReducaoZ.CurrentRow.Cells("DescricaoErroTransmissao").Value

                        ' Any non-numeric result, for example an empty string, becomes 0.
                        ' InformarStatusTransmissao then converts it to Integer and treats it as a
                        ' failure, because only 1 counts as success.
                        If Not IsNumeric(statusTransmissao) Then
                            statusTransmissao = 0
                        End If

                        InformarStatusTransmissao(statusTransmissao, descricaoTransmissao)
                        ' Re-runs the search so the grid shows the new Transmitida and status
                        ' values, even when changing the combo index already caused a search.
                        PesquisarReducaoZ()

                    Else
                        MsgBox("Redução Z já foi transmitida", vbExclamation, My.Application.Info.Title)
                    End If

                    LimparErros()

                End If
            End If

        Catch Erro As Exception
            Call Trata_Erros(Erro.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#Region " Procedures e Funções "

    Private Sub CarregarIconeBotoes()
        'Botão Pesquisar
        btnPesquisar.Image = frm_Principal.img_Menus.Images(3)
        'Botão Fechar
        btnFechar.Image = frm_Principal.img_Menus.Images(9)
    End Sub

    Private Function ValidarDataInicialReducaoZ() As Boolean
        Try
            If String.IsNullOrEmpty(Trim(txtDtReducaoZInicial.Text)) Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txtDtReducaoZInicial, "A data inicial da Redução Z é obrigatória.")
                ' Return Nothing in a Boolean function yields False, and so does falling out
                ' through the Catch. Every failure path therefore reads as "invalid" to callers.
                Return Nothing
            End If

            ' Format_Data reports an unparsable date by returning the string "False". It is given
            ' the TextBox itself, so it can act on the box directly.
            If Format_Data(txtDtReducaoZInicial, txtDtReducaoZInicial.Text) = "False" Then
                Return Nothing
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txtDtReducaoZInicial, "")
                Call Provider_Erro(frm_Principal.ErrorProvider, txtDtReducaoZFinal, "")

                If String.IsNullOrEmpty(Trim(txtDtReducaoZFinal.Text)) Then
                    ' An empty final date is filled with the initial date. For example, an initial
                    ' date of 10/05 with a blank final date searches the single day 10/05.
                    txtDtReducaoZFinal.Text = txtDtReducaoZInicial.Text
                End If

                Return True
            End If

        Catch Erro As Exception
            Call Trata_Erros(Erro.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Function

    Private Function ValidarDataFinalReducaoZ() As Boolean
        Try
            If String.IsNullOrEmpty(Trim(txtDtReducaoZFinal.Text)) Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txtDtReducaoZFinal, "A data final da Redução Z é obrigatória.")
                Return Nothing
            End If

            If Format_Data(txtDtReducaoZFinal, txtDtReducaoZFinal.Text) = "False" Then
                Return Nothing
            End If

            ' Runs only after the final date is known to be non-empty and well formed. This call
            ' clears the error marks on both boxes, and the comparison below may set the final
            ' box's mark again.
            If Not ValidarDataInicialReducaoZ() Then
                Return Nothing
            End If

            ' Only a strictly earlier final date is rejected, so equal dates pass. For example,
            ' initial 10/05 and final 09/05 fail; 10/05 and 10/05 pass.
            If CDate(txtDtReducaoZFinal.Text) < CDate(txtDtReducaoZInicial.Text) Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txtDtReducaoZFinal, "A data final da redução deve ser maior que a data inicial.")
                Return Nothing
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txtDtReducaoZInicial, "")
                Call Provider_Erro(frm_Principal.ErrorProvider, txtDtReducaoZFinal, "")
            End If

            Return True

        Catch Erro As Exception
            Call Trata_Erros(Erro.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Function

    Private Sub ValidarNumeroReducaoZ()
        If String.IsNullOrEmpty(Trim(txtNrReducaoZ.Text)) Then Return
    End Sub

    Private Sub ExecutarAcaoTeclaAtalho(ByVal KeyCode As Keys, ByVal Shift As Boolean)
        ' Shift combinations are ignored entirely, so Shift plus the search or exit key does
        ' nothing.
        If Shift Then Return

        Select Case KeyCode
            Case Cd_Pesquisar
                If ValidarDataFinalReducaoZ() Then
                    Call PesquisarReducaoZ()
                End If
            ' Escape is also handled in Enter_Tab through KeyPress. Because KeyPreview is set,
            ' this KeyDown path closes the form first.
            Case Cd_Sair, Keys.Escape
                Me.Close()
            Case Else
        End Select
    End Sub

    Private Sub PesquisarReducaoZ()
        ' The search starts from an empty list, so a failed validation still clears the grid
        ' rather than leaving stale rows.
        Dim reducoesZ = New List(Of ReducaoZ)

        Dim camposValidos As Boolean = ValidarCampos()

        If camposValidos Then
            reducoesZ = _repositorioPdv.ObterTodasReducoesZ(
                CDate(txtDtReducaoZInicial.Text),
                CDate(txtDtReducaoZFinal.Text),
                If(String.IsNullOrEmpty(txtNrReducaoZ.Text), Nothing, txtNrReducaoZ.Text),
                _codigoEmpresa, _codigoFilial, _codigoImpressora, cmbStatus.Text)
        End If

        AtualizarGrid(reducoesZ)

        ' When validation fails no search ran and the error marks already tell the user why, so
        ' no message is shown.
        If reducoesZ.Count = 0 AndAlso camposValidos Then
            MsgBox("Nenhuma redução Z encontrada.", vbInformation, My.Application.Info.Title)
        End If
    End Sub

    Private Function ValidarCampos() As Boolean
        ' AndAlso stops at the first failure. With no status chosen, the date boxes are not
        ' checked or marked. The initial date is validated twice here, once directly and once
        ' inside ValidarDataFinalReducaoZ.
        If ValidarStatus() AndAlso ValidarDataInicialReducaoZ() AndAlso ValidarDataFinalReducaoZ() Then Return True

        Return False
    End Function

    Private Function ValidarStatus() As Boolean
        ' Index 0 is treated as "no status chosen", so the first combo entry can never be used as
        ' a filter.
        If cmbStatus.SelectedIndex = 0 Then
            Call Provider_Erro(frm_Principal.ErrorProvider, cmbStatus, "Deve-se selecionar um status.")
            Return False
        Else
            Call Provider_Erro(frm_Principal.ErrorProvider, cmbStatus, "")
        End If

        Return True
    End Function

    Private Sub AtualizarGrid(reducoesZ As List(Of ReducaoZ))
        ' Nothing entries are dropped, and the remaining records are ordered newest DataReducaoZ
        ' first before they are bound.
        Dim reducoesZBindingList As BindingList(Of ReducaoZ) = New BindingList(Of ReducaoZ)(
                reducoesZ.Where(Function(x) x IsNot Nothing).OrderByDescending(Function(x) x.DataReducaoZ).ToList())
        Dim bsListaReducoesZ As BindingSource = New BindingSource(reducoesZBindingList, Nothing)

        bsListaReducoesZ.MoveFirst()
        dgvLogReducaoZ.DataSource = bsListaReducoesZ

        'coloca o status em cada uma das linhas.
        For Each linha As DataGridViewRow In dgvLogReducaoZ.Rows
            If linha.Cells("Transmitida").Value Then
                linha.Cells("Status").Value = "Sucesso"
            ElseIf Not linha.Cells("Transmitida").Value AndAlso
                linha.Cells("DescricaoErroTransmissao").Value IsNot Nothing Then
                linha.Cells("Status").Value = "Erro"
            ElseIf Not linha.Cells("Transmitida").Value AndAlso
                linha.Cells("DescricaoErroTransmissao").Value Is Nothing Then
                linha.Cells("Status").Value = "Pendente"
            End If
        Next
    End Sub

    ''' <summary>
    ''' Converte Enter em TAB
    ''' </summary>
    Public Sub Enter_Tab(ByVal Formulario As Form, ByVal e As KeyPressEventArgs)
        Try
            'Converte Enter em TAB
            If e.KeyChar = Convert.ToChar(Keys.Enter) OrElse e.KeyChar = Convert.ToChar(Keys.Tab) Then
                e.Handled = True
                ' The Enter or Tab keystroke is suppressed and a real Tab is sent to move focus.
                ' Thread.Sleep then blocks the UI thread for 100 ms.
                SendKeys.Send("{TAB}")
                Thread.Sleep(100)
            End If

            'Fecha o Formulário
            If e.KeyChar = Convert.ToChar(Keys.Escape) Then
                e.Handled = True
                Formulario.Close()
            End If
        Catch Erro As Exception
            ' Errors are reported with an empty form name, because the target form is a parameter
            ' here.
            Call Trata_Erros(Erro.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Only the two date boxes and the combo are cleared; the number box is never marked.
    ''' </summary>
    Private Sub LimparErros()
        Call Provider_Erro(frm_Principal.ErrorProvider, txtDtReducaoZInicial, "")
        Call Provider_Erro(frm_Principal.ErrorProvider, txtDtReducaoZFinal, "")
        Call Provider_Erro(frm_Principal.ErrorProvider, cmbStatus, "")
    End Sub

    Private Sub InformarStatusTransmissao(ByVal statusTransmissao As Integer, ByVal descricaoTransmissao As String)
        If statusTransmissao = 1 Then
            MsgBox("Transmissão realizada com sucesso.", vbInformation, My.Application.Info.Title)
            ' Success selects index 1. A failure selects index 2 when the previous error
            ' description was empty or Nothing, and index 3 otherwise. The index change then
            ' refreshes the grid through cmbStatus_SelectedIndexChanged.
            cmbStatus.SelectedIndex = 1
        Else
            MsgBox("Erro ao transmitir redução Z.", vbExclamation, My.Application.Info.Title)
            If String.IsNullOrEmpty(descricaoTransmissao) Then
                cmbStatus.SelectedIndex = 2
            Else
                cmbStatus.SelectedIndex = 3
            End If
        End If
    End Sub

#End Region

End Class

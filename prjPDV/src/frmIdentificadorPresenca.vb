' Edits the presence indicator and freight details of the current sale record, whose number is
' read from the main form's status bar. Load creates both repositories and then calls Localizar,
' which needs them to fetch the record into pdvAtual and fill the two combos, the carrier box and
' the freight box. The two dictionary functions turn stored codes into combo positions when
' loading, and are searched in reverse to turn positions back into codes when saving. Confirm
' writes the fields back into pdvAtual, saves it, and refreshes the main form's totals.
Imports Mivorio.Empresarial.Repositorio
Public Class frmIdentificadorPresenca

    Private _pdvRepositorio As Mivorio.Empresarial.Repositorio.PDV.PdvRepositorio
    Private _entidadeRepositorio As Cadastros.EntidadeRepositorio

    ''' <summary>
    ''' Record loaded by Localizar and changed in place by btn_Confirmar_Click; it stays Nothing
    ''' when the lookup finds no record, and then nothing is saved.
    ''' </summary>
    Private pdvAtual As Mivorio.Empresarial.Entities.PDV.Pdv

    Private Sub Formata_Campos()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Formatando Campos." ' Atualiza Status Bar
            ' Non-numeric or empty text is reset to zero first, so the formatting call below
            ' always gets a number.
            If Not IsNumeric(txtFrete.Text) Then
                txtFrete.Text = 0
            End If

            ' The "Standard" format gives two decimals with the culture's group separators, so
            ' 1234.5 shows as 1,234.50 on an en-US system.
            txtFrete.Text = Format(CalcularValorComPrecisao(txtFrete.Text), "Standard")
            frm_Principal.st_Status.Text = "Pronto." ' Atualiza Status Bar

        Catch ex As Exception
            Call Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click
        Try
            ' An empty carrier is flagged here, and the error-provider check below then stops the
            ' save while any flagged control remains.
            If txtTransportador.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txtTransportador, "Campo transportador é obrigatório")
            End If
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Call Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            Formata_Campos()

            If Not IsNothing(pdvAtual) Then
                ' The combo index is looked up among the dictionary's values to get back the
                ' stored code; for example, index 5 gives code 9. If no value matches,
                ' SingleOrDefault returns a default pair, whose Key is 0.
                pdvAtual.CodigoIndicadorPresenca = ObterIndiceComboBoxIndicadorPresenca.Where(Function(x) x.Value = cmbIndicadorPresenca.SelectedIndex).SingleOrDefault().Key
                pdvAtual.CodigoFrete = ObterIndiceComboBoxModalidadeFrete.Where(Function(x) x.Value = cmbModalidadeFrete.SelectedIndex).SingleOrDefault().Key
                pdvAtual.CodigoTransportador = CInt(txtTransportador.Text)
                pdvAtual.ValorFrete = CDec(txtFrete.Text)
                _pdvRepositorio.AtualizarEntidade(pdvAtual, "")
                MessageBox.Show("Informações de frete gravadas com sucesso!", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If

            ' Runs even when pdvAtual is Nothing, so the main form's total is recalculated and
            ' copied into the amount to pay in every case that passes validation.
            frm_Principal.CalcularTotalCupom(True)
            frm_Principal.txt_VlPagar.Text = frm_Principal.lbl_VlTotal_Venda.Text
            Me.Dispose()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frmIdentificadorPresenca_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        frm_Chamou = ""
        Call Libera_Form(Me)
    End Sub

    Private Sub frmIdentificadorPresenca_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        Try
            Enter_Tab(Me, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frmIdentificadorPresenca_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            _pdvRepositorio = New Mivorio.Empresarial.Repositorio.PDV.PdvRepositorio(Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia)
            _entidadeRepositorio = New Cadastros.EntidadeRepositorio()
            Call Localizar()
            Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Localizar()
        Try
            ' CInt throws on a non-numeric status-bar text, and the Catch below reports the error,
            ' leaving the form empty.
            pdvAtual = _pdvRepositorio.ObterPdv(CInt(frm_Principal.st_PDV.Text))

            If Not IsNothing(pdvAtual) Then
                ' The code is checked against the map first because indexing a dictionary with a
                ' missing key throws.
                If IsNumeric(pdvAtual.CodigoIndicadorPresenca) AndAlso ObterIndiceComboBoxIndicadorPresenca().ContainsKey(pdvAtual.CodigoIndicadorPresenca) Then
                    ' A stored code missing from the map leaves the combo unselected, and the
                    ' carrier and freight are still loaded.
                    Me.cmbIndicadorPresenca.SelectedIndex = ObterIndiceComboBoxIndicadorPresenca()(pdvAtual.CodigoIndicadorPresenca)
                End If

                ' There is no key check here, so a stored freight code outside the map raises an
                ' exception that the Catch reports, and the carrier and freight value below are
                ' not loaded.
                If IsNumeric(pdvAtual.CodigoFrete) Then
                    Me.cmbModalidadeFrete.SelectedIndex = ObterIndiceComboBoxModalidadeFrete()(pdvAtual.CodigoFrete)
                End If

                ' A carrier code of zero counts as "none" and falls back to the branch code in
                ' Codigo_Filial.
                If IsNumeric(pdvAtual.CodigoTransportador) AndAlso pdvAtual.CodigoTransportador <> 0 Then
                    txtTransportador.Text = pdvAtual.CodigoTransportador
                    ObterDescricaoTransportador(pdvAtual.CodigoTransportador)
                Else
                    txtTransportador.Text = Codigo_Filial
                    ObterDescricaoTransportador(CInt(Codigo_Filial))
                End If

                If IsNumeric(pdvAtual.ValorFrete) Then
                    Me.txtFrete.Text = pdvAtual.ValorFrete
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the carrier's name and clears the field's error when the code is found. Otherwise it
    ''' flags the field and blanks both the name and the code, so Confirm is blocked until a valid
    ''' carrier is entered.
    ''' </summary>
    Private Sub ObterDescricaoTransportador(codigoTransportador As Int32)
        Try
            Dim transportador = _entidadeRepositorio.ObterEntidadeTransportador(codigoTransportador)
            If Not IsNothing(transportador) Then
                lblTransportador.Text = transportador.Nome
                Call Provider_Erro(frm_Principal.ErrorProvider, txtTransportador, "")
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txtTransportador, "Transportador não encontrado!")
                lblTransportador.Text = ""
                txtTransportador.Text = ""
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Reformats the freight on every focus change out of the box, so a typed 15 displays as 15.00
    ''' before saving.
    ''' </summary>
    Private Sub txtFrete_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtFrete.Validating
        Formata_Campos()
    End Sub

    Private Sub txtTransportador_Validating(sender As Object, e As EventArgs) Handles txtTransportador.Validating
        Try
            ' Only numeric text reaches the repository lookup; anything else is flagged without a
            ' lookup.
            If IsNumeric(txtTransportador.Text) Then
                ObterDescricaoTransportador(Convert.ToInt32(txtTransportador.Text))
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txtTransportador, "Transportador Inválido!")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frmIdentificadorPresenca_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        '<VTEXB-590 - APLICAR O F5 EM TODOS OS CAMPOS COM CONSULTA E CRIAR UM ATALHO NO TECLADO PARA CHAMAR O CADASTRO
        If e.Modifiers = Keys.Control AndAlso e.KeyCode = Keys.F5 Then
            ' Only Ctrl+F5 with the carrier box focused opens the entity search; the search form
            ' gets this form's name plus a suffix through frm_Nome.
            Select Case Me.ActiveControl.Name
                Case "txtTransportador"
                    frm_Nome = Me.Name & "_Transportador"
                    Call Centra_Pesquisa(frm_PesqEntidades, "")
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Maps each stored presence-indicator code (key) to its position in cmbIndicadorPresenca
    ''' (value); the list skips from 5 to 9, so code 9 sits at position 5.
    ''' </summary>
    Private Function ObterIndiceComboBoxIndicadorPresenca() As Dictionary(Of Int32, Int32)
        Return New Dictionary(Of Int32, Int32)() From
       {
            {1, 0},
            {2, 1},
            {3, 2},
            {4, 3},
            {5, 4},
            {9, 5}
       }
    End Function

    ''' <summary>
    ''' Maps each stored freight modality code to its position in cmbModalidadeFrete; codes 0–4
    ''' match their positions, and 9 sits at position 5.
    ''' </summary>
    Private Function ObterIndiceComboBoxModalidadeFrete() As Dictionary(Of Int32, Int32)
        Return New Dictionary(Of Int32, Int32)() From
       {
            {0, 0},
            {1, 1},
            {2, 2},
            {3, 3},
            {4, 4},
            {9, 5}
       }
    End Function

End Class

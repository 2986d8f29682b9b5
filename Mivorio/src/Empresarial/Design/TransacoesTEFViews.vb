' Builds the modal dialogs of a card (TEF) payment as fixed WinForms forms, each showing a message
' and writing the user's choice into its view model. DialogoTef lays out the label and a row of
' buttons. Subclasses add buttons whose actions set view-model properties and call Concluir, whose
' DialogResult of OK ends a dialog shown with ShowDialog. ProcessamentoTransacaoView works
' differently: it redraws on the view model's Alterado event and closes on its Fechar event. The
' POS dialog closes only when the view model accepts the data.
Namespace Mivorio.Empresarial.Design.ViewModels.Faturamento.TransacoesTEF

    ''' <summary>Base of the small TEF dialogs: a fixed dialog with a message and a row of buttons.</summary>
    Public MustInherit Class DialogoTef
        Inherits Form

        Protected ReadOnly lbl_Mensagem As New Label With {.Left = 12, .Top = 12, .Width = 360, .Height = 40}

        Protected Sub New(ByVal titulo As String, ByVal mensagem As String)
            Text = titulo
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            MaximizeBox = False : MinimizeBox = False
            ClientSize = New Size(384, 110)
            lbl_Mensagem.Text = mensagem
            Controls.Add(lbl_Mensagem)
        End Sub

        ''' <summary>
        ''' Buttons share one row at Top 70, 120 pixels apart: positions 0, 1 and 2 give Left 12,
        ''' 132 and 252, and at Width 110 the third ends at 362, inside the 384-wide client area.
        ''' The button is returned so callers can hide it or make it the AcceptButton.
        ''' </summary>
        Protected Function AdicionarBotao(ByVal texto As String, ByVal posicao As Integer, ByVal acao As Action) As Button
            Dim botao As New Button With {.Text = texto, .Left = 12 + posicao * 120, .Top = 70, .Width = 110}
            AddHandler botao.Click, Sub()
                                        acao()
                                    End Sub
            Controls.Add(botao)
            Return botao
        End Function

        Protected Sub Concluir()
            DialogResult = DialogResult.OK
        End Sub
    End Class

    Public Class SelecaoCreditoDebitoView
        Inherits DialogoTef
        Public Sub New(ByVal viewModel As SelecaoCreditoDebitoViewModel)
            MyBase.New("Transação", "Selecione o tipo da transação.")
            ' Crédito and Débito set only TrasacaoCredito and leave TrasacaoPix as it was.
            AdicionarBotao("Crédito", 0, Sub()
                                             viewModel.TrasacaoCredito = True
                                             Concluir()
                                         End Sub)
            AdicionarBotao("Débito", 1, Sub()
                                            viewModel.TrasacaoCredito = False
                                            Concluir()
                                        End Sub)
            ' Sets only TrasacaoPix and leaves TrasacaoCredito unchanged; the button is always
            ' created but stays hidden unless PermitirPix.
            AdicionarBotao("PIX", 2, Sub()
                                         viewModel.TrasacaoPix = True
                                         Concluir()
                                     End Sub).Visible = viewModel.PermitirPix
        End Sub
    End Class

    Public Class SelecionarMeioPagamentoView
        Inherits DialogoTef
        Public Sub New(ByVal viewModel As SelecionarMeioPagamentoViewModel)
            MyBase.New("Crédito", "O pagamento é à vista ou parcelado?")
            AdicionarBotao("À vista", 0, Sub()
                                             viewModel.AVista = True
                                             Concluir()
                                         End Sub)
            AdicionarBotao("Parcelado", 1, Sub()
                                               viewModel.AVista = False
                                               Concluir()
                                           End Sub)
        End Sub
    End Class

    Public Class InformarQuantidadeParcelamentoView
        Inherits DialogoTef
        Public Sub New(ByVal viewModel As InformarQuantidadeParcelamentoViewModel)
            MyBase.New("Parcelamento", "Quantidade de parcelas:")
            ' The spinner accepts 1 to 99, and Math.Max turns a stored 0 or negative count into 1.
            Dim quantidade As New NumericUpDown With {.Left = 200, .Top = 10, .Width = 60, .Minimum = 1, .Maximum = 99, .Value = Math.Max(1, viewModel.QuantidadeParcela)}
            Controls.Add(quantidade)
            AcceptButton = AdicionarBotao("Confirmar", 0, Sub()
                                                              viewModel.QuantidadeParcela = CInt(quantidade.Value)
                                                              Concluir()
                                                          End Sub)
        End Sub
    End Class

    Public Class ProcessamentoTransacaoView
        Inherits DialogoTef
        Public Sub New(ByVal viewModel As ProcessamentoTransacaoViewModel)
            MyBase.New("Processando", viewModel.Mensagem)
            ' Neither button ends the dialog: Buscar novamente only raises AtualizarTransacao and
            ' Cancelar calls viewModel.Cancelar; the form closes when the view model raises
            ' Fechar.
            Dim buscar = AdicionarBotao("Buscar novamente", 0, Sub() viewModel.AtualizarTransacao = True)
            Dim cancelar = AdicionarBotao("Cancelar", 1, Sub() viewModel.Cancelar())
            ' Both buttons show only while VisibilidadeBotoesTransacao is Visible, and
            ' HabilitaCamposTransacao enables or disables Buscar alone.
            Dim atualizar = Sub()
                                lbl_Mensagem.Text = viewModel.Mensagem
                                buscar.Visible = viewModel.VisibilidadeBotoesTransacao = System.Windows.Visibility.Visible
                                cancelar.Visible = buscar.Visible
                                buscar.Enabled = viewModel.HabilitaCamposTransacao
                            End Sub
            atualizar()
            ' BeginInvoke runs the refresh on the form's UI thread, so the view model may raise
            ' its events from any thread; it needs a window handle, so events raised before the
            ' handle exists are dropped.
            AddHandler viewModel.Alterado, Sub() If IsHandleCreated Then BeginInvoke(atualizar)
            AddHandler viewModel.Fechar, Sub() If IsHandleCreated Then BeginInvoke(New Action(AddressOf Close))
            ' IsActive is True from the first display until the form has closed.
            AddHandler Shown, Sub() viewModel.IsActive = True
            AddHandler FormClosed, Sub() viewModel.IsActive = False
        End Sub
    End Class

    Public Class InformarDadosPOSView
        Inherits DialogoTef
        Public Sub New(ByVal viewModel As InformarDadosPOSViewModel)
            MyBase.New("Dados do POS", "Bandeira e NSU do comprovante:")
            ' Taller than the base 110 so the bandeira list and NSU box at Top 40 fit above the
            ' buttons.
            ClientSize = New Size(384, 140)
            Dim bandeira As New ComboBox With {.Left = 12, .Top = 40, .Width = 170, .DropDownStyle = ComboBoxStyle.DropDownList, .DisplayMember = "Nome", .DataSource = viewModel.Bandeiras}
            Dim nsu As New TextBox With {.Left = 200, .Top = 40, .Width = 170}
            Controls.AddRange(New Control() {bandeira, nsu})
            For Each botao As Control In Controls
                If TypeOf botao Is Button Then botao.Top = 100
            Next
            AcceptButton = AdicionarBotao("Confirmar", 0, Sub()
                                                              viewModel.Bandeira = TryCast(bandeira.SelectedItem, BandeiraCartao)
                                                              viewModel.Nsu = nsu.Text
                                                              ' The entered values reach the view model before
                                                              ' Confirmar runs; when it returns False the dialog
                                                              ' stays open with them.
                                                              If viewModel.Confirmar() Then Concluir()
                                                          End Sub)
            AdicionarBotao("Consultar Stone", 1, Sub()
                                                     If viewModel.ConsultarPagamento() Then
                                                         Concluir()
                                                     Else
                                                         lbl_Mensagem.Text = "Pagamento ainda não confirmado pela Stone."
                                                     End If
                                                 End Sub).Visible = viewModel.VisibilidadeWebHook
            AdicionarBotao("Cancelar", 2, Sub() DialogResult = DialogResult.Cancel)
            ' Moves all three buttons from the base Top 70 to 100, below the inputs, within the
            ' 140-high client area.
            For Each botao As Control In Controls
                If TypeOf botao Is Button Then botao.Top = 100
            Next
        End Sub
    End Class

End Namespace

' Handles the payment step of a sale on the point-of-sale form. In the amount box, Enter validates
' the input, checks the fiscal printer's state through the configured ModeloImpressora, and closes
' the sale with Terminar_Venda_Global, sometimes after a terminal selection screen; other keys are
' filtered so only digits, comma and backspace are typed. POS card payments go through
' IntegracaoStonePdvServico. ChamarPos gathers the transaction data and inserts a
' PdvFormasPagamentoMultiplas row. PesquisarWebHook polls for confirmation on a background task
' behind a modal wait dialog, and CancelarOperacao, wired to that dialog's cancel event, stops it.
' Those methods share _integracaoStone, _caixaProcessamento, _tokenCancelamento and _cancelouPOS,
' and PesquisarWebHook creates the first three, so it must run before CancelarOperacao. The
' remaining methods are ADODB lookups that show progress in the status labels and report errors
' through Trata_Erros.
Imports System.Drawing.Printing
Imports System.Threading
Imports System.Threading.Tasks
Imports Microsoft.VisualBasic
Imports Microsoft.Win32.SafeHandles
Imports nMivorio_NFe
Imports Mivorio.Empresarial.Negocios.Integracoes.Stone
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.TEF

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region "Atributos"
#End Region

#Region "TextBox"

    ''' <summary>
    ''' Runs for every key in the amount box: Enter completes the payment, and any other key goes to
    ''' the character filter further down. The early checks run before that filter for every key. An
    ''' empty box returns at once, and while pnl_Pagamento is visible so does a value of zero or
    ''' less. A missing payment method shows a warning and returns.
    ''' </summary>
    Private Sub txt_VlPagar_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlPagar.KeyPress
        Try
            Dim continuar As Boolean = True

            If txt_VlPagar.Text = "" Then Exit Sub

            If pnl_Pagamento.Visible = True Then
                ' A non-numeric text makes CDbl throw, and the outer catch reports it through
                ' Trata_Erros.
                If CDbl(txt_VlPagar.Text) <= 0 Then
                    Exit Sub
                End If
            End If

            If continuar = False Then Exit Sub

            If cmb_FormaPagamento.SelectedIndex < 0 Then
                MsgBox("Informe uma forma de pagamento!", MsgBoxStyle.Exclamation, "Atenção")
                Exit Sub
            End If

            ' Every exit path after this point calls Loading_Fim, including the catch, so the busy
            ' indicator does not stay on.
            Loading_Inicia()

            If e.KeyChar = Chr(13) Then 'caso tecle enter
                Dim repositorioPdv As New Mivorio.Empresarial.Repositorio.PDV.PdvRepositorio(Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia)

                ' A DAV code above zero linked to this PDV triggers the customer advance-balance
                ' check first. The amount is then tested again, and an empty or zero value ends
                ' the handler there.
                Dim verificaCodigoDav As Integer = repositorioPdv.ObterCodigoDavVinculada(st_PDV.Text)
                If verificaCodigoDav > 0 Then
                    Dim finalizouCupom As Boolean = True
                    VerificarSaldoAdiantamentoCliente(finalizouCupom, True)
                End If

                If String.IsNullOrEmpty(txt_VlPagar.Text) OrElse CDbl(txt_VlPagar.Text) = 0 Then Loading_Fim() : Exit Sub

                ' With the NF option ticked, the sale cannot be closed until both the series and
                ' the document number are filled in.
                If cbxGerarNFPafSC.Checked Then
                    If (String.IsNullOrWhiteSpace(txtNumeroDocumento.Text) OrElse String.IsNullOrWhiteSpace(txtSerieNota.Text)) Then
                        MsgBox("Não é possível finalizar cupom NF sem informar a série e documento", vbInformation, "Atenção")
                        Loading_Fim()
                        Exit Sub
                    End If
                End If


                ' Formata_Campos runs both before and after the sale is closed.
                Formata_Campos()

                ' Checks the printer state with the API of the configured model before the sale is
                ' closed. The branches differ: most return when their check fails, one only
                ' reports a nonzero return and carries on, and models not listed skip the check.
                Select Case Codigo_Modelo_Impressora
                    Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                        Dim mStr2 As String = String.Empty
                        ' A False result from FiscNet_Obtem_Retornos ends the payment here without
                        ' closing the sale.
                        If Not FiscNet_Obtem_Retornos(mStr2, "Codigo Produto", "LeIndicador", "NomeIndicador", "DocumentoAberto", 7, True) Then Loading_Fim() : Exit Sub

                        'Estado da impressora (modo) byte. Regra: $GT 
                        'C n = 0 : Tensão de entrada na faixa de operação 
                        '    1 : Pouco papel
                        '    2 : Impressora off-line 
                        '    4 : Documento aberto
                        '    8 : Modo MFD disponível na impressora 
                        '    16: Cabeça de Impressão levantada 
                        '    32: Tampa aberta 
                        '    64: Gaveta de dinheiro 1 sinal de status aberta 
                        '    128: Gaveta de dinheiro 2 sinal de status aberta 
                        '    Ex: 
                        '    lStr2 = "2" : Única informação de estado do cupom 
                        '    Ou a informação seja obtida por bit: 
                        'Cupom Aberto = Status & 4=4
                        'Caso esteja aberto resultado é 6. ( quando a soma dá 6 = 4 + 2 )

                    Case ModeloImpressora.Epson ' EPSON
                        Dim lStr As String
                        lStr = Space(56)

                        iRetorno = Epson_ECF.EPSON_Obter_Estado_Cupom(lStr)

                        If (iRetorno <> 0) Then
                            'VERIFICO SE HOUVE ALGUM ERRO
                            Epson_Verifica_iRetorno_Impressora("Iniciando Pagamento - EPSON_Obter_Estado_Cupom")
                        End If

                    Case ModeloImpressora.ElginX5 ' ELGIN
                        ' Here success is a return of 1, while the branch above treats 0 as
                        ' success. Any other value goes to the verification routine, and a False
                        ' from it ends the payment.
                        iRetorno = Elgin_ECF.Elgin_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                        If iRetorno <> 1 Then
                            'VERIFICO SE HOUVE ALGUM ERRO
                            If Not Elgin_Verifica_iRetorno_Impressora("Iniciando Pagamento - Elgin_VerificaEstadoImpressoraMFD") Then Loading_Fim() : Exit Sub
                        End If

                    Case ModeloImpressora.Sweda '"SWEDA/DARUMA"
                        iRetorno = ECF_ECF.ECF_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                        If iRetorno <> 1 Then
                            'VERIFICO SE HOUVE ALGUM ERRO
                            If Not Sweda_Verifica_iRetorno_Impressora("Iniciando Pagamento - ECF_VerificaEstadoImpressoraMFD") Then Loading_Fim() : Exit Sub
                        End If

                    Case ModeloImpressora.PririroUsb 'PRIRIRO
                        Dim mStr1 As String
                        mStr1 = Space(300)
                        ' The serial-number call comes first and its result is checked, then the
                        ' MFD state is read. A False from either check ends the payment.
                        iRetorno = Pririro_ECF.Pririro_FI_NumeroSerieMFD(Nr_Fabricacao)

                        If Not Pririro_Verifica_iRetorno_Impressora(mStr1, True) Then Loading_Fim() : Exit Sub

                        iRetorno = Pririro_ECF.Pririro_FI_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                        If iRetorno <> 1 Then
                            'VERIFICO SE HOUVE ALGUM ERRO
                            If Not Pririro_Verifica_iRetorno_Impressora("Iniciando Pagamento - PRIRIRO_FI_VerificaEstadoImpressoraMFD", True) Then Loading_Fim() : Exit Sub
                        End If

                    Case Else

                End Select

                ' The amount box stays disabled while the sale is being closed. It is re-enabled
                ' after the key handling or in the catch, so an error does not leave it locked.
                ' DoEvents lets the form repaint before the long work starts.
                txt_VlPagar.Enabled = False
                Application.DoEvents()

                ' The terminal selection screen appears only when all three conditions hold: the
                ' chosen method has X_TEF_POS = 1, the printer model is MfeCfe, and
                ' tefDedicadoFormaPagamento is False. In that case the sale is closed only if
                ' prosseguirVendaMfe ends up set. Any other combination closes the sale straight
                ' away; for example, an X_TEF_POS method on another printer model skips the
                ' screen.
                If retornarValorConsulta(Of Integer)($"SELECT COUNT(CD_FORMA_PAGAMENTO) FROM TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = {formaPagamento(0)} AND X_TEF_POS = 1", 0, False) > 0 AndAlso
                    Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe AndAlso tefDedicadoFormaPagamento() = False Then

                    Centra_Pesquisa_Sem_Maximizar(frmBuscaPos)
                    If prosseguirVendaMfe Then
                        Terminar_Venda_Global(False, False)
                    End If
                Else
                    Terminar_Venda_Global(False, False)
                End If

                Formata_Campos()

                ' Stone orders are closed only when a Stone key is configured and the total left
                ' on screen is zero. Any exception here is reported through
                ' Trata_Erros.
                If Not IsNothing(_configuracaoFaturamento) AndAlso
                        Not String.IsNullOrEmpty(_configuracaoFaturamento.CodigoChaveStone) AndAlso
                        CDec(lbl_VlTotal_Venda.Text) = 0 Then
                    Try

                        ' The service is built from the current company, branch, PDV and user.
                        ' Orders are closed only when the selected payment method is a TEF POS
                        ' one, with False as the second argument; CancelarOperacao passes True in
                        ' the same call.
                        Dim integracao As New Mivorio.Empresarial.Negocios.Integracoes.Stone.Pdv.IntegracaoStonePdvServico(CInt(Variaveis.Codigo_Empresa), CInt(Variaveis.Codigo_Filial), Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia, CInt(st_PDV.Text), CInt(Codigo_Usuario))

                        If _formaPagamento.TefPos Then
                            integracao.FechamentoPedidos(CInt(st_PDV.Text), False)
                        End If
                    Catch ex As Exception
                        Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
                    End Try
                End If

            Else
                ' Digits, backspace and the comma decimal separator are let through, and every
                ' other key is swallowed, so a dot or a minus sign cannot be typed.
                Select Case e.KeyChar
                    Case "0" To "9"
                        e.Handled = False
                    Case Chr(8)
                        e.Handled = False 'use in serting sources
                    Case ","
                        e.Handled = False 'use in serting sources
                    Case Else
                        e.Handled = True 'don´t insert source generaly
                End Select
            End If

            txt_VlPagar.Enabled = True

            ' When the MFE flow is marked to continue, the wait form's timer is stopped and the
            ' form is disposed before the loading indicator ends.
            If continuarProcessoMfe = True Then
                frm_Aguarde_Processamento.Time.Stop()
                frm_Aguarde_Processamento.Dispose()
            End If

            Loading_Fim()
        Catch ex As Exception
            txt_VlPagar.Enabled = True
            Loading_Fim()
            ' Re-enables the amount box before reporting, because the exception may come after it
            ' was disabled.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Records a POS payment of valorPagar. If the payment method asks for transaction data, the
    ''' credit/debit choice and instalment dialogs run first, then the POS data dialog. When that
    ''' dialog ends without Sucesso, an exception is thrown and no payment row is inserted. The
    ''' inserted row takes its brand and NSU from dadosPos.
    ''' </summary>
    Private Sub ChamarPos(integracaoStonePdvServico As Mivorio.Empresarial.Negocios.Integracoes.Stone.Pdv.IntegracaoStonePdvServico, valorPagar As Decimal)
        Dim dadosPos = New Mivorio.Empresarial.Design.ViewModels.Faturamento.TransacoesTEF.InformarDadosPOSViewModel(Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia)
        dadosPos.ValidarVisibilidadeWebHook(True)

        If _formaPagamento.DadosTransacaoPos Then
            SelecionarDadosTransacao(valorPagar)

            Dim window = New Caliburn.Micro.WindowManager()
            window.ShowDialog(dadosPos, Nothing, Nothing)

            If dadosPos.Sucesso = False Then
                Throw New Exception("Não foi informado dados Ref. POS")
            End If
        End If

        integracaoStonePdvServico.InserirPagamentoMultiplasFormas(Me.PopularPdvFormasPagamentoMultiplasPos(dadosPos, valorPagar))
    End Sub

    ''' <summary>
    ''' Runs from the wait dialog's cancel event. The token is cancelled first so the polling loop
    ''' in PesquisarWebHook stops at its next check. Closing the dialog then lets PesquisarWebHook's
    ''' ShowDialog return. The orders are closed and the multiple-payment rows removed after that.
    ''' </summary>
    Private Sub CancelarOperacao()
        Try
            _tokenCancelamento.Cancel()
            If _caixaProcessamento.IsActive Then
                _caixaProcessamento.TryClose()
            End If
            Dim integracaoStonePdvServico As New Mivorio.Empresarial.Negocios.Integracoes.Stone.Pdv.IntegracaoStonePdvServico(CInt(Variaveis.Codigo_Empresa), CInt(Variaveis.Codigo_Filial), Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia, CInt(st_PDV.Text), CInt(Codigo_Usuario))
            ' Passes True as the second argument, while the completed-sale path and the declined
            ' re-search in ProcessarWebHookStone pass False.
            integracaoStonePdvServico.FechamentoPedidos(CInt(st_PDV.Text), True)
            ' Removes this PDV's multiple-payment rows after the orders are closed. Any exception
            ' in this block is reported, and _cancelouPOS is then left unset.
            _integracaoStone.ExlcuirMultiplasFormasPagamento(CInt(st_PDV.Text))
            _cancelouPOS = True
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the UI thread on a modal wait dialog while a background task calls ValidarPagamento
    ''' for codigoLancamento until it returns True or cancellation is requested. pagamentoConfirmado
    ''' becomes True only when the loop ends on a confirmed payment, so a cancel returns False. The
    ''' continuation closes the dialog in both cases, which lets ShowDialog return so the flag can
    ''' be read.
    ''' </summary>
    Private Function PesquisarWebHook(codigoEmpresa As Long, codigoFilial As Long, codigoLancamento As Integer) As Boolean
        Dim pagamentoConfirmado As Boolean
        _integracaoStone = New Empresarial.IntegracaoStoneWebHookServico(CInt(codigoEmpresa), CInt(codigoFilial), Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia)
        _caixaProcessamento = New Mivorio.Empresarial.Design.ViewModels.Faturamento.TransacoesTEF.ProcessamentoTransacaoViewModel(False, Nothing) With {.Mensagem = "Aguardando Pagamento!"}
        _caixaProcessamento.VisibilidadeBotoesTransacao = System.Windows.Visibility.Visible
        ' A new token source is created on each call, and CancelarOperacao cancels this one
        ' through the shared field.
        _tokenCancelamento = New CancellationTokenSource()

        AddHandler _caixaProcessamento.EventoCancelarOpetacao, New Mivorio.Empresarial.Design.ViewModels.Faturamento.TransacoesTEF.ProcessamentoTransacaoViewModel.CancelarOpetacaoEvento(AddressOf CancelarOperacao)

        Task.Run(Sub()
                     Do While (Not _integracaoStone.ValidarPagamento(codigoLancamento))
                         If _tokenCancelamento.IsCancellationRequested Then Exit Sub
                     Loop
                     pagamentoConfirmado = True
                 End Sub, _tokenCancelamento.Token).ContinueWith(Sub(t)
                                                                     Me.Invoke(
                                                                            Sub()
                                                                                _caixaProcessamento.TryClose()
                                                                            End Sub)

                                                                 End Sub, TaskScheduler.FromCurrentSynchronizationContext())

        Dim window = New Caliburn.Micro.WindowManager()
        ' ShowDialog blocks until the dialog is closed by the continuation or by CancelarOperacao;
        ' only then is pagamentoConfirmado returned.
        window.ShowDialog(_caixaProcessamento, Nothing, Nothing)

        Return pagamentoConfirmado
    End Function

    ''' <summary>
    ''' Decides whether polling should stop. When the card, brand and NSU check already passed, it
    ''' returns True at once. Otherwise the dialog asks whether to search again, and the method
    ''' waits until the user refreshes or cancels. A refresh resets the dialog and tentativas to 0
    ''' and returns False so the caller polls again. A cancel closes this PDV's orders, sets
    ''' _cancelouPOS and returns True.
    ''' </summary>
    Private Function ProcessarWebHookStone(caixa As Mivorio.Empresarial.Design.ViewModels.Faturamento.TransacoesTEF.ProcessamentoTransacaoViewModel, verificaPagamentoCartaoBandeiraNsu As Boolean, ByRef tentativas As Integer) As Boolean
        If verificaPagamentoCartaoBandeiraNsu Then
            Return True
        Else
            caixa.HabilitaCamposTransacao = True
            caixa.Mensagem = "Deseja Buscar Novamente o Pagamento?"

            ' Waits with no timeout until one of the two dialog flags is set.
            Do Until caixa.CancelouOperacao OrElse caixa.AtualizarTransacao
            Loop

            If caixa.AtualizarTransacao Then
                caixa.Mensagem = "Aguardando Pagamento!"
                caixa.HabilitaCamposTransacao = False
                ' Both flags are cleared so the next call waits for a fresh answer instead of
                ' returning immediately on the old one.
                caixa.AtualizarTransacao = False
                caixa.CancelouOperacao = False
                tentativas = 0
                Return False
            Else
                Dim integracaoStonePdvServico As New Mivorio.Empresarial.Negocios.Integracoes.Stone.Pdv.IntegracaoStonePdvServico(CInt(Variaveis.Codigo_Empresa), CInt(Variaveis.Codigo_Filial), Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia, CInt(st_PDV.Text), CInt(Codigo_Usuario))
                integracaoStonePdvServico.FechamentoPedidos(CInt(st_PDV.Text), False)
                _cancelouPOS = True
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds the payment row for this PDV. ValorPagamento is the valor argument, while the change
    ''' comes from the on-screen amount and sale total: an amount of 100 against a total of 85.50
    ''' gives 14.50, and any amount at or below the total gives 0. The customer code is copied from
    ''' the text box as typed, and the null-conditional operator leaves Bandeira as Nothing when no
    ''' brand was chosen.
    ''' </summary>
    Private Function PopularPdvFormasPagamentoMultiplasPos(dados As Mivorio.Empresarial.Design.ViewModels.Faturamento.TransacoesTEF.InformarDadosPOSViewModel, valor As Decimal) As Mivorio.Empresarial.Entities.PDV.PdvFormasPagamentoMultiplas
        Dim valorPagar As Decimal = CDec(txt_VlPagar.Text)
        Dim valorTotal As Decimal = CDec(lbl_VlTotal_Venda.Text)


        Dim valorTroco As Decimal

        If valorPagar > valorTotal Then
            valorTroco = valorPagar - valorTotal
        Else
            valorTroco = 0
        End If

        Return New Mivorio.Empresarial.Entities.PDV.PdvFormasPagamentoMultiplas With {
            .CodigoPdv = CInt(st_PDV.Text),
            .CodigoCarteira = CInt(_formaPagamento.CodigoCarteira),
            .CodigoFormaPagamento = CInt(formaPagamento(0)),
            .ValorPagamento = valor,
            .CodigoEntidadePdvFormasPagamentoMultiplas = txt_Cliente.Text,
            .Bandeira = dados.Bandeira?.Nome,
            .Nsu = dados.Nsu,
            .ValorTroco = valorTroco
        }
    End Function

    ''' <summary>
    ''' Shows up to three modal choices in order: credit, debit or Pix; then, for credit only,
    ''' whether it is paid at once; then, for instalment credit, the instalment count. Dialogs that
    ''' are skipped keep their view model's initial values, and those values go into the result.
    ''' </summary>
    Private Function SelecionarDadosTransacao(valor As Decimal) As Mivorio.TEF.Entidades.Base.DadosTransacao
        Dim transacao As New Mivorio.Empresarial.Design.ViewModels.Faturamento.TransacoesTEF.SelecaoCreditoDebitoViewModel(True)
        Dim meioPagamento As New Mivorio.Empresarial.Design.ViewModels.Faturamento.TransacoesTEF.SelecionarMeioPagamentoViewModel()
        Dim parcelamento As New Mivorio.Empresarial.Design.ViewModels.Faturamento.TransacoesTEF.InformarQuantidadeParcelamentoViewModel()
        Dim window = New Caliburn.Micro.WindowManager()
        window.ShowDialog(transacao, Nothing, Nothing)

        If transacao.TrasacaoCredito Then
            window.ShowDialog(meioPagamento, Nothing, Nothing)

            If meioPagamento.AVista = False Then
                window.ShowDialog(parcelamento, Nothing, Nothing)
            End If
        End If

        ' The instalment count is copied to the global TEF view model even when the instalment
        ' dialog was not shown.
        Variaveis.TefDedicado.TransacaoTefViewModel.QuantidadeParcelas = parcelamento.QuantidadeParcela

        Return New Mivorio.TEF.Entidades.Base.DadosTransacao With {
                    .PagamentoAVista = meioPagamento.AVista,
                    .QuantidadeParcelas = parcelamento.QuantidadeParcela,
                    .TransacaoCredito = transacao.TrasacaoCredito,
                    .TransacaoPix = transacao.TrasacaoPix,
                    .Valor = valor
                }
    End Function

    ''' <summary>
    ''' Shows the change for the typed amount. An amount or total that cannot be parsed leaves the
    ''' label at 0.00, and the change is never negative. Example: a typed 50 against a total label
    ''' of R$ 42.30 gives 7.70, while a typed 40 gives 0.00.
    ''' </summary>
    Private Sub CalcularTroco()
        Dim vlPagar As Double
        Dim vlVenda As Double
        Dim vlTroco As Double = 0

        If Double.TryParse(txt_VlPagar.Text, vlPagar) = False Then
            lbl_Troco.Text = $"Troco: R$ {vlTroco.ToString("N2")}"
            Exit Sub
        End If

        ' Any R$ prefix is stripped before parsing, so the total label may carry the currency
        ' symbol.
        If Double.TryParse(lbl_VlTotal_Venda.Text.Replace("R$", "").Trim, vlVenda) = False Then
            lbl_Troco.Text = $"Troco: R$ {vlTroco.ToString("N2")}"
            Exit Sub
        End If

        If vlPagar > vlVenda Then
            vlTroco = vlPagar - vlVenda
        End If

        lbl_Troco.Text = $"Troco: R$ {vlTroco.ToString("N2")}"
    End Sub

    Private Sub cmb_FormaPagamento_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        'verifica caso exista alteração visual no controle
        Call ComFocus(cmb_FormaPagamento, "Forma de Pagamento.", 2)
    End Sub

    Private Sub cmb_FormaPagamento_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        'verifica caso exista alteração visual no controle
        Call SemFocus(cmb_FormaPagamento, 3)
    End Sub

    ''' <summary>
    ''' Enter is turned into a Tab so focus moves on with the keyboard alone.
    ''' </summary>
    Private Sub cmb_FormaPagamento_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmb_FormaPagamento.KeyPress
        If e.KeyChar = Chr(13) Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Fechar_Caixa runs only while the close-register menu item is enabled, so this menu follows
    ''' that item's state.
    ''' </summary>
    Private Sub mnu_Fiscal_ReducaoZ_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Fiscal_ReducaoZ.Click
        If mnu_Outras_Funcoes_FecharCaixa.Enabled Then Fechar_Caixa() 'Rotina de Redução Z e Fechamento Caixa de TEF/POS
    End Sub

    Private Sub mnu_Fiscal_TEF_CancelamentoCNC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Fiscal_TEF_CancelamentoCNC.Click

    End Sub

    Private Sub txt_Cliente_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        'verifica caso exista alteração visual no controle
        Call ComFocus(txt_Cliente, "Código do Cliente.", 1)
    End Sub

    Private Sub txt_Cliente_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        'verifica caso exista alteração visual no controle
        Call SemFocus(txt_Cliente, 1)
    End Sub

    ''' <summary>
    ''' Shared by the customer code box and the NF series box. Enter sends a Tab. Then every key's
    ''' character code is passed through Numeros, and the returned code replaces the typed
    ''' character.
    ''' </summary>
    Private Sub txt_Cliente_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSerieNota.KeyPress, txt_Cliente.KeyPress
        If e.KeyChar = Chr(13) Then 'caso tecle enter
            SendKeys.Send("{TAB}") 'da um TAB
        End If
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar))) ' somente numeros
    End Sub

    ''' <summary>
    ''' Looks up an agreement for the customer code in txt_Cliente among active customers. When one
    ''' is found and the operator accepts it, the code is shown in lbl_Convenio and saved on this
    ''' PDV's TBL_PDV row, and GravarMD5 then runs for that row. Declining leaves the row untouched.
    ''' A non-numeric customer code makes CLng throw, and the error goes to Trata_Erros.
    ''' </summary>
    Private Sub Get_Convenio()
        Try
            Dim rst_Convenio As New ADODB.Recordset
            Dim Sql As String = String.Empty

            st_Status.Text = "Aguarde... Verificando Convênio."
            lbl_Produto.Text = "Aguarde... Verificando Convênio."

            With rst_Convenio
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Sql = "SELECT CD_CONVENIO, DS_CONVENIO FROM DBO.SEL_ENTIDADES WHERE CD_ENTIDADE = " & CLng(txt_Cliente.Text) & _
                    " AND X_CLIENTE = 1 AND X_ATIVO = 1"
                Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, rst_Convenio, Sql)
                Sql = String.Empty

                If .RecordCount > 0 Then
                    ' Only a numeric CD_CONVENIO counts as an agreement, so a null field is
                    ' skipped without a prompt.
                    If IsNumeric(.Fields("CD_CONVENIO").Value) Then
                        If MsgBox(("CLIENTE ATUAL POSSUI CONVÊNIO!" & vbNewLine & vbNewLine & "CONVÊNIO: " & .Fields("CD_CONVENIO").Value & "-" & .Fields("DS_CONVENIO").Value & _
                                   vbNewLine & vbNewLine & "DESEJA UTILIZÁ-LO?"), vbYesNo + vbQuestion, My.Application.Info.Title) = vbYes Then
                            lbl_Convenio.Text = .Fields("CD_CONVENIO").Value

                            st_Status.Text = "Aguarde... Atualizando Convênio PDV."
                            lbl_Convenio.Text = .Fields("CD_CONVENIO").Value

                            Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV SET CD_CONVENIO = " & .Fields("CD_CONVENIO").Value & _
                                " WHERE CD_PDV = " & st_PDV.Text)

                            GravarMD5($"CD_PDV = {st_PDV.Text}", "TBL_PDV", "")
                        End If
                    End If
                End If
                .Close()
            End With

            rst_Convenio = Nothing
            Sql = Nothing
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Shows a warning when Vl_Solicitar_Sangria is below the value read from TBL_PDV_IMPRESSORAS
    ''' for Cd_Impressora. The message labels the table value as the cash balance and
    ''' Vl_Solicitar_Sangria as the limit. A missing or non-numeric value becomes 0. Example: a
    ''' table value of 1500 against Vl_Solicitar_Sangria of 1000 shows the warning, and 800 does
    ''' not.
    ''' </summary>
    Private Sub Verifica_Saldo_Dia_Sangria()
        Try
            Dim mValor As String = String.Empty
            st_Status.Text = "Aguarde... Verificando Saldo Dia Sangria."
            lbl_Produto.Text = "Aguarde... Verificando Saldo Dia Sangria."

            mValor = Busca_Campo_Tabela(Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, "VL_SALDO_VENDA_DIA_SOLICITAR_SANGRIA_CAIXA",
                            "TBL_PDV_IMPRESSORAS", "CD_IMPRESSORA = " & Cd_Impressora, "", "", False)


            If Not IsNumeric(mValor) Then
                mValor = "0"
            Else
                ' The number is stored back as text in the current culture's format and parsed
                ' again by CDbl below.
                mValor = CDbl(mValor)
            End If

            If CDbl(Vl_Solicitar_Sangria) < CDbl(mValor) Then
                MsgBox("ATENÇÃO..." & vbNewLine &
                       "O SALDO DO CAIXA ULTRAPASSOU O LIMITE CONFIGURADO" & vbNewLine &
                       "SALDO EM CAIXA: R$" & Format(CDbl(mValor), "#,##0.00") & vbNewLine &
                       "LIMITE CONFIGURADO: R$" & Format(CDbl(Vl_Solicitar_Sangria), "#,##0.00") & vbNewLine &
                       "VOCÊ DEVE REALIZAR UMA SANGRIA DE CAIXA!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If

            mValor = Nothing
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the X_CARNE flag of the payment method, counting only methods enabled for the PDV
    ''' (X_PDV = 1). A missing row gives False. On an exception the error is reported and the
    ''' function returns its default False. The status labels go back to Pronto only on success.
    ''' </summary>
    Private Function Verifica_Se_Imprime_Carne(ByVal Cod_Forma_Pagamento As String) As Boolean
        Try
            Dim Bln_IMP As Boolean = False
            Dim rst_CARNE As New ADODB.Recordset
            Dim Sql As String = String.Empty

            st_Status.Text = "Aguarde... Verificando Se Imprime Carnê."
            lbl_Produto.Text = "Aguarde... Verificando Se Imprime Carnê."

            With rst_CARNE
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' CLng throws on a non-numeric code; the catch then reports it and the result is
                ' False.
                Sql = "SELECT X_CARNE FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = " & CLng(Cod_Forma_Pagamento) & " AND X_PDV = 1"
                Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, rst_CARNE, Sql)
                Sql = String.Empty

                If .RecordCount > 0 Then
                    If .Fields("X_CARNE").Value = True Then
                        Bln_IMP = True
                    Else
                        Bln_IMP = False
                    End If
                Else
                    Bln_IMP = False
                End If

                .Close()
            End With

            rst_CARNE = Nothing
            Sql = Nothing

            st_Status.Text = "Pronto."
            lbl_Produto.Text = "Pronto."

            Verifica_Se_Imprime_Carne = Bln_IMP
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Same lookup and result rules as Verifica_Se_Imprime_Carne, but it reads
    ''' X_IMPRIMIR_COMPROVANTE_TROCA_PDV: a missing row or an error gives False.
    ''' </summary>
    Private Function Verifica_Se_Imprime_Comprovante_Troca(ByVal Cod_Forma_Pagamento As String) As Boolean
        Try
            Dim Bln_IMP As Boolean = False
            Dim rst_CARNE As New ADODB.Recordset
            Dim Sql As String = String.Empty

            st_Status.Text = "Aguarde... Verificando Se Imprime Comprovante Troca."
            lbl_Produto.Text = "Aguarde... Verificando Se Imprime Comprovante Troca."

            With rst_CARNE
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Sql = "SELECT X_IMPRIMIR_COMPROVANTE_TROCA_PDV FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = " & CLng(Cod_Forma_Pagamento) & " AND X_PDV = 1"
                Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, rst_CARNE, Sql)
                Sql = String.Empty

                If .RecordCount > 0 Then
                    If .Fields("X_IMPRIMIR_COMPROVANTE_TROCA_PDV").Value = True Then
                        Bln_IMP = True
                    Else
                        Bln_IMP = False
                    End If
                Else
                    Bln_IMP = False
                End If

                .Close()
            End With

            rst_CARNE = Nothing
            Sql = Nothing

            st_Status.Text = "Pronto."
            lbl_Produto.Text = "Pronto."

            Verifica_Se_Imprime_Comprovante_Troca = Bln_IMP
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function


End Class

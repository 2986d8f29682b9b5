' Handles the main sale form's administrative TEF request, its return to item entry and the
' release of the fiscal printer when the form closes. AdministrativoTEF points the shared
' ImpressoraECF.TEF object at request and response folders chosen from Rede_TEF. It checks that
' the manager is active, sends an administrative request, then prints and confirms or cancels the
' result. On closing, FormClosing asks the configured printer model whether a fiscal receipt is
' still open and cancels the close if so. Only a close that goes through reaches FormClosed, which
' releases that model's port or driver and exits the application.
Imports System.Threading
Imports Pririro.Fiscal
Imports Mivorio.Empresaria.DBO

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The network comes in as a parameter, but the folders and status texts use the shared
    ''' Rede_TEF; the parameter is used only for the TECBANN test further down.
    ''' </summary>
    Private Sub AdministrativoTEF(ByVal rede As String)
        Dim solicitacao As Pririro.Fiscal.TEF.SolicitacaoAdministrativa
        Dim retorno As Pririro.Fiscal.TEF.Transacao = Nothing

        ' Starts the loading indicator; the early exits below call Procedures.Loading_Fim before
        ' leaving.
        Procedures.Loading_Inicia()

        ' The keyboard is locked while the manager is checked and unlocked again on both the
        ' inactive and the active path.
        ImpressoraECF.TEF.TravarTeclado(True)
        Thread.Sleep(2000)

        Me.st_Status.Text = "Aguarde... Administrativo TEF " & Rede_TEF & "."
        Me.lbl_Produto.Text = "Aguarde... Administrativo TEF " & Rede_TEF & "."

        ' The folder pair is picked from Rede_TEF: HCARD and HIPERCARD share one pair, TECBAN and
        ' BANRISUL share another, and any other network falls to the default pair.
        Select Case Rede_TEF
            Case "HCARD", "HIPERCARD"
                ImpressoraECF.TEF.PathSolicitacao = "C:\HiperTEF\req"
                ImpressoraECF.TEF.PathResposta = "C:\HiperTEF\resp"

            Case "TECBAN"
                ImpressoraECF.TEF.PathSolicitacao = "C:\Tef_disc\req"
                ImpressoraECF.TEF.PathResposta = "C:\Tef_disc\resp"

            Case "BANRISUL"
                ImpressoraECF.TEF.PathSolicitacao = "C:\Tef_disc\req"
                ImpressoraECF.TEF.PathResposta = "C:\Tef_disc\resp"

            Case Else
                ImpressoraECF.TEF.PathSolicitacao = "C:\TEF_DIAL\REQ"
                ImpressoraECF.TEF.PathResposta = "C:\TEF_DIAL\RESP"
        End Select

        ' The manager check runs after the folders are set; if it is inactive, the keyboard is
        ' released, the operator is warned and the method ends without sending anything.
        If ImpressoraECF.TEF.GerenciadorAtivo() = False Then
            ImpressoraECF.TEF.TravarTeclado(False)
            Setar_Foco_Aplicacao(False)
            MsgBox("O GERENCIADOR PADRÃO NÃO ESTÁ ATIVO.", MsgBoxStyle.Critical, My.Application.Info.Title)
            Me.lbl_Produto.Text = "O Gerenciador Padrão não está ativo."

            Procedures.Loading_Fim()

            Exit Sub
        End If

        ImpressoraECF.TEF.TravarTeclado(False)
        Thread.Sleep(5000)

        ' Compares rede with "TECBANN" and then compares that Boolean with False, so the request
        ' block runs only when rede is not exactly "TECBANN"; for that value the method ends here
        ' with the waiting texts still shown.
        If rede = "TECBANN" = False Then
            Me.st_Status.Text = "Aguarde... Executando TEF Discado."
            Me.lbl_Produto.Text = "Aguarde... Executando TEF Discado."

            Try
                Me.st_Status.Text = "Aguarde... Iniciando Solicitação TEF."
                Me.lbl_Produto.Text = "Aguarde... Iniciando Solicitação TEF."

                solicitacao = ImpressoraECF.TEF.CriarSolicitacaoAdministrativa()

                Me.st_Status.Text = "Aguarde... Enviando Solicitação TEF."
                Me.lbl_Produto.Text = "Aguarde... Enviando Solicitação TEF."

                ' The request is sent only for the printer models listed in this case.
                Select Case Codigo_Modelo_Impressora
                    Case ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb
                        retorno = ImpressoraECF.TEF.EnviarSolicitacao(solicitacao)
                End Select

                ' Success needs both a Status of "0" and at least one receipt line. Status "0"
                ' with QuantidadeLinhas "2" goes to printing, while Status "0" with "0" lines goes
                ' to the message branch. And evaluates both sides, and CInt throws on non-numeric
                ' text, which lands in the general Catch.
                If retorno.Status = "0" And CInt(retorno.QuantidadeLinhas) > 0 Then
                    ' Receipts are printed before the transaction is settled. A successful print
                    ' confirms it and clears the stored transactions, while a failed print marks
                    ' it unconfirmed first and then cancels it.
                    If Imprimir_ComprovantesTEF(True) = True Then
                        Confirmar_TransacaoTEF()

                        ImpressoraECF.TEF.ClearTransacoes()
                    Else
                        Nao_Confirmar_TransacaoTEF()

                        Cancelar_TransacaoTEF()
                    End If

                    Me.lbl_Produto.Text = retorno.TextoOperador.ToUpper()
                Else
                    ' A rejection shows the operator text in a message box and, when the payment
                    ' field is enabled, returns focus there before ending.
                    Setar_Foco_Aplicacao(False)
                    MsgBox(retorno.TextoOperador.ToUpper(), MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    If txt_VlPagar.Enabled Then
                        txt_VlPagar.Focus()
                    End If

                    Me.lbl_Produto.Text = retorno.TextoOperador.ToUpper()

                    Procedures.Loading_Fim()

                    Exit Sub
                End If

                Procedures.Loading_Fim()

                Me.st_Status.Text = "Pronto."
                Me.lbl_Produto.Text = "Pronto."

            Catch Ex As Pririro.Fiscal.TEF.GerenciadorInativoException
                Me.lbl_Produto.Text = Ex.Message
            Catch Ex As Exception
                Me.lbl_Produto.Text = Ex.Message
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Puts the form back into item-entry mode: it adjusts the menus to the fiscal model, then
    ''' enables the entry controls and focuses the barcode field.
    ''' </summary>
    Public Sub Montar_Volta_Caixa_Venda()
        Try
            Me.lbl_Produto.Text = "Aguarde... Voltando Para Frente De Caixa."

            ' Only the Nfce and SatCfe/MfeCfe cases change menu visibility; for other models the
            ' menus are left as they are.
            Select Case Variaveis.Codigo_Modelo_Impressora
                ' For Nfce the cr_MenuFiscal group stays visible. It keeps the PAF-ECF records,
                ' CPF/CNPJ sales and operator report entries, plus separators 6 and 8.
                Case ModeloImpressora.Nfce
                    Me.mnu_Fiscal_LeituraX.Visible = False
                    Me.mnu_Fiscal_Arq_AC_1704.Visible = False
                    Me.mnu_Fiscal_LMF.Visible = False
                    Me.mnu_Fiscal_ARQUIVO_LMF.Visible = False
                    Me.mnu_Fiscal_ArqMFD.Visible = False
                    Me.mnu_Fiscal_IdentificacaoPAF.Visible = False
                    Me.mnu_Fiscal_TabIndiceTecnicoProducao.Visible = False
                    Me.mnu_Fiscal_Parametro_Configuracao.Visible = False
                    Me.mnu_Fiscal_Registros_PAFECF.Visible = True
                    Me.mnu_Fiscal_ReducaoZ.Visible = False
                    Me.mnu_Fiscal_MovRedZ.Visible = False
                    Me.mnu_Fiscal_EspelhoMFD.Visible = False
                    Me.mnu_Fiscal_Vendas_Identificadas_CPF_CNPJ.Visible = True
                    Me.mnu_Fiscal_Envio_FISCO_REDUCAOZ.Visible = False
                    Me.mnu_Fiscal_Envio_FISCO_ESTOQUE.Visible = False
                    Me.mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente.Visible = False
                    Me.mnu_Outras_Funcoes_Recarregar_Forma_Pagto.Visible = False
                    Me.mnu_Outras_Funcoes_NotaFiscalPaulista.Visible = False
                    Me.mnu_Outras_Funcoes_Relatorio_Operador.Visible = True
                    Me.mnu_Outras_Funcoes_Leitura_Memoria_Total.Visible = False
                    Me.mnu_Cadastros_WebServices_Estoque_RZ.Visible = False
                    Me.mnu_Cadastros_PAF_ECF.Visible = False
                    Me.mnu_Programar_ECF.Visible = False

                    Me.ToolStripMenuItem2.Visible = False
                    Me.ToolStripSeparator5.Visible = False
                    Me.ToolStripSeparator6.Visible = True
                    Me.ToolStripSeparator7.Visible = False
                    Me.ToolStripSeparator8.Visible = True
                    Me.ToolStripSeparator9.Visible = False
                    Me.ToolStripSeparator10.Visible = False

                    Me.cr_MenuFiscal.Visible = True
                    Me.cr_DemaisFuncoes.Visible = False
                ' The SAT and MFE models hide both menu groups and every separator, and the
                ' operator report is the only entry this branch shows; the NF-e registration
                ' entries are hidden here too.
                Case ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                    Me.mnu_Fiscal_Registros_PafNfceSc.Visible = False
                    Me.mnu_Fiscal_LeituraX.Visible = False
                    Me.mnu_Fiscal_Arq_AC_1704.Visible = False
                    Me.mnu_Fiscal_LMF.Visible = False
                    Me.mnu_Fiscal_ARQUIVO_LMF.Visible = False
                    Me.mnu_Fiscal_ArqMFD.Visible = False
                    Me.mnu_Fiscal_IdentificacaoPAF.Visible = False
                    Me.mnu_Fiscal_TabIndiceTecnicoProducao.Visible = False
                    Me.mnu_Fiscal_Parametro_Configuracao.Visible = False
                    Me.mnu_Fiscal_Registros_PAFECF.Visible = False
                    Me.mnu_Fiscal_ReducaoZ.Visible = False
                    Me.mnu_Fiscal_MovRedZ.Visible = False
                    Me.mnu_Fiscal_EspelhoMFD.Visible = False
                    Me.mnu_Fiscal_Vendas_Identificadas_CPF_CNPJ.Visible = False
                    Me.mnu_Fiscal_Envio_FISCO_REDUCAOZ.Visible = False
                    Me.mnu_Fiscal_Envio_FISCO_ESTOQUE.Visible = False
                    Me.mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente.Visible = False
                    Me.mnu_Outras_Funcoes_Recarregar_Forma_Pagto.Visible = False
                    Me.mnu_Outras_Funcoes_NotaFiscalPaulista.Visible = False
                    Me.mnu_Outras_Funcoes_Relatorio_Operador.Visible = True
                    Me.mnu_Outras_Funcoes_Leitura_Memoria_Total.Visible = False
                    Me.mnu_Cadastros_NFe.Visible = False
                    Me.mnu_Cadastros_NFe_Outras.Visible = False
                    Me.mnu_Cadastros_WebServices_Estoque_RZ.Visible = False
                    Me.mnu_Cadastros_PAF_ECF.Visible = False
                    Me.mnu_Programar_ECF.Visible = False

                    Me.ToolStripMenuItem2.Visible = False
                    Me.ToolStripSeparator5.Visible = False
                    Me.ToolStripSeparator6.Visible = False
                    Me.ToolStripSeparator7.Visible = False
                    Me.ToolStripSeparator8.Visible = False
                    Me.ToolStripSeparator9.Visible = False
                    Me.ToolStripSeparator10.Visible = False

                    Me.cr_MenuFiscal.Visible = False
                    Me.cr_DemaisFuncoes.Visible = False
            End Select

            ' Opening the till and starting a sale are disabled, while quantity change, item and
            ' receipt cancellation, closing the sale and item entry are enabled.
            Me.mnu_Outras_Funcoes_AbrirCaixa.Enabled = False
            Me.mnu_Outras_Funcoes_IniciarVenda.Enabled = False
            Me.lbl_Altera_Quantidade.Enabled = True
            Me.lbl_Cancela_Item.Enabled = True
            Me.lbl_Cancelar_Cupom.Enabled = True
            Me.lbl_Fechar_Venda.Enabled = True
            Me.pnl_Dados_Produto.Enabled = True
            ' The payment panel is hidden and the barcode field is focused last, after it is
            ' enabled, since a disabled control cannot take focus.
            Me.pnl_Pagamento.Visible = False
            Me.txt_Codigo_Barra.Enabled = True
            Me.txt_NrQuantidade.Enabled = True
            Me.txt_Codigo_Barra.Focus()
            Me.lbl_Produto.Text = "PDV PRONTO."
        Catch ex As Exception
            ' The error text is sent to Trata_Erros with the current method name appended, so the
            ' log shows which step failed.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only after FormClosing has let the close through. It releases the printer connection
    ''' for the listed models, then exits the application.
    ''' </summary>
    Private Sub frm_Principal_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' An empty manufacture number or query-only mode skips the release and goes straight
            ' to Application.Exit.
            If Nr_Fabricacao <> "" Then
                If X_Somente_Consulta Then
                Else
                    ' Daruma, Pririro, Nfce, SatCfe and MfeCfe have no case here, so nothing is
                    ' released for them.
                    Select Case Codigo_Modelo_Impressora
                        Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet 'FISCNET
                            ' The FiscNet models clear the parameters, end the driver using the
                            ' stored iRetorno_FiscNet, and then check the printer's return.
                            FiscNet_Limpa_Parametros()
                            DLLG2_EncerraDriver(CInt(iRetorno_FiscNet))
                            FiscNet_Verifica_iRetorno_Impressora("Fechando Sistema - DLLG2_IniciaDriver", True)
                        Case ModeloImpressora.Epson 'EPSON
                            iRetorno = EPSON_Serial_Fechar_Porta()
                            ' Epson routines report success as 0. Elgin, Sweda and Pririro below
                            ' report success as 1.
                            If iRetorno <> 0 Then
                                Epson_Verifica_iRetorno_Impressora("Fechando Sistema - EPSON_Serial_Fechar_Porta")
                            End If
                        Case ModeloImpressora.ElginX5 'ELGIN
                            iRetorno = Elgin_FechaPortaSerial()
                            If iRetorno <> 1 Then
                                Elgin_Verifica_iRetorno_Impressora("Fechando Sistema - Elgin_FechaPortaSerial")
                            End If
                        Case ModeloImpressora.Sweda 'SWEDA
                            iRetorno = ECF_FechaPortaSerial()
                            If iRetorno <> 1 Then
                                Sweda_Verifica_iRetorno_Impressora("Fechando Sistema - ECF_FechaPortaSerial")
                            End If
                        Case ModeloImpressora.PririroUsb 'PRIRIRO
                            iRetorno = Pririro_FI_FechaPortaSerial()
                            If iRetorno <> 1 Then
                                Pririro_Verifica_iRetorno_Impressora("Fechando Sistema - Pririro_FI_FechaPortaSerial", False)
                            End If
                    End Select
                End If
            End If

            ' Reached whether or not a release step reported an error, as long as nothing threw.
            Application.Exit()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Blocks the close while a fiscal receipt is still open by setting e.Cancel to True, and each
    ''' printer model reads that state its own way. Nothing is checked when the Tag marks a failed
    ''' SQL Server connection, when Nr_Fabricacao is empty, or in query-only mode.
    ''' </summary>
    Private Sub frm_Principal_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' These receive output from the Daruma and PririroUsb state queries.
        Dim X_iRetorno As Integer
        Dim X_iEstado As Integer

        Try
            If Me.Tag = "FALHA CONEXÃO SQL SERVER" Then
            Else
                If Not Nr_Fabricacao = "" Then
                    If X_Somente_Consulta = False Then
                        Me.lbl_Produto.Text = "Aguarde... Verificando Estado da Impressora."

                        Select Case Codigo_Modelo_Impressora
                            Case ModeloImpressora.Pririro
                                ' Any exception from the state query is swallowed, so the close
                                ' goes on with e.Cancel left as it was.
                                Try
                                    If ImpressoraECF.VerificarEstado().CupomFiscalAberto Then
                                        MsgBox("CUPOM FISCAL ABERTO! FINALIZE OU CANCELE O CUPOM.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                        e.Cancel = True
                                    Else
                                        e.Cancel = False
                                    End If
                                Catch ex As Exception

                                End Try
                            Case ModeloImpressora.Daruma 'DARUMA
                                Dim X_Estado As String = Space(2)

                                iRetorno = rCFVerificarStatus_ECF_Daruma(X_Estado, X_iRetorno)
                                If iRetorno <> 1 Then
                                    Call DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                End If

                                ' Val followed by CStr normalises the returned state, so text such
                                ' as "00" or " 0" becomes "0"; any other value counts as an open
                                ' receipt.
                                X_Estado = CStr(Val(X_Estado))

                                If Not X_Estado = "0" Then
                                    MsgBox("CUPOM FISCAL ABERTO! FINALIZE OU CANCELE O CUPOM.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    e.Cancel = True
                                Else
                                    e.Cancel = False
                                End If
                            Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet 'FISCNET
                                Dim X_Retorno As String = String.Empty

                                ' If reading the DocumentoAberto indicator fails, the handler
                                ' returns without touching e.Cancel; a returned "1" blocks the
                                ' close.
                                If Not FiscNet_Obtem_Retornos(X_Retorno, "Fechando Sistema", "LeIndicador", "NomeIndicador", "DocumentoAberto", 7, True) Then
                                    Exit Sub
                                End If

                                If X_Retorno = "1" Then
                                    MsgBox("CUPOM FISCAL ABERTO! FINALIZE OU CANCELE O CUPOM.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    e.Cancel = True
                                Else
                                    e.Cancel = False
                                End If
                            Case ModeloImpressora.Epson 'EPSON
                                Dim X_Estado As String = Space(56)

                                iRetorno = EPSON_Obter_Estado_Cupom(X_Estado)
                                If iRetorno <> 0 Then
                                    Epson_Verifica_iRetorno_Impressora("Fechando Sistema - EPSON_Obter_Estado_Cupom")
                                End If

                                ' The first two characters are tested even when the call reported
                                ' an error, after the error routine has run.
                                If Mid(X_Estado, 1, 2) = "01" Then 'Cupom Aberto
                                    MsgBox("CUPOM FISCAL ABERTO! FINALIZE OU CANCELE O CUPOM.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    e.Cancel = True
                                Else
                                    e.Cancel = False
                                End If
                            Case ModeloImpressora.ElginX5 'ELGIN
                                ' Fills iAck and the three status values, which are not declared
                                ' in this method; the receipt test then looks only at iSt1.
                                iRetorno = Elgin_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                                If iRetorno <> 1 Then
                                    If Elgin_Verifica_iRetorno_Impressora("Fechando Sistema - Elgin_VerificaEstadoImpressoraMFD") = False Then
                                        e.Cancel = True
                                    End If
                                End If

                                If iSt1 = 2 Then
                                    MsgBox("CUPOM FISCAL ABERTO! FINALIZE OU CANCELE O CUPOM", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    e.Cancel = True
                                Else
                                    e.Cancel = False
                                End If
                            Case ModeloImpressora.Sweda 'SWEDA
                                iRetorno = ECF_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                                If iRetorno <> 1 Then
                                    If Sweda_Verifica_iRetorno_Impressora("Fechando Sistema - ECF_VerificaEstadoImpressoraMFD") = False Then
                                        e.Cancel = True
                                    End If
                                End If

                                If iSt1 = 2 Then
                                    MsgBox("CUPOM FISCAL ABERTO! FINALIZE OU CANCELE O CUPOM", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    e.Cancel = True
                                Else
                                    e.Cancel = False
                                End If

                            Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                                ' For electronic models the shared flag X_Cupom_Aberto_NFCE_SAT
                                ' decides. With no open receipt, ValidarNfceEmContingencia
                                ' returning True still blocks the close.
                                If Variaveis.X_Cupom_Aberto_NFCE_SAT Then
                                    MsgBox("CUPOM FISCAL ABERTO! FINALIZE OU CANCELE O CUPOM", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    e.Cancel = True
                                Else
                                    If Me.ValidarNfceEmContingencia() Then
                                        e.Cancel = True
                                    Else
                                        e.Cancel = False
                                    End If
                                End If

                            Case ModeloImpressora.PririroUsb
                                iRetorno = Pririro_FI_FlagsFiscais(X_iEstado)
                                If iRetorno <> 1 Then
                                    Pririro_Verifica_iRetorno_Impressora("Fechando Sistema - Pririro_FI_FlagsFiscais", False)
                                End If
                                ' Only the exact flag values 1, 33, 35 and 37 block the close; any
                                ' other value lets it through.
                                If X_iEstado = 1 Or X_iEstado = 33 Or X_iEstado = 35 Or X_iEstado = 37 Then
                                    MsgBox("CUPOM FISCAL ABERTO! FINALIZE OU CANCELE O CUPOM", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    e.Cancel = True
                                Else
                                    e.Cancel = False
                                End If
                        End Select
                    End If

                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Enables the subtotal, total and change labels together; it only turns them on and never
    ''' disables them.
    ''' </summary>
    Private Sub HabilitarCamposTotais()
        Me.lab_VlSubTotal_Venda.Enabled = True
        Me.lab_VlTotal_Venda.Enabled = True
        Me.lbl_VlSubTotal_Venda.Enabled = True
        Me.lbl_VlTotal_Venda.Enabled = True
        Me.lbl_Troco.Enabled = True
    End Sub

End Class

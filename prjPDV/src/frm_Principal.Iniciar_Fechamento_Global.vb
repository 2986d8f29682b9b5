' Closes a sale and resets the point-of-sale screen, as part of a form class that drives several
' fiscal printer models through a Select Case on Variaveis.Codigo_Modelo_Impressora.
' Iniciar_Fechamento_Global checks that the sale has items and that the printer is configured,
' asks the printer for its subtotal, and shows the locally calculated total. It then resolves the
' payment form and hands off to Montar_Fechamento_Venda_Global and CalcularTroco.
' Montar_Caixa_Aberto_Global puts the screen back in the idle "PDV LIVRE" state, with menus shown
' or hidden by printer model and by the state code in st_UF. Montar_Cabecalho_Cupom_Global reads
' the company identification and header text from the printer into local buffers. State is shared
' through the global Variaveis module and form members such as Vl_Total, Cd_DAV and
' Dados_Lancamento_Importar, and each of the three methods sends exceptions to Trata_Erros instead
' of rethrowing.
Imports System.Text
Imports Mivorio.Empresarial.Repositorio.Cadastros

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    '### informações importantes para a emissão ####'
#Region "          === Funções e Métodos To Terminar Venda Global ==="

    ''' <summary>
    ''' Starts the payment stage of the current sale. Early Exit Sub paths skip the "Pronto." reset
    ''' at the end, so the status bar keeps whatever it last showed.
    ''' </summary>
    Sub Iniciar_Fechamento_Global()
        Try
            Dim Vrt_Subtotal As String = String.Empty
            ' Builds a separator line plus a "TOTAL R$" line. The builder is released further down
            ' without being read in this method.
            Dim DadosReferenciasPririro As New StringBuilder(200)
            ' After the Split below, index 0 holds the configured payment code and index 1 the
            ' payment name, which may be swapped for the printer's own name.
            Dim Vrt_Forma_Pagamento() As String  '### Forma de Pagamento separada com seu código configurado e a forma pela impressora (ECF) '

            Dim Forma_Pagamento_ECF As String

            Dim Itens_ECF As Long

            ' Counts the sale items. ModeloImpressora.Pririro reads its in-memory coupon item
            ' list; every other model counts rows in TBL_PDV_ITENS for the PDV number typed in
            ' st_PDV.
            If Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.Pririro Then
                Itens_ECF = Variaveis.ImpressoraECF.Cupom.ItensVendidos.Count
            Else
                ' The filter is built by concatenating the st_PDV text into the condition string,
                ' so that text must be a plain number for the count to match.
                Itens_ECF = Funcoes.Busca_Count("TBL_PDV_ITENS", "CD_PDV = " & st_PDV.Text)
            End If

            ' With no items there is nothing to close, and the method leaves without touching the
            ' screen.
            If Itens_ECF <= 0 Then
                Exit Sub
            End If
            ' Normalizes discount and surcharge so later total calculations never see a
            ' non-numeric value: blank or text values become 0.
            If Not IsNumeric(Variaveis.Vl_Desconto) Then
                Variaveis.Vl_Desconto = 0
            End If

            If Not IsNumeric(Variaveis.Vl_Acrescimo) Then
                Variaveis.Vl_Acrescimo = 0
            End If

            ' Only the physical fiscal printer models are checked here. Nfce and SatCfe skip the
            ' configuration test.
            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb
                    If Verifica_Configuracao_ECF() = False Then
                        ' A bad printer configuration cancels the whole coupon before any payment
                        ' UI is shown.
                        Cancelar_Cupom_Global(False, False)
                        Exit Sub
                    End If
            End Select

            st_Status.Text = "Aguarde... Iniciando Fechamento."
            lbl_Produto.Text = "Aguarde... Iniciando Fechamento."

            '### iniciar o fechamento da venda'
            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro
                    Formata_Campos()
                Case ModeloImpressora.Daruma
                    Vrt_Subtotal = Space(12)
                    Variaveis.iRetorno = rCFSubTotal_ECF_Daruma(Vrt_Subtotal)
                    ' Success codes differ by model: most cases treat 1 as success, but the case
                    ' on the 20-character buffer treats 0 as success. A failure only shows the
                    ' printer's message and does not stop the closing.
                    If Not Variaveis.iRetorno = 1 Then
                        DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                    End If
                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                    ' FiscNet_Obtem_Retornos returns False on failure, and the method stops there,
                    ' unlike the other models, which carry on after reporting.
                    If Not FiscNet_Obtem_Retornos(Vrt_Subtotal, "Iniciar Fechamento", "LeMoeda", "NomeDadoMonetario", "TotalDocLiquido", 7, True) Then Exit Sub
                Case ModeloImpressora.Epson 'Epson'
                    Vrt_Subtotal = Space(20)
                    Variaveis.iRetorno = EPSON_Fiscal_Obter_SubTotal(Vrt_Subtotal)
                    If Not Variaveis.iRetorno = 0 Then
                        Epson_Verifica_iRetorno_Impressora("Inicia Fechamento - EPSON_Fiscal_Obter_SubTotal")
                    End If
                Case ModeloImpressora.ElginX5 'Elgin'
                    Vrt_Subtotal = Space(14)
                    Variaveis.iRetorno = Elgin_SubTotal(Vrt_Subtotal)
                    If Not Variaveis.iRetorno = 1 Then
                        Elgin_Verifica_iRetorno_Impressora("Inicia Fechamento - Elgin_SubTotal")
                    End If
                Case ModeloImpressora.Sweda 'ECF Sweda'
                    Vrt_Subtotal = Space(14)
                    Variaveis.iRetorno = ECF_SubTotal(Vrt_Subtotal)
                    If Not Variaveis.iRetorno = 1 Then
                        Sweda_Verifica_iRetorno_Impressora("Inicia Fechamento - ECF_SubTotal")
                    End If
                Case ModeloImpressora.PririroUsb 'Pririro'
                    ' This case checks Variaveis.iRetorno as left by whatever printer call ran
                    ' last, because no subtotal call is made here.
                    If Not Variaveis.iRetorno = 1 Then
                        Pririro_Verifica_iRetorno_Impressora("Inicia Fechamento - Pririro_FI_SubTotal", False)
                    End If
            End Select

            ' The value shown and stored comes from CalcularTotalCupom(True), replacing whatever
            ' the printer wrote into Vrt_Subtotal. Me.Vl_Total takes the implicit numeric
            ' conversion of that string.
            Vrt_Subtotal = CalcularTotalCupom(True)
            Me.Vl_Total = Vrt_Subtotal
            ' The "N" format uses group separators and two decimals in the current culture, for
            ' example 1234.5 becomes "1,234.50" under en-US.
            txt_VlPagar.Text = Me.Vl_Total.ToString("N")
            Formata_Campos()

            ' 65 underscores make the separator. "TOTAL R$" (8 characters) plus the subtotal
            ' padded left to 43 gives a 51-character total line.
            DadosReferenciasPririro.Append("_"c, 65)
            DadosReferenciasPririro.Append(ControlChars.NewLine)
            DadosReferenciasPririro.Append("TOTAL R$")
            DadosReferenciasPririro.AppendFormat(Vrt_Subtotal.ToString.PadLeft(43, " "))
            DadosReferenciasPririro.Append(ControlChars.NewLine)

            ZerarCmbFormaPagamento()
            cmb_FormaPagamento.Focus()

            ' A sale imported with a CPF/CNPJ keeps the imported customer; otherwise the default
            ' customer from Variaveis is shown.
            If Me.Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade IsNot Nothing Then
                txt_Cliente.Text = Me.Dados_Lancamento_Importar.Cd_Entidade
                lbl_Cliente.Text = Me.Dados_Lancamento_Importar.Ds_Nome_Entidade
            Else
                txt_Cliente.Text = Variaveis.Cd_Cliente
                lbl_Cliente.Text = Variaveis.Ds_Cliente
            End If

            ' The combo text is expected to look like "3 - DINHEIRO", giving {"3", "DINHEIRO"} and
            ' code "3". With no numeric first part, such as "DINHEIRO", the previous
            ' Cd_Forma_Pagamento is kept.
            Vrt_Forma_Pagamento = Split(cmb_FormaPagamento.Text, " - ")
            Variaveis.Cd_Forma_Pagamento = If(IsNumeric(Vrt_Forma_Pagamento(0)), Vrt_Forma_Pagamento(0), Variaveis.Cd_Forma_Pagamento)

            '### Carregar a Forma de Pagamento de acordo com a Impressora Fiscal Selecionada '
            st_Status.Text = "Aguarde... Pesquisando Forma De Pagamento ECF."

            ' Vetor_Forma_Pagamento runs in parallel with the combo items, so SelectedIndex picks
            ' the printer-side name for the chosen payment. A blank entry leaves the name taken
            ' from the combo text.
            Forma_Pagamento_ECF = Vetor_Forma_Pagamento(cmb_FormaPagamento.SelectedIndex)
            If Not Trim(Forma_Pagamento_ECF) = "" Then
                Vrt_Forma_Pagamento(1) = Forma_Pagamento_ECF
            End If

            ' The actual close-out runs only after the total, customer and payment code have been
            ' set above, because it runs against that state.
            Call Montar_Fechamento_Venda_Global()

            ' Clears the locals once the close-out has been handed off.
            Vrt_Subtotal = Nothing
            DadosReferenciasPririro = Nothing
            Vrt_Forma_Pagamento = Nothing

            ' Change is computed last, against the total set in Me.Vl_Total.
            CalcularTroco()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
        ' Runs after normal completion or after a caught exception, but not after any Exit Sub
        ' above.
        st_Status.Text = "Pronto."
        lbl_Produto.Text = "Pronto."
    End Sub

#End Region

#Region "          === Montar o Caixa Aberto para Iniciar uma Venda Global ==="

    ''' <summary>
    ''' Resets the form to the idle till state. When terminaVendaGlobal is True, the DAV codes and
    ''' the payment combo are kept, so a just-finished global sale can still use them. Cd_Pre_Venda
    ''' is reset in both cases.
    ''' </summary>
    Sub Montar_Caixa_Aberto_Global(Optional terminaVendaGlobal As Boolean = False)
        Try
            ' X_TEF_Dedicado is compared as the string "True". When it matches, the dedicated TEF
            ' object is dropped.
            If Variaveis.X_TEF_Dedicado = "True" Then Variaveis.TefDedicado = Nothing

            lbl_Produto.Text = "PDV LIVRE"

            mnu_Outras_Funcoes_AbrirCaixa.Enabled = False
            mnu_Outras_Funcoes_IniciarVenda.Enabled = True
            mnu_Outras_Funcoes_Desconto.Enabled = False
            mnu_Outras_Funcoes_Acrescimos.Enabled = False
            mnu_Outras_Funcoes_Configurar_Grid.Visible = False
            mnu_Outras_Funcoes_ComunicacaoECF.Visible = False

            mnu_Fiscal_PreVenda.Enabled = True
            mnu_Fiscal_AbrirDAV.Enabled = True
            mnu_Fiscal_AbrirDAVOS.Enabled = True

            mnu_Fiscal_TEF_CancelamentoCNC.Visible = False

            mnu_Cadastros_PAF_ECF.Visible = False

            ' Menu layout depends on printer model. The fiscal-printer models vary further by
            ' state code, while Nfce and SatCfe hide most of the fiscal menu entries.
            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb
                    mnu_Outras_Funcoes_Recarregar_Forma_Pagto.Visible = True

                    ' For BA, ES and PB the manual-invoice item and its separator are hidden; DF
                    ' and TO hide the two send-to-tax-office items; any other state keeps the
                    ' manual-invoice item visible but disabled.
                    Select Case st_UF.Text
                        Case "BA", "ES", "PB"
                            mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente.Visible = False
                            Me.ToolStripSeparator10.Visible = False

                        Case "DF", "TO"
                            mnu_Fiscal_Envio_FISCO_REDUCAOZ.Visible = False
                            mnu_Fiscal_Envio_FISCO_ESTOQUE.Visible = False

                        Case Else
                            mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente.Enabled = False
                    End Select
                Case ModeloImpressora.Nfce
                    mnu_Fiscal_LeituraX.Visible = False
                    mnu_Fiscal_Arq_AC_1704.Visible = False
                    mnu_Fiscal_LMF.Visible = False
                    mnu_Fiscal_ARQUIVO_LMF.Visible = False
                    mnu_Fiscal_ArqMFD.Visible = False
                    ' These entries appear only when the state text contains "SC" and the
                    ' repository returns 2 for that state. The repository is queried again for
                    ' each of the four entries.
                    mnu_Fiscal_IdentificacaoPAF.Visible = If(st_UF.Text.Contains("SC") AndAlso _entidadeRepositorio.ObterCodigoConfiguracaoPafEcPorEstado(st_UF.Text) = 2, True, False)
                    mnu_Fiscal_TabIndiceTecnicoProducao.Visible = False
                    mnu_Fiscal_Parametro_Configuracao.Visible = False
                    mnu_Fiscal_Registros_PAFECF.Visible = If(st_UF.Text.Contains("SC") AndAlso _entidadeRepositorio.ObterCodigoConfiguracaoPafEcPorEstado(st_UF.Text) = 2, True, False)
                    mnu_Fiscal_Registros_PafNfceSc.Visible = If(st_UF.Text.Contains("SC") AndAlso _entidadeRepositorio.ObterCodigoConfiguracaoPafEcPorEstado(st_UF.Text) = 2, True, False)
                    mnu_Fiscal_ReducaoZ.Visible = False
                    mnu_Fiscal_MovRedZ.Visible = False
                    mnu_Fiscal_EspelhoMFD.Visible = False
                    mnu_Fiscal_Vendas_Identificadas_CPF_CNPJ.Visible = If(st_UF.Text.Contains("SC") AndAlso _entidadeRepositorio.ObterCodigoConfiguracaoPafEcPorEstado(st_UF.Text) = 2, True, False)
                    mnu_Fiscal_Envio_FISCO_REDUCAOZ.Visible = False
                    mnu_Fiscal_Envio_FISCO_ESTOQUE.Visible = False
                    mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente.Visible = False
                    mnu_Outras_Funcoes_Recarregar_Forma_Pagto.Visible = False
                    mnu_Outras_Funcoes_NotaFiscalPaulista.Visible = False
                    mnu_Outras_Funcoes_Relatorio_Operador.Visible = True
                    mnu_Outras_Funcoes_Leitura_Memoria_Total.Visible = False
                    mnu_Cadastros_WebServices_Estoque_RZ.Visible = False
                    mnu_Programar_ECF.Visible = False
                    ToolStripMenuItem2.Visible = False
                    ToolStripSeparator5.Visible = False
                    ' For Nfce, separators 6 and 8 and the fiscal menu follow only the "SC" test,
                    ' without the repository lookup.
                    ToolStripSeparator6.Visible = If(st_UF.Text.Contains("SC"), True, False)
                    ToolStripSeparator7.Visible = False
                    ToolStripSeparator8.Visible = If(st_UF.Text.Contains("SC"), True, False)
                    ToolStripSeparator9.Visible = False
                    ToolStripSeparator10.Visible = False

                    cr_MenuFiscal.Visible = If(st_UF.Text.Contains("SC"), True, False)
                    cr_DemaisFuncoes.Visible = False

                ' SAT mode hides every fiscal-printer entry, the NF-e registration items and both
                ' menu containers, whatever the state.
                Case ModeloImpressora.SatCfe
                    mnu_Fiscal_LeituraX.Visible = False
                    mnu_Fiscal_Arq_AC_1704.Visible = False
                    mnu_Fiscal_LMF.Visible = False
                    mnu_Fiscal_ARQUIVO_LMF.Visible = False
                    mnu_Fiscal_ArqMFD.Visible = False
                    mnu_Fiscal_IdentificacaoPAF.Visible = False
                    mnu_Fiscal_TabIndiceTecnicoProducao.Visible = False
                    mnu_Fiscal_Parametro_Configuracao.Visible = False
                    mnu_Fiscal_Registros_PAFECF.Visible = False
                    mnu_Fiscal_ReducaoZ.Visible = False
                    mnu_Fiscal_MovRedZ.Visible = False
                    mnu_Fiscal_EspelhoMFD.Visible = False
                    mnu_Fiscal_Vendas_Identificadas_CPF_CNPJ.Visible = False
                    mnu_Fiscal_Envio_FISCO_REDUCAOZ.Visible = False
                    mnu_Fiscal_Envio_FISCO_ESTOQUE.Visible = False
                    mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente.Visible = False
                    mnu_Outras_Funcoes_Recarregar_Forma_Pagto.Visible = False
                    mnu_Outras_Funcoes_NotaFiscalPaulista.Visible = False
                    mnu_Outras_Funcoes_Relatorio_Operador.Visible = True
                    mnu_Outras_Funcoes_Leitura_Memoria_Total.Visible = False
                    mnu_Cadastros_NFe.Visible = False
                    mnu_Cadastros_NFe_Outras.Visible = False

                    mnu_Cadastros_WebServices_Estoque_RZ.Visible = False
                    ToolStripMenuItem2.Visible = False
                    ToolStripSeparator5.Visible = False
                    ToolStripSeparator6.Visible = False
                    ToolStripSeparator7.Visible = False
                    ToolStripSeparator8.Visible = False
                    ToolStripSeparator9.Visible = False
                    ToolStripSeparator10.Visible = False

                    cr_MenuFiscal.Visible = False
                    cr_DemaisFuncoes.Visible = False
            End Select

            '### Iinicializar os Campos da Tela Principal [nome_jan = frm_principal]'
            txt_NrQuantidade.Enabled = False
            ' Numeric literals assigned to Text are converted to strings by Visual Basic, so these
            ' fields show "1" and "0".
            txt_NrQuantidade.Text = 1
            txt_VlPagar.Enabled = False
            txt_VlPagar.Text = 0

            txt_VlUnitario.Text = 0

            txt_Codigo_Barra.Enabled = True
            txt_Codigo_Barra.Text = ""
            ' The cursor starts on the barcode field so the next scan begins a new sale.
            txt_Codigo_Barra.Focus()

            lbl_VlSubTotal_Produto.Text = 0
            lbl_VlSubTotal_Venda.Text = 0
            lbl_VlTotal_Venda.Text = 0
            lbl_Pessoa_Compradora.Text = ""
            lbl_Convenio.Text = ""

            ' Only quantity change and the product panel stay active in the idle state;
            ' cancel-item, close-sale and the payment panel wait for a sale in progress.
            lbl_Altera_Quantidade.Enabled = True 'True para Caixa Livre e False para Não'
            lbl_Cancela_Item.Enabled = False 'True para Caixa Livre e False para Não'
            lbl_Fechar_Venda.Enabled = False 'True para Caixa Livre e False para Não'
            pnl_Dados_Produto.Enabled = True 'True para Caixa Livre e False para Não'
            pnl_Pagamento.Enabled = False
            pnl_Pagamento.Visible = False

            cmb_FormaPagamento.Enabled = True 'True para Caixa Livre e False para Não'
            lab_FormaPagamento.Enabled = True 'True para Caixa Livre e False para Não'
            st_Parcelas_PDV.Text = ""

            dgv_Produtos.DataSource = Nothing
            ' A new import object replaces the previous one, so the next closing does not reuse
            ' the last imported customer.
            Me.Dados_Lancamento_Importar = New Dados_Importar_Cupom

            ' Clears the CNPJ and PAF messages captured at the start or end of the previous
            ' coupon.
            Variaveis.Nr_CNPJ_Termina_Venda_Cupom = ""
            Variaveis.Nr_CNPJ_Inicia_Venda_Cupom = ""
            Variaveis.Informou_Nr_CNPJ_Termina_Venda_Cupom = ""
            Variaveis.Informou_Nr_CNPJ_Inicio_Venda_Cupom = ""
            Variaveis.Mensagem_Conferencia_PAFECF = ""
            If Not terminaVendaGlobal Then
                Cd_DAV = 0
                Cd_DAV_OS = 0
                ZerarCmbFormaPagamento()
            End If
            Cd_Pre_Venda = 0

            Variaveis.Pesquisou_Produto_Balanca_Codigo_Multipo = False

            st_Status.Text = "PRONTO."
            lbl_Produto.Text = "PDV LIVRE"
            Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "          === Funções e Métodos To Enviar Autorização Impressoras ==="

    ''' <summary>
    ''' Reads the company CNPJ, state registration and header text from the printer, each model with
    ''' its own calls and buffer sizes. Models without a case here, including
    ''' ModeloImpressora.Pririro, Nfce and SatCfe, read nothing.
    ''' </summary>
    Private Sub Montar_Cabecalho_Cupom_Global()
        Try
            st_Status.Text = "Aguarde... Montando Cabeçalho Cupom."

            Dim Nr_CNPJ_Empresa As String = String.Empty
            Dim Nr_Inscricao_Estadual_Empresa As String = String.Empty
            Dim Ds_Cabecalho_Empresa As String = String.Empty
            Dim Ds_Retorno As String = String.Empty
            Dim Ds_Retorno_IE As String = String.Empty
            Dim Ds_Retorno_Cabecalho As String = String.Empty
            ' Default 48-character buffer, reset again in the case that fills it.
            Dim Nr_Serie0 As String = Space(48)

            '=== Preencher os Dados do Cabeçalho do Cupom Fiscal ==='
            Select Case Variaveis.Codigo_Modelo_Impressora

                Case ModeloImpressora.Daruma 'Daruma'
                    Nr_CNPJ_Empresa = Space(20)
                    Nr_Inscricao_Estadual_Empresa = Space(18)
                    Ds_Cabecalho_Empresa = Space(438)

                    Ds_Retorno = Space(20)
                    Ds_Retorno_IE = Space(20)
                    Ds_Retorno_Cabecalho = Space(317)

                    ' Each value is requested into its own padded buffer and then trimmed. A non-1
                    ' return shows the printer message but still assigns the buffer content.
                    Variaveis.iRetorno = rRetornarInformacao_ECF_Daruma(90, Ds_Retorno)
                    If Not Variaveis.iRetorno = 1 Then
                        DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                    End If
                    Nr_CNPJ_Empresa = Trim(Ds_Retorno)

                    Variaveis.iRetorno = rRetornarInformacao_ECF_Daruma(91, Ds_Retorno_IE)
                    If Not Variaveis.iRetorno = 1 Then
                        DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                    End If
                    Nr_Inscricao_Estadual_Empresa = Trim(Ds_Retorno_IE)

                    Variaveis.iRetorno = rRetornarInformacao_ECF_Daruma(132, Ds_Retorno_Cabecalho)
                    If Not Variaveis.iRetorno = 1 Then
                        DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                    End If
                    Ds_Cabecalho_Empresa = Trim(Ds_Retorno_Cabecalho)
                    ' The header text is cut to its first 19 characters after trimming.
                    Ds_Cabecalho_Empresa = Mid(Ds_Cabecalho_Empresa, 1, 19)

                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                    ' Each read stops the method on failure, leaving the status text at "Montando
                    ' Cabeçalho Cupom".
                    If Not FiscNet_Obtem_Retornos(Nr_CNPJ_Empresa, "Montar Cabeçalho Cupom", "LeTexto", "NomeTexto", "CNPJ", 7, True) Then Exit Sub
                    If Not FiscNet_Obtem_Retornos(Nr_Inscricao_Estadual_Empresa, "Montar Cabeçalho Cupom", "LeTexto", "NomeTexto", "IE", 7, True) Then Exit Sub
                    If Not FiscNet_Obtem_Retornos(Ds_Cabecalho_Empresa, "Montar Cabeçalho Cupom", "LeTexto", "NomeTexto", "Cliche", 7, True) Then Exit Sub

                Case ModeloImpressora.Epson 'Epson'
                    Nr_CNPJ_Empresa = Space(20)
                    Nr_Inscricao_Estadual_Empresa = Space(20)
                    Ds_Cabecalho_Empresa = Space(438)

                    Ds_Retorno_Cabecalho = Space(161)
                    Nr_Serie0 = Space(48)

                    ' One 48-character user-data buffer holds both identifiers.
                    Variaveis.iRetorno = EPSON_Obter_Dados_Usuario(Nr_Serie0)
                    If Not Variaveis.iRetorno = 0 Then
                        Epson_Verifica_iRetorno_Impressora("Montar Cabecalho Cupom - EPSON_Obter_Dados_Usuario")
                    End If

                    ' Characters 1-18 are the CNPJ, and characters 19-33 (15 characters) are the
                    ' state registration.
                    Nr_CNPJ_Empresa = Mid(Nr_Serie0, 1, 18)      'para epson vai de 1 a 18 os 14 digtios mais 6 letras necessarions
                    Nr_Inscricao_Estadual_Empresa = Mid(Nr_Serie0, 19, 15)

                    Variaveis.iRetorno = EPSON_Obter_Cliche_Usuario(Ds_Retorno_Cabecalho)
                    If Not Variaveis.iRetorno = 0 Then
                        Epson_Verifica_iRetorno_Impressora("Montar Cabecalho Cupom - EPSON_Obter_Cliche_Usuario")
                    End If
                    ' Only the first 40 of the 161 header characters are kept.
                    Ds_Cabecalho_Empresa = Mid(Ds_Retorno_Cabecalho, 1, 40)
                Case ModeloImpressora.ElginX5 'Elgin'
                    Nr_CNPJ_Empresa = Space(18)
                    Nr_Inscricao_Estadual_Empresa = Space(15)
                    Ds_Cabecalho_Empresa = Space(186)

                    ' CNPJ and state registration come back in one call, through 18- and
                    ' 15-character buffers.
                    Variaveis.iRetorno = Elgin_CGC_IE(Nr_CNPJ_Empresa, Nr_Inscricao_Estadual_Empresa)
                    If Not Variaveis.iRetorno = 1 Then
                        Elgin_Verifica_iRetorno_Impressora("Montar Cabecalho Cupom - Elgin_CGC_IE")
                    End If

                    Variaveis.iRetorno = Elgin_ClicheProprietario(Ds_Cabecalho_Empresa)
                    If Not Variaveis.iRetorno = 1 Then
                        Elgin_Verifica_iRetorno_Impressora("Montar Cabecalho Cupom - Elgin_ClicheProprietario")
                    End If

                Case ModeloImpressora.Sweda   ' Sweda'
                    Nr_CNPJ_Empresa = Space(20)
                    Nr_Inscricao_Estadual_Empresa = Space(20)
                    Ds_Cabecalho_Empresa = Space(420)
                    ' Three separate calls fill the 20-, 20- and 420-character buffers. Each
                    ' failure is reported, and the next read still runs.
                    Variaveis.iRetorno = ECF_CNPJMFD(Nr_CNPJ_Empresa)
                    If Not Variaveis.iRetorno = 1 Then
                        Sweda_Verifica_iRetorno_Impressora("Montar Cabecalho Cupom - ECF_CNPJMFD")
                    End If
                    Variaveis.iRetorno = ECF_InscricaoEstadualMFD(Nr_Inscricao_Estadual_Empresa)
                    If Not Variaveis.iRetorno = 1 Then
                        Sweda_Verifica_iRetorno_Impressora("Montar Cabecalho Cupom - ECF_InscricaoEstadualMFD")
                    End If
                    Variaveis.iRetorno = ECF_ClicheProprietario(Ds_Cabecalho_Empresa)
                    If Not Variaveis.iRetorno = 1 Then
                        Sweda_Verifica_iRetorno_Impressora("Montar Cabecalho Cupom - ECF_ClicheProprietario")
                    End If
            End Select
        Catch ex As Exception
            ' An exception here is reported with the method name and does not stop the caller.
            Call Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

End Class

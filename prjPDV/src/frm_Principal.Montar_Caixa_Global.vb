' Moves the point-of-sale main form between three screen states: register closed, ready for sale,
' and closing a sale. Each state shows, hides, enables or disables menu items, labels and panels
' according to the printer model in Variaveis.Codigo_Modelo_Impressora.
' Montar_Fechamento_Venda_Global does more than set controls: it builds a new TEF_Dedicado, runs
' the seller validation, loads payment forms and recomputes the subtotal. All three methods wrap
' their work in Try/Catch and pass the message plus the method name to Trata_Erros. An exception
' partway through therefore leaves the controls set before the failing line and skips the rest.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Reflection
Imports prj_PDV.MFD
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Repositorio

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' X_ReducaoZ tells this method whether the register is blocked by a Z reduction. It decides
    ''' the label and message only for the Case Else models, but it decides the final Abrir Caixa
    ''' toggle for every model. For PririroUsb the label comes from VerificarBloqueioPorRzPririro
    ''' instead. For example, with X_ReducaoZ = False and that check returning True, the label reads
    ''' blocked while Abrir Caixa is still enabled.
    ''' </summary>
    Public Sub Montar_Caixa_Fechado_Global(X_ReducaoZ As Boolean)
        Try
            '   Caixa Fechado Global
            Select Case (Variaveis.Codigo_Modelo_Impressora)
                ' For the NFC-e, SAT and MFE models only a generic message is shown. lbl_Produto
                ' keeps its previous text and the Redução Z menu is left untouched.
                Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                    MsgBox("Caixa Fechado.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                ' For PririroUsb the block is read through VerificarBloqueioPorRzPririro, not from
                ' the caller's X_ReducaoZ flag.
                Case ModeloImpressora.PririroUsb
                    'Verifico se já emitiu a redução Z
                    If VerificarBloqueioPorRzPririro() Then
                        lbl_Produto.Text = "BLOQUEADO POR REDUÇÃO Z"
                        MsgBox("Caixa bloqueado por Redução Z.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        ' Nothing in this method enables mnu_Fiscal_ReducaoZ again, so once
                        ' disabled it stays disabled until other code turns it back on.
                        mnu_Fiscal_ReducaoZ.Enabled = False
                    Else
                        lbl_Produto.Text = "CAIXA FECHADO"
                        MsgBox("Caixa fechado.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    End If
                Case Else
                    ' For the remaining ECF models the caller's flag alone chooses between the
                    ' blocked text and the closed text.
                    If X_ReducaoZ = True Then
                        lbl_Produto.Text = "BLOQUEADO POR REDUÇÃO Z"
                        MsgBox("Caixa bloqueado por Redução Z.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        mnu_Fiscal_ReducaoZ.Enabled = False
                    Else
                        lbl_Produto.Text = "CAIXA FECHADO"
                        MsgBox("Caixa fechado.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    End If
            End Select
            '
            mnu_Outras_Funcoes_FecharCaixa.Enabled = True
            ' In the closed state Fechar Caixa, set just above, stays enabled and starting a sale
            ' is not allowed.
            mnu_Outras_Funcoes_IniciarVenda.Enabled = False
            '
            mnu_Outras_Funcoes_Configurar_Grid.Visible = False
            ' These three items are hidden for every model, whatever branch the Select below
            ' takes.
            mnu_Outras_Funcoes_ComunicacaoECF.Visible = False
            mnu_Fiscal_TEF_CancelamentoCNC.Visible = False
            '
            Select Case (Variaveis.Codigo_Modelo_Impressora)
                ' Under NFC-e, ECF-only fiscal entries such as Leitura X, LMF, MFD and Redução Z
                ' are hidden. The PAF-ECF records, CPF/CNPJ sales report, operator report and the
                ' cr_MenuFiscal strip stay visible. The same set appears in all three methods.
                Case ModeloImpressora.Nfce
                    mnu_Fiscal_LeituraX.Visible = False
                    mnu_Fiscal_Arq_AC_1704.Visible = False
                    mnu_Fiscal_LMF.Visible = False
                    mnu_Fiscal_ARQUIVO_LMF.Visible = False
                    mnu_Fiscal_ArqMFD.Visible = False
                    mnu_Fiscal_IdentificacaoPAF.Visible = False
                    mnu_Fiscal_TabIndiceTecnicoProducao.Visible = False
                    mnu_Fiscal_Parametro_Configuracao.Visible = False
                    mnu_Fiscal_Registros_PAFECF.Visible = True
                    mnu_Fiscal_ReducaoZ.Visible = False
                    mnu_Fiscal_MovRedZ.Visible = False
                    mnu_Fiscal_EspelhoMFD.Visible = False
                    mnu_Fiscal_Vendas_Identificadas_CPF_CNPJ.Visible = True

                    mnu_Fiscal_Envio_FISCO_REDUCAOZ.Visible = False
                    mnu_Fiscal_Envio_FISCO_ESTOQUE.Visible = False
                    mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente.Visible = False
                    mnu_Outras_Funcoes_Recarregar_Forma_Pagto.Visible = False
                    mnu_Outras_Funcoes_NotaFiscalPaulista.Visible = False
                    mnu_Outras_Funcoes_Relatorio_Operador.Visible = True

                    mnu_Outras_Funcoes_Leitura_Memoria_Total.Visible = False

                    mnu_Cadastros_WebServices_Estoque_RZ.Visible = False
                    mnu_Cadastros_PAF_ECF.Visible = False
                    mnu_Programar_ECF.Visible = False

                    ToolStripMenuItem2.Visible = False
                    ToolStripSeparator5.Visible = False
                    ' The separators shown here (6 and 8) frame the NFC-e items left visible; the
                    ' other separators are hidden so no empty gaps appear.
                    ToolStripSeparator6.Visible = True
                    ToolStripSeparator7.Visible = False
                    ToolStripSeparator8.Visible = True
                    ToolStripSeparator9.Visible = False
                    ToolStripSeparator10.Visible = False

                    cr_MenuFiscal.Visible = True
                    cr_DemaisFuncoes.Visible = False
                ' SAT hides nearly everything, including the NF-e registration menus and
                ' cr_MenuFiscal. MfeCfe is not listed in this Select, so in the closed state MFE
                ' falls to Case Else.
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

                    ' The NF-e registration menus are hidden only for SAT here. Under NFC-e they
                    ' keep whatever visibility they had.
                    mnu_Cadastros_NFe.Visible = False
                    mnu_Cadastros_NFe_Outras.Visible = False
                    mnu_Cadastros_WebServices_Estoque_RZ.Visible = False
                    mnu_Cadastros_PAF_ECF.Visible = False
                    mnu_Programar_ECF.Visible = False

                    ToolStripMenuItem2.Visible = False
                    ToolStripSeparator5.Visible = False
                    ToolStripSeparator6.Visible = False
                    ToolStripSeparator7.Visible = False
                    ToolStripSeparator8.Visible = False
                    ToolStripSeparator9.Visible = False
                    ToolStripSeparator10.Visible = False

                    cr_MenuFiscal.Visible = False
                    cr_DemaisFuncoes.Visible = False
                ' ECF models and any model not listed above only get Recarregar Forma Pagto made
                ' visible. Every other menu keeps its previous visibility.
                Case Else
                    mnu_Outras_Funcoes_Recarregar_Forma_Pagto.Visible = True
            End Select
            '
            lbl_Altera_Quantidade.Enabled = False
            lbl_Cancela_Item.Enabled = False
            lbl_Cancelar_Cupom.Enabled = False
            lbl_Fechar_Venda.Enabled = False
            ' Product entry is disabled while the register is closed. Montar_Caixa_Venda_Global
            ' does not enable it again.
            pnl_Dados_Produto.Enabled = False
            '
            If X_ReducaoZ = False Then
                ' Abrir Caixa depends only on the caller's X_ReducaoZ, never on the PririroUsb
                ' check above.
                mnu_Outras_Funcoes_AbrirCaixa.Enabled = True
            Else
                mnu_Outras_Funcoes_AbrirCaixa.Enabled = False
            End If

        Catch ex As Exception
            ' GetCurrentMethod runs inside the Catch of this method, so the reported name is this
            ' method's own.
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Ready-for-sale state: sets the "PDV PRONTO." text, blocks opening the register and starting
    ''' a new sale, enables the item-editing labels and hides the payment panel. It does not touch
    ''' Fechar Caixa or pnl_Dados_Produto, so both keep the state the caller left them in.
    ''' </summary>
    Public Sub Montar_Caixa_Venda_Global()
        Try
            lbl_Produto.Text = "PDV PRONTO."
            '
            mnu_Outras_Funcoes_Configurar_Grid.Visible = False
            mnu_Outras_Funcoes_ComunicacaoECF.Visible = False
            ' Abrir Caixa and Iniciar Venda are both disabled because a sale is already considered
            ' in progress from this point.
            mnu_Outras_Funcoes_AbrirCaixa.Enabled = False
            mnu_Outras_Funcoes_IniciarVenda.Enabled = False
            mnu_Fiscal_TEF_CancelamentoCNC.Visible = False
            '
            Select Case (Variaveis.Codigo_Modelo_Impressora)
                ' Same NFC-e menu layout as in the closed state, so switching states does not
                ' change the visible fiscal menus.
                Case ModeloImpressora.Nfce
                    mnu_Fiscal_LeituraX.Visible = False
                    mnu_Fiscal_Arq_AC_1704.Visible = False
                    mnu_Fiscal_LMF.Visible = False
                    mnu_Fiscal_ARQUIVO_LMF.Visible = False
                    mnu_Fiscal_ArqMFD.Visible = False
                    mnu_Fiscal_IdentificacaoPAF.Visible = False
                    mnu_Fiscal_TabIndiceTecnicoProducao.Visible = False
                    mnu_Fiscal_Parametro_Configuracao.Visible = False
                    mnu_Fiscal_Registros_PAFECF.Visible = True
                    mnu_Fiscal_ReducaoZ.Visible = False
                    mnu_Fiscal_MovRedZ.Visible = False
                    mnu_Fiscal_EspelhoMFD.Visible = False
                    mnu_Fiscal_Vendas_Identificadas_CPF_CNPJ.Visible = True

                    mnu_Fiscal_Envio_FISCO_REDUCAOZ.Visible = False
                    mnu_Fiscal_Envio_FISCO_ESTOQUE.Visible = False
                    mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente.Visible = False
                    mnu_Outras_Funcoes_Recarregar_Forma_Pagto.Visible = False
                    mnu_Outras_Funcoes_NotaFiscalPaulista.Visible = False
                    mnu_Outras_Funcoes_Relatorio_Operador.Visible = True

                    mnu_Outras_Funcoes_Leitura_Memoria_Total.Visible = False

                    mnu_Cadastros_WebServices_Estoque_RZ.Visible = False
                    mnu_Cadastros_PAF_ECF.Visible = False
                    mnu_Programar_ECF.Visible = False

                    ToolStripMenuItem2.Visible = False
                    ToolStripSeparator5.Visible = False
                    ToolStripSeparator6.Visible = True
                    ToolStripSeparator7.Visible = False
                    ToolStripSeparator8.Visible = True
                    ToolStripSeparator9.Visible = False
                    ToolStripSeparator10.Visible = False

                    cr_MenuFiscal.Visible = True
                    cr_DemaisFuncoes.Visible = False
                ' Unlike the closed state, here SAT and MFE share one branch, so MFE gets the SAT
                ' layout.
                Case ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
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
                    mnu_Cadastros_PAF_ECF.Visible = False
                    mnu_Programar_ECF.Visible = False

                    ToolStripMenuItem2.Visible = False
                    ToolStripSeparator5.Visible = False
                    ToolStripSeparator6.Visible = False
                    ToolStripSeparator7.Visible = False
                    ToolStripSeparator8.Visible = False
                    ToolStripSeparator9.Visible = False
                    ToolStripSeparator10.Visible = False

                    cr_MenuFiscal.Visible = False
                    cr_DemaisFuncoes.Visible = False
                ' ECF and unlisted models again only expose Recarregar Forma Pagto.
                Case Else
                    mnu_Outras_Funcoes_Recarregar_Forma_Pagto.Visible = True
            End Select
            '
            lbl_Altera_Quantidade.Enabled = True
            lbl_Cancela_Item.Enabled = True
            lbl_Cancelar_Cupom.Enabled = True
            lbl_Fechar_Venda.Enabled = True
            ' The payment panel is shown only by Montar_Fechamento_Venda_Global. Hiding it here
            ' returns the screen to item entry.
            pnl_Pagamento.Visible = False
            '
            Call Formata_Campos()
        Catch ex As Exception
            ' Reports the failure with this method's name, as in the other two methods.
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Closing-sale state: creates the TEF object, shows and enables the payment panel and locks
    ''' item edits. It then reloads the seller, payment forms and subtotal, in that order, after the
    ''' menu setup.
    ''' </summary>
    Private Sub Montar_Fechamento_Venda_Global()
        Try
            lbl_Produto.Text = "Aguarde... Fechando Venda."
            ' A new TEF_Dedicado replaces any previous one on every call. CInt(st_PDV.Text) must
            ' parse: "3" gives 3, but "" throws, and the Catch then runs before the payment panel
            ' is shown.
            Variaveis.TefDedicado = New TEF_Dedicado(Variaveis.ImpressoraECF,
                                                     CInt(Me.st_PDV.Text), False)
            lbl_Troco.Visible = True
            pnl_Pagamento.Visible = True
            pnl_Pagamento.Enabled = True
            txt_VlPagar.Enabled = True
            ' The buyer and agreement labels are cleared so nothing from the previous sale carries
            ' over.
            lbl_Pessoa_Compradora.Text = ""
            lbl_Convenio.Text = ""
            '
            If CDbl(Variaveis.Vl_Desconto) <= 0 Then
                mnu_Outras_Funcoes_Desconto.Enabled = True
            Else
                mnu_Outras_Funcoes_Desconto.Enabled = False
            End If
            ' Surcharges follow the same rule: enabled at 0 or below, disabled once any positive
            ' value is set.
            If CDbl(Variaveis.Vl_Acrescimo) <= 0 Then
                mnu_Outras_Funcoes_Acrescimos.Enabled = True
            Else
                mnu_Outras_Funcoes_Acrescimos.Enabled = False
            End If

            ' Quantity change, item cancel and close-sale are locked. lbl_Cancelar_Cupom is not
            ' disabled, so the whole receipt can still be cancelled during payment.
            lbl_Altera_Quantidade.Enabled = False
            lbl_Cancela_Item.Enabled = False
            lbl_Fechar_Venda.Enabled = False

            ' No new sale, pre-sale or DAV can be opened while payment is being taken.
            mnu_Outras_Funcoes_IniciarVenda.Enabled = False
            mnu_Fiscal_PreVenda.Enabled = False
            mnu_Fiscal_AbrirDAV.Enabled = False
            mnu_Fiscal_AbrirDAVOS.Enabled = False

            ' These items are hidden for every model, as in the other two states.
            mnu_Fiscal_TEF_CancelamentoCNC.Visible = False

            mnu_Outras_Funcoes_Configurar_Grid.Visible = False
            mnu_Outras_Funcoes_ComunicacaoECF.Visible = False

            Select Case (Variaveis.Codigo_Modelo_Impressora)
                ' ECF models make Recarregar Forma Pagto visible and then adjust by the state code
                ' in st_UF.Text. BA, ES and PB hide the manual-NF item and separator 10. DF and TO
                ' hide the two FISCO upload items. Any other code, e.g. "SP", only enables the
                ' manual-NF item and leaves its visibility unchanged.
                Case ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb
                    mnu_Outras_Funcoes_Recarregar_Forma_Pagto.Visible = True

                    Select Case st_UF.Text
                        Case "BA", "ES", "PB"
                            mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente.Visible = False
                            ToolStripSeparator10.Visible = False
                        Case "DF", "TO"
                            mnu_Fiscal_Envio_FISCO_REDUCAOZ.Visible = False
                            mnu_Fiscal_Envio_FISCO_ESTOQUE.Visible = False
                        Case Else
                            mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente.Enabled = True
                    End Select
                ' NFC-e layout identical to the other two states.
                Case ModeloImpressora.Nfce
                    mnu_Fiscal_LeituraX.Visible = False
                    mnu_Fiscal_Arq_AC_1704.Visible = False
                    mnu_Fiscal_LMF.Visible = False
                    mnu_Fiscal_ARQUIVO_LMF.Visible = False
                    mnu_Fiscal_ArqMFD.Visible = False
                    mnu_Fiscal_IdentificacaoPAF.Visible = False
                    mnu_Fiscal_TabIndiceTecnicoProducao.Visible = False
                    mnu_Fiscal_Parametro_Configuracao.Visible = False
                    mnu_Fiscal_Registros_PAFECF.Visible = True
                    mnu_Fiscal_ReducaoZ.Visible = False
                    mnu_Fiscal_MovRedZ.Visible = False
                    mnu_Fiscal_EspelhoMFD.Visible = False
                    mnu_Fiscal_Vendas_Identificadas_CPF_CNPJ.Visible = True

                    mnu_Fiscal_Envio_FISCO_REDUCAOZ.Visible = False
                    mnu_Fiscal_Envio_FISCO_ESTOQUE.Visible = False
                    mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente.Visible = False
                    mnu_Outras_Funcoes_Recarregar_Forma_Pagto.Visible = False
                    mnu_Outras_Funcoes_NotaFiscalPaulista.Visible = False
                    mnu_Outras_Funcoes_Relatorio_Operador.Visible = True

                    mnu_Outras_Funcoes_Leitura_Memoria_Total.Visible = False

                    mnu_Cadastros_WebServices_Estoque_RZ.Visible = False
                    mnu_Cadastros_PAF_ECF.Visible = False
                    mnu_Programar_ECF.Visible = False

                    ToolStripMenuItem2.Visible = False
                    ToolStripSeparator5.Visible = False
                    ToolStripSeparator6.Visible = True
                    ToolStripSeparator7.Visible = False
                    ToolStripSeparator8.Visible = True
                    ToolStripSeparator9.Visible = False
                    ToolStripSeparator10.Visible = False

                    cr_MenuFiscal.Visible = True
                    cr_DemaisFuncoes.Visible = False
                ' Only SAT is matched here. MFE and any model not listed get no menu change in
                ' this Select, but the block further down still treats MFE like SAT.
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
                    mnu_Cadastros_PAF_ECF.Visible = False
                    mnu_Programar_ECF.Visible = False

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
            '
            st_Status.Text = "Aguarde... Buscando Dados do Vendedor."
            ' The seller code is copied into the field and the Validating handler is called
            ' directly with a fresh CancelEventArgs. This runs the same lookup as leaving the
            ' field, and its Cancel result is not read afterwards.
            Me.txt_Vendedor.Text = CStr(Variaveis.Cd_Vendedor)
            Dim ee As New System.ComponentModel.CancelEventArgs
            txt_Vendedor_Validating(Me, ee)
            ' Product entry stays off and focus goes to the customer field by default.
            pnl_Dados_Produto.Enabled = False
            txt_Cliente.Focus()
            '
            If (Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.SatCfe Or
                  Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe) Then
                ' For SAT and MFE the payment combo is reset and receives focus, overriding the
                ' focus just given to txt_Cliente.
                Call ZerarCmbFormaPagamento()
                Me.cmb_FormaPagamento.Focus()
            End If
            '
            Call Get_Forma_Pagamento_Importacao()
            Call Atualiza_SubTotal()
            Call Formata_Campos()
            '
            ee = Nothing

        Catch ex As Exception
            ' Any failure in the steps above, including the CInt or CDbl conversions, ends here
            ' with the method name attached.
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
End Class

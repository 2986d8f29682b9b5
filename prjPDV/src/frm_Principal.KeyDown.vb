Imports System.Reflection
Imports Pririro
Imports Pririro.Fiscal
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Design
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Utilitarios
Imports System.Runtime.CompilerServices
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Design.ViewModels.Financeiro
Imports Mivorio.Empresarial.Design.ViewModels.Financeiro.FechamentoCaixa
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.TEF
Imports Mivorio.ViaCep
Imports Mivorio.ViaCep.Entities
Imports nMivorio.SATCFe
Imports BemaFiscal
Imports Mivorio.SuporteOnline
Imports nMivorio_NFe
Imports itextsharp.text.pdf
Imports itextsharp.text
Imports System.Security.Cryptography
Imports System.ComponentModel.DataAnnotations

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs only when the form itself receives KeyDown, so when focus is in a child control, the
    ''' keys that reach it depend on the form's KeyPreview setting. Branches often end with Exit
    ''' Sub. Where they don't, the key keeps falling through the later checks, so a new shortcut
    ''' must make sure it cannot also match a later test.
    ''' </summary>
    Private Sub frm_Principal_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Modifiers is compared for equality with Keys.Control, so Ctrl+Shift+F11 does not
            ' match. VB's And on Booleans evaluates both sides, which is harmless here because
            ' both are plain comparisons.
            If e.Modifiers = Keys.Control And e.KeyCode = Keys.F11 Then
                ' This check sits before the pnl_Funcoes gate, so the cash register can be opened
                ' even while the function panel is disabled. The view model gets the shared
                ' repository instance, the current user, company and branch converted with CInt,
                ' and a last argument of 0. Exit Sub keeps the key away from the Control branch
                ' further down.
                Dim fechamentoCaixaViewModel = New FechamentoCaixaViewModel(RepositorioBaseEmpresarial.ObterInstancia, CInt(Codigo_Usuario), CInt(Codigo_Empresa), CInt(Codigo_Filial), 0)
                fechamentoCaixaViewModel.AbrirCaixaPDV()
                Exit Sub
            End If
            If e.Modifiers = Keys.Shift And e.KeyCode = Keys.I Then
                Centra_Pesquisa_Sem_Maximizar(frm_Informar_CPF)
                Get_Dados_Cliente_Terminar_Venda(txt_Cliente.Text)
            End If
            '#####################################################################################################################################################
            'MANIPULANDO REDUÇÃO PENDENTE QUANDO PRESSIONAR CTRL+R
            If e.Modifiers = Keys.Control And e.KeyCode = Keys.R Then
                ' Ctrl+R acts only when three things hold: a device code is configured
                ' (Cd_Impressora above 0), the model code is 10 or less, and the model is not
                ' Nfce. Any other configuration makes the key do nothing here.
                If Cd_Impressora > 0 Then
                    If Codigo_Modelo_Impressora <= 10 Then
                        If Codigo_Modelo_Impressora <> ModeloImpressora.Nfce Then
                            Centra_Pesquisa_Sem_Maximizar(frmProcessarReducoesPendentes)
                            ' dataInicialRZ is read only after frmProcessarReducoesPendentes has
                            ' been shown, so that form is expected to fill it. A blank or
                            ' all-space value skips the ReducaoZ call, and the start and end dates
                            ' go to the processor unchanged.
                            If Trim(dataInicialRZ).Length > 0 Then
                                Dim rzPendente As New ReducaoZ(Cd_Impressora, Codigo_Modelo_Impressora, dataInicialRZ, dataFinalRZ)
                                rzPendente.ChamarProcessamentoParalelo()
                            End If
                        End If
                    End If
                End If
            End If
            '#####################################################################################################################################################
            '{ SE NÃO PERMITE MANIPULAR FUNÇÕES DO SISTEMA }
            '#####################################################################################################################################################
            If Not pnl_Funcoes.Enabled Then
                ' With the function panel disabled, every key except F12 is swallowed here,
                ' whatever the modifier. F12 pops mnu_Fiscal at a fixed point, (5, 350) in the
                ' form's client coordinates. The early shortcuts above have already run by this
                ' point.
                If e.KeyCode = Keys.F12 Then
                    mnu_Fiscal.Show(Me, New Point(5, 350))
                End If
                Exit Sub
            End If
            '#####################################################################################################################################################
            '{ SE NÃO PERMITE MANIPULAR PRODUTOS }
            '#####################################################################################################################################################
            If Not pnl_Dados_Produto.Enabled Then
                ' The product panel being disabled marks the state in which Escape tries to return
                ' to the sale screen. Other keys fall through to the modifier branches, so
                ' function keys still work in this state.
                If e.KeyCode = Keys.Escape Then
                    ' A non-numeric discount or surcharge is reset to 0, so the comparisons with 0
                    ' below always compare numbers.
                    If Not IsNumeric(Vl_Desconto) Then
                        Vl_Desconto = 0
                    End If
                    If Not IsNumeric(Vl_Acrescimo) Then
                        Vl_Acrescimo = 0
                    End If
                    ' Any registered payment (a count above zero) blocks the return, and so does
                    ' any subtotal discount or surcharge. Each refusal shows a message and exits
                    ' without changing the screen.
                    If Nr_Pagamento_Utilizados > 0 Then
                        MsgBox("IMPOSSÍVEL VOLTAR PARA O FRENTE DE CAIXA!" & vbCrLf _
                        & "O CUPOM FISCAL ESTÁ TOTALIZADO" & vbCrLf _
                        & "COM MAIS DE UMA FORMA DE PAGAMENTO.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                        Exit Sub
                    End If
                    If Vl_Desconto > 0 Or Vl_Acrescimo > 0 Then
                        MsgBox("IMPOSSÍVEL VOLTAR PARA O FRENTE DE CAIXA!" & vbCrLf _
                            & "O CUPOM FISCAL CONTÉM DESCONTO/ACRÉSCIMO SUBTOTALIZADO.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                        Exit Sub
                    End If
                    ' The Nfce and SatCfe models recalculate quantity discounts first. When
                    ' permiteFechamento converts to True and the sale came from a pre-sale or DAV,
                    ' Montar_Volta_Caixa_Venda runs at once and the panel reset below is skipped.
                    ' When it converts to False, an imported sale simply stays where it is.
                    If ((Codigo_Modelo_Impressora = ModeloImpressora.Nfce) Or (Codigo_Modelo_Impressora = ModeloImpressora.SatCfe)) Then
                        RecalcularDescontosQuantidade()
                        If Convert.ToBoolean(permiteFechamento) Then
                            If (Cd_Pre_Venda > 0 Or Cd_DAV > 0) Or Cd_DAV_OS Then
                                Montar_Volta_Caixa_Venda()
                                Exit Sub
                            End If
                        Else
                            If Cd_Pre_Venda > 0 Or Cd_DAV > 0 Or Cd_DAV_OS > 0 Then
                                Exit Sub
                            End If
                        End If
                    Else
                        ' For every other model, a sale linked to a pre-sale, a DAV or a DAV-OS
                        ' cannot go back with Escape, and the key is ignored without a message.
                        If Cd_Pre_Venda > 0 Or Cd_DAV > 0 Or Cd_DAV_OS > 0 Then
                            Exit Sub
                        End If
                    End If

                    ' This is the common return path. It shows the auxiliary NF panel and calls
                    ' Controla_Fechamento(False), the counterpart of the Controla_Fechamento(True)
                    ' at the end of the F5 closing path. The sale screen is rebuilt only when
                    ' Verifica_RZ_Pendente reports nothing pending for the current model.
                    pnlNFPafSCAuxiliar.Visible = True
                    Controla_Fechamento(False)
                    If Not Verifica_RZ_Pendente(Codigo_Modelo_Impressora) Then
                        Montar_Volta_Caixa_Venda()
                    End If
                End If
            End If
            'TECLAS FUNÇÕES
            If e.Modifiers = Keys.Shift Then
                ' This Select runs on every Shift keypress, not only on F2 or F3. For RJ it hides
                ' both NF-e menu items again each time, and Shift+F2 and Shift+F3 do nothing.
                Select Case st_UF.Text
                    Case "RJ"
                        mnu_Cadastros_NFe.Visible = False
                        mnu_Cadastros_NFe_Outras.Visible = False
                    Case Else
                        ' Outside RJ, Shift+F2 opens invoicing and Shift+F3 opens other notes,
                        ' both through CentraMDIFilho_Modal with 0.
                        If e.KeyCode = Keys.F2 Then CentraMDIFilho_Modal(frm_Notas_Faturamento, 0)
                        If e.KeyCode = Keys.F3 Then CentraMDIFilho_Modal(frm_Outras_Notas, 0)
                End Select
                ' Shift+F4 opens the pre-sale form only while Get_ECF_Conectada reports no
                ' connected device. Otherwise the handler returns without a message.
                If e.KeyCode = Keys.F4 Then
                    If Not (Get_ECF_Conectada()) Then
                        CentraMDIFilho_Modal(frm_Pre_Venda, 0)
                    Else
                        Exit Sub
                    End If
                End If
                ' F5
                If e.KeyCode = Keys.F5 Then
                    ' Shift+F5 reads NR_TELA_ORCAMENTO_ABRIR from TBL_CONFIGURACOES_ORCAMENTOS for
                    ' the current company and branch to choose the quote screen.
                    Dim Tela_Orcamento_Abrir As String
                    st_Status.Text = "Aguarde... Verificando Tela de Orçamento Padrão."
                    Tela_Orcamento_Abrir = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "NR_TELA_ORCAMENTO_ABRIR",
                                                          "TBL_CONFIGURACOES_ORCAMENTOS",
                                                          "CD_EMPRESA = " & CStr(Codigo_Empresa) & " AND CD_FILIAL = " & CStr(Codigo_Filial),
                                                          "", "", False)
                    ' A numeric result is matched against Case 0 and Case 1, with VB converting
                    ' the string to a number. "0" opens frm_Orcamentos, "1" opens
                    ' frm_Orcamentos_Balcao, and any other number such as "2" opens nothing. A
                    ' non-numeric result opens frm_Orcamentos, for example when no value comes
                    ' back.
                    If IsNumeric(Tela_Orcamento_Abrir) Then
                        Select Case Tela_Orcamento_Abrir
                            Case 0
                                CentraMDIFilho_Modal(frm_Orcamentos, 1)
                            Case 1
                                CentraMDIFilho_Modal(frm_Orcamentos_Balcao, 1)
                        End Select
                    Else
                        CentraMDIFilho_Modal(frm_Orcamentos, 1)
                    End If
                End If
                If e.KeyCode = Keys.F6 Then
                    CentraMDIFilho_Modal(frm_Ordem_Servico, 0)
                End If
                ' Shift+F7 opens the customer screen with argument 0.
                If e.KeyCode = Keys.F7 Then Get_Tela_Clientes(0)
                ' Shift+F8 and most later shortcuts first call Get_Cupom_Aberto(True) and stop
                ' when it returns True, so the action cannot start while a fiscal document is
                ' open.
                If e.KeyCode = Keys.F8 Then
                    If Get_Cupom_Aberto(True) Then
                        Exit Sub
                    End If
                    ' The manager screens are opened by calling their menu click handlers
                    ' directly, with Me as sender and Nothing as event args. Models other than
                    ' SatCfe and Nfce get nothing from Shift+F8.
                    If Codigo_Modelo_Impressora = ModeloImpressora.SatCfe Then
                        mnu_Fiscal_SATCFe_Gerenciar_Click(Me, Nothing)
                    ElseIf Codigo_Modelo_Impressora = ModeloImpressora.Nfce Then
                        mnu_Fiscal_NFCe_Gerenciar_Click(Me, Nothing)
                    End If
                End If
                ' Shift+F9 applies only to the Nfce model and shows the number-voiding form after
                ' the open-document check.
                If e.KeyCode = Keys.F9 Then
                    If Codigo_Modelo_Impressora = ModeloImpressora.Nfce Then
                        If Get_Cupom_Aberto(True) Then
                            Exit Sub
                        End If
                        Centra_Detalhamento_Sem_Maximizar(frm_NFCe_Inutilizacao, 1)
                    End If
                End If

                If e.KeyCode = Keys.F10 Then
                    ' frm_Chamou tells the authorization form which operation it is guarding.
                    ' Cancela_Recebimento_Nao_Fiscal runs only when X_Autorizou_Credito comes back
                    ' True after the form closes.
                    frm_Chamou = Me.Name & "_Cancelar_NC"
                    Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                    If Not X_Autorizou_Credito Then Exit Sub
                    Cancela_Recebimento_Nao_Fiscal()
                End If
                ' Shift+F11, Shift+F12 and Shift+A each cancel an applied adjustment: the total
                ' discount, the total surcharge and the item surcharge. None of them is gated
                ' here.
                If e.KeyCode = Keys.F11 Then Cancela_Desconto_Total_Cupom()
                If e.KeyCode = Keys.F12 Then Cancela_Acrescimo_Total_Cupom()
                If e.KeyCode = Keys.A Then Cancela_Acrescimo_Item()
                ' Shift+C applies only to the Nfce model. It creates an nfe instance just to call
                ' Get_Certificado_NFCe.
                If e.KeyCode = Keys.C Then
                    If Codigo_Modelo_Impressora = ModeloImpressora.Nfce Then
                        Dim nfce As New nfe
                        nfce.Get_Certificado_NFCe()
                    End If
                End If
                If e.KeyCode = Keys.D Then Cancela_Desconto_Item()
                ' This is a one-line nested If: Shift+E opens the NFCe configuration only when the
                ' model is Nfce.
                If e.KeyCode = Keys.E Then If Codigo_Modelo_Impressora = ModeloImpressora.Nfce Then Procedures.Centra_Detalhamento(frm_NFCe_Configuracoes, 1)
                ' Shift+F opens the title settlement form, and only when no fiscal document is
                ' open.
                If e.KeyCode = Keys.F Then
                    If Get_Cupom_Aberto(True) Then
                        Exit Sub
                    End If
                    CentraFormulario(frm_Financeiro_Baixa_Titulos)
                End If
                ' Shift+M reloads the payment methods, passing True.
                If e.KeyCode = Keys.M Then Recarregar_Forma_Pagamento(True)
                If e.KeyCode = Keys.R Then
                    If Get_Cupom_Aberto(True) Then
                        Exit Sub
                    End If
                    Centra_Pesquisa_Sem_Maximizar(frm_Carne)
                End If
                ' Shift+P and Shift+T call the same standalone TEF receipt routine, with False and
                ' True respectively, after the same open-document guard.
                If e.KeyCode = Keys.P Then
                    If Get_Cupom_Aberto(True) Then
                        Exit Sub
                    End If
                    Recebimento_Avulso_TEF(False)
                End If
                If e.KeyCode = Keys.T Then
                    If Get_Cupom_Aberto(True) Then
                        Exit Sub
                    End If
                    Recebimento_Avulso_TEF(True)
                End If
                If e.KeyCode = Keys.Y Then
                    If Get_Cupom_Aberto(True) Then
                        Exit Sub
                    End If
                    Centra_Pesquisa_Sem_Maximizar(frm_Troca_Mercadoria)
                End If
                If e.KeyCode = Keys.N Then
                    ' Shift+N works only when the state label reads "SC" and the repository
                    ' returns a PAF configuration code above 0 for that state. It then sets the SC
                    ' auxiliary panel to the opposite of the cbxGerarNFPafSC checkbox, turning it
                    ' off when it is checked and on when it is not.
                    If st_UF.Text = "SC" Then
                        If _entidadeRepositorio.ObterCodigoConfiguracaoPafEcPorEstado(st_UF.Text) > 0 Then
                            ControlarPainelNFPafSC(Not cbxGerarNFPafSC.Checked)
                        End If
                    End If
                End If
            ElseIf e.Modifiers = Keys.Control Then
                ' Ctrl+F opens the cash closing form modally with argument 1 once no fiscal
                ' document is open. Ctrl+F11 at the top opens the register through the view model
                ' instead.
                If e.KeyCode = Keys.F Then
                    If Get_Cupom_Aberto(True) Then
                        Exit Sub
                    End If
                    CentraMDIFilho_Modal(frm_Fechamento_Caixa, 1)
                End If
                ' Autorizar desconto no item
                If e.KeyCode = Keys.D Then
                    ' Ctrl+D and Ctrl+A go straight to the item discount release and the item
                    ' surcharge routines. Any authorization happens inside those routines.
                    LiberarDescontoItem()
                End If
                ' Autorizar acrescimo no item
                If e.KeyCode = Keys.A Then
                    Acrescimo_Item()
                End If
                'Pesar Produto
                If mnu_Outras_Funcoes_Configurar_Balanca.Enabled Then
                    ' Ctrl+B reads the scale only while the scale configuration menu item is
                    ' enabled, so that menu's Enabled state acts as the feature switch. Ctrl+E,
                    ' just below, creates the scale model configuration without that check.
                    If e.KeyCode = Keys.B Then
                        Busca_Peso_Balanca()
                    End If
                End If

                If e.KeyCode = Keys.E Then
                    Cria_Configuracao_Modelo_Balanca()
                End If
                If e.KeyCode = Keys.P Then
                    ' Ctrl+P searches products only while the barcode box has focus and the
                    ' configured product-search shortcut text is exactly "CTRL + P". frm_Nome
                    ' tells the search form which screen receives the selection.
                    If Me.ActiveControl.Name = "txt_Codigo_Barra" Then
                        If Ds_Tecla_Atalho_Produto = "CTRL + P" Then
                            frm_Nome = Me.Name
                            Centra_Pesquisa(frm_PesqMateriais, "frm_Materiais")
                        End If
                    End If
                End If
                If e.KeyCode = Keys.F1 Then IniciarSuporteOnline()
                If e.KeyCode = Keys.F5 Then
                    ' Ctrl+F5 does a different search depending on the focused control. In the
                    ' barcode box it clears the field and searches products, but only when the
                    ' configured shortcut is "CTRL + F5".
                    If Me.ActiveControl.Name = "txt_Codigo_Barra" Then
                        If Ds_Tecla_Atalho_Produto = "CTRL + F5" Then
                            frm_Chamou = Me.Name
                            frm_Nome = Me.Name
                            txt_Codigo_Barra.Text = ""
                            Centra_Pesquisa(frm_PesqMateriais, "frm_Materiais")
                        End If
                    End If
                    ' In the customer box, frm_Nome gets the suffix "_Cliente" so the entity
                    ' search delivers into that field. This happens only while the payment method
                    ' combo is visible. After a selection, VerificarSaldoAdiantamentoCliente
                    ' checks the customer's advance balance.
                    If Me.ActiveControl.Name = "txt_Cliente" Then
                        frm_Nome = Me.Name & "_Cliente"
                        If cmb_FormaPagamento.Visible Then
                            Centra_Pesquisa(frm_PesqEntidades, "")
                            If SelecionouRegistroPesquisa Then VerificarSaldoAdiantamentoCliente(True, False)
                        End If
                    End If
                    ' In the seller box, the suffix "_Vendedor" routes the same entity search into
                    ' the seller field, again only while the payment combo is visible.
                    If Me.ActiveControl.Name = "txt_Vendedor" Then
                        frm_Nome = Me.Name & "_Vendedor"
                        If cmb_FormaPagamento.Visible Then
                            Centra_Pesquisa(frm_PesqEntidades, "")
                        End If
                    End If
                End If
                If e.KeyCode = Keys.S Then
                    Centra_Pesquisa_Sem_Maximizar(frmIdentificadorPresenca)
                End If
                If e.KeyCode = Keys.F3 Then
                    ' Ctrl+F3 imports a pre-sale. Both the menu item and the product panel must be
                    ' enabled, and the Select below then refuses to go on if the current device
                    ' reports an open document.
                    If mnu_Fiscal_PreVenda.Enabled = False Then Exit Sub
                    If pnl_Dados_Produto.Enabled = False Then Exit Sub
                    Select Case Codigo_Modelo_Impressora
                        ' Each model reports an open document its own way, and every branch shows
                        ' the same refusal and exits. The Pririro model reads a property of the
                        ' ImpressoraECF object instead of calling a device function.
                        Case ModeloImpressora.Pririro 'PRIRIRO
                            If ImpressoraECF.Cupom.Status.Aberto Then
                                MsgBox("CUPOM FISCAL ABERTO! IMPOSSÍVEL IMPORTAR PRÉ-VENDA.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                        ' Space(2) pre-sizes the string buffer that the device call writes its
                        ' status into. Val then turns the status into a number, and anything other
                        ' than "0" counts as open. When iRetorno is not 1, the error display is
                        ' called and the status test still runs.
                        Case ModeloImpressora.Daruma 'ELGIN NOVA
                            Dim st_Fiscal As String
                            Dim Retaguarda As Integer
                            st_Fiscal = Space(2)
                            iRetorno = rCFVerificarStatus_ECF_Daruma(st_Fiscal, Retaguarda)
                            If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            st_Fiscal = CStr(Val(st_Fiscal))
                            If st_Fiscal <> "0" Then
                                MsgBox("CUPOM FISCAL ABERTO! IMPOSSÍVEL IMPORTAR PRÉ-VENDA.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                        ' These two models share the FiscNet routine, which reads the
                        ' "DocumentoAberto" indicator into Documento_Aberto. A failed read exits
                        ' quietly, and a value of "1" means a document is open.
                        Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                            Dim Documento_Aberto As String
                            Documento_Aberto = String.Empty
                            If Not FiscNet_Obtem_Retornos(Documento_Aberto, "Load Sistema", "LeIndicador", "NomeIndicador", "DocumentoAberto", 7, True) Then Exit Sub
                            If Documento_Aberto = "1" Then
                                MsgBox("CUPOM FISCAL ABERTO! IMPOSSÍVEL IMPORTAR PRÉ-VENDA.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                        ' This model signals failure with a non-zero iRetorno. The 56-character
                        ' buffer is checked only at its first two characters, and "01" blocks the
                        ' import.
                        Case ModeloImpressora.Epson 'EPSON
                            Dim st_Fiscal As String
                            st_Fiscal = Space(56)
                            iRetorno = EPSON_Obter_Estado_Cupom(st_Fiscal)
                            If iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("PréVenda - EPSON_Obter_Estado_Cupom")
                            If Mid(st_Fiscal, 1, 2) = "01" Then
                                MsgBox("CUPOM FISCAL ABERTO! IMPOSSÍVEL IMPORTAR PRÉ-VENDA.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If

                        ' ModeloImpressora.ElginX5 and ModeloImpressora.Sweda fill iAck and iSt1
                        ' to iSt3 through their status calls. Only iSt1 is tested here, and a
                        ' value of 2 blocks the import.
                        Case ModeloImpressora.ElginX5 'ELGIN
                            iRetorno = Elgin_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                            If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("PréVenda - Elgin_VerificaEstadoImpressoraMFD")
                            If iSt1 = 2 Then
                                MsgBox("CUPOM FISCAL ABERTO! IMPOSSÍVEL IMPORTAR PRÉ-VENDA.", vbCritical + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                        Case ModeloImpressora.Sweda ' SWEDA
                            iRetorno = ECF_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                            If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("PréVenda - ECF_VerificaEstadoImpressoraMFD")
                            If iSt1 = 2 Then
                                MsgBox("CUPOM FISCAL ABERTO! IMPOSSÍVEL IMPORTAR PRÉ-VENDA.", vbCritical + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                        ' The document-based models do not ask a device at all. They rely on the
                        ' X_Cupom_Aberto_NFCE_SAT flag kept by the form.
                        Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                            If X_Cupom_Aberto_NFCE_SAT Then
                                MsgBox("CUPOM FISCAL ABERTO! IMPOSSÍVEL IMPORTAR PRÉ-VENDA.", vbCritical + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                        ' ModeloImpressora.PririroUsb reads its fiscal flags into Status_Ecf and
                        ' treats the values 1 and 39 as an open document.
                        Case ModeloImpressora.PririroUsb 'Pririro para Testes...
                            Dim Status_Ecf As Integer
                            iRetorno = Pririro_FI_FlagsFiscais(Status_Ecf)
                            If iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("PreVenda - Pririro_FI_FlagsFiscais", False)
                            If Status_Ecf = 1 Or Status_Ecf = 39 Then
                                MsgBox("CUPOM FISCAL ABERTO! IMPOSSÍVEL IMPORTAR PRÉ-VENDA.", vbCritical + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                    End Select
                    ' The import form can merge several pre-sales and leaves their codes in
                    ' Cd_Pre_Venda_Mesclada as a semicolon-separated list.
                    Centra_Pesquisa_Sem_Maximizar(frm_Importar_Pre_Venda)
                    If Cd_Pre_Venda_Mesclada <> "" Then
                        Dim pesquisadoAux As Long
                        Dim preVendasMescladas() As String
                        Dim i As Long
                        pesquisadoAux = Codigo_Pesquisado
                        ' Split on ";" can yield empty or non-numeric pieces, and IsNumeric skips
                        ' them. For "12;15;" the pieces are "12", "15" and "", so only 12 and 15
                        ' are processed.
                        preVendasMescladas = Split(Cd_Pre_Venda_Mesclada, ";")
                        For i = 0 To preVendasMescladas.Length - 1
                            If IsNumeric(preVendasMescladas(i)) Then
                                ' Cancelar_Pre_Venda_Mesclada takes its target from the shared
                                ' Codigo_Pesquisado, so each code is placed there before the call.
                                ' Each merged pre-sale then gets CD_STATUS 4 in TBL_PDV_PRE_VENDA.
                                Codigo_Pesquisado = preVendasMescladas(i)
                                Cancelar_Pre_Venda_Mesclada()
                                st_Status.Text = "Aguarde... Cancelando PRÉ-VENDA Mesclados."
                                lbl_Produto.Text = "Aguarde... Cancelando PRÉ-VENDA Mesclados."
                                RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV_PRE_VENDA SET CD_STATUS = 4 WHERE CD_PRE_VENDA = " & preVendasMescladas(i))
                            End If
                        Next
                        ' The value Codigo_Pesquisado held before the loop is restored, so the
                        ' loop's temporary values do not stay behind.
                        Codigo_Pesquisado = pesquisadoAux
                    End If
                    ' The list is cleared before Importar_Pre_Venda runs, so a later import does
                    ' not process the same merged codes again.
                    Cd_Pre_Venda_Mesclada = ""
                    Importar_Pre_Venda(False)
                End If
                ' Ctrl+F6 opens the pre-sale search and records this form as the caller.
                If e.KeyCode = Keys.F6 Then
                    frm_Chamou = Me.Name
                    Procedures.Centra_Pesquisa(frm_PesqPreVenda, "frm_Pre_Venda")
                End If
                If e.KeyCode = Keys.G Then Abrir_Gaveta("")
                If e.KeyCode = Keys.F4 Then
                    ' Ctrl+F4 applies a discount to the total. A user without
                    ' X_Permite_Desconto_PDV must confirm the prompt, where No is the default, and
                    ' then pass frm_Autoriza_Credito under the "_Descontos" context.
                    If mnu_Outras_Funcoes_Desconto.Enabled = False Then Exit Sub
                    If X_Permite_Desconto_PDV = False Then
                        MsgBox("O Usuário: " & st_Usuario.Text & " Não é Autorizado Para Efetuar Desconto.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                        If MsgBox("Autoriza Desconto?", vbQuestion + vbDefaultButton2 + vbYesNo, My.Application.Info.Title) = vbNo Then
                            Exit Sub
                        End If
                        frm_Chamou = Me.Name & "_Descontos"
                        Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                        If X_Autorizou_Credito = False Then
                            Exit Sub
                        End If
                    End If
                    ' Once any payment is registered, the discount menu item is disabled and the
                    ' key does nothing. The item stays disabled after this handler returns.
                    If Nr_Pagamento_Utilizados > 0 Then
                        mnu_Outras_Funcoes_Desconto.Enabled = False
                        Exit Sub
                    End If
                    'DESCONTOS EM DAV'S, PRÉ VENDA'S, OS, ETC. ABERTA INDEPENDENTE DE ESTAR FECHANDO TUDO
                    Dim vTotalCupom As String
                    ' Every case follows the same order: read the current total, leave if it is
                    ' not positive, show frm_Descontos (which sets Vl_Desconto), then update the
                    ' amount due and the total label. Cases that end with descontoDemaisDocumentos
                    ' keep the discount for the imported-document flow.
                    Select Case Codigo_Modelo_Impressora
                        Case ModeloImpressora.Pririro 'PRIRIRO
                            If ImpressoraECF.Cupom.Status.Aberto Then
                                If ImpressoraECF.Cupom.SubTotal <= 0 Then Exit Sub
                                vTotalCupom = String.Empty
                                Centra_Pesquisa_Sem_Maximizar(frm_Descontos)
                                vTotalCupom = CalcularTotalCupom(True)
                                If Vl_Desconto > 0 Then
                                    txt_VlPagar.Text = vTotalCupom
                                    lbl_VlTotal_Venda.Text = vTotalCupom
                                    ' SendKeys queues an F5 keystroke for the active window. When
                                    ' it reaches this form, it goes through the unmodified branch
                                    ' below, which starts closing the sale with the new amount
                                    ' due.
                                    SendKeys.Send("{F5}")
                                End If
                                descontoDemaisDocumentos = Vl_Desconto
                            End If
                        ' This case reads the subtotal twice: once to decide whether the dialog
                        ' may open, and again after the dialog closes.
                        Case ModeloImpressora.Daruma 'ELGIN NOVA
                            Dim st_Fiscal As String
                            st_Fiscal = Space(12)
                            iRetorno = rCFSubTotal_ECF_Daruma(st_Fiscal)
                            If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            ' The device returns the subtotal as digits whose last two are treated
                            ' as decimals. Formatting with "000" guarantees at least three digits,
                            ' so Mid still has something left before the comma. For example, 12345
                            ' becomes "12345", then "123,45", then 123.45, and 5 becomes "005",
                            ' then "0,05". CDbl reads the comma under the current culture.
                            st_Fiscal = Format(Val(st_Fiscal), "000")
                            st_Fiscal = Format(CDbl(Mid(st_Fiscal, 1, Len(st_Fiscal) - 2) & "," & Microsoft.VisualBasic.Right(st_Fiscal, 2)), "Standard")
                            ' The comparison with 0 relies on VB converting the formatted string
                            ' back to a number.
                            If st_Fiscal <= 0 Then Exit Sub
                            Centra_Pesquisa_Sem_Maximizar(frm_Descontos)
                            Dim st_Confere As String
                            st_Confere = Space(12)
                            iRetorno = rCFSubTotal_ECF_Daruma(st_Confere)
                            If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            st_Confere = Val(st_Confere)
                            st_Confere = Format(CDbl(Mid(st_Confere, 1, Len(st_Confere) - 2) & "," & Microsoft.VisualBasic.Right(st_Confere, 2)), "Standard")
                            ' The amount due drops by the discount and is formatted with
                            ' "#,##0.00". The total label is rebuilt from the subtotal label
                            ' instead: with a subtotal of 100,00, a discount of 10 and no
                            ' surcharge it shows 90,00.
                            If Vl_Desconto > 0 Then
                                txt_VlPagar.Text = CDbl(txt_VlPagar.Text) - Vl_Desconto
                                txt_VlPagar.Text = Format(CDbl(txt_VlPagar.Text), "#,##0.00")
                                SendKeys.Send("{F5}")
                            End If
                            lbl_VlTotal_Venda.Text = Format(CDbl(lbl_VlSubTotal_Venda.Text) - Vl_Desconto + Vl_Acrescimo, "#,##0.00")
                        ' The "TotalDocLiquido" value is read through FiscNet both before and
                        ' after the dialog. A non-numeric reply becomes 0, which ends the handler
                        ' before the dialog opens.
                        Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                            Dim Total_CF_Bruto, Total_CF_Liquido As String
                            Total_CF_Bruto = String.Empty
                            Total_CF_Liquido = String.Empty
                            If Not FiscNet_Obtem_Retornos(Total_CF_Bruto, "Descontos", "LeMoeda", "NomeDadoMonetario", "TotalDocLiquido", 7, True) Then Exit Sub
                            If Not IsNumeric(Total_CF_Bruto) Then Total_CF_Bruto = 0
                            Total_CF_Bruto = Format(CDbl(Total_CF_Bruto), "Standard")
                            If Total_CF_Bruto <= 0 Then Exit Sub
                            Centra_Pesquisa_Sem_Maximizar(frm_Descontos)
                            If Not FiscNet_Obtem_Retornos(Total_CF_Liquido, "Descontos", "LeMoeda", "NomeDadoMonetario", "TotalDocLiquido", 7, True) Then Exit Sub
                            If Not IsNumeric(Total_CF_Liquido) Then Total_CF_Liquido = 0
                            Total_CF_Liquido = Format(CDbl(Total_CF_Liquido), "Standard")
                            If Vl_Desconto > 0 Then
                                txt_VlPagar.Text = CDbl(txt_VlPagar.Text) - Vl_Desconto
                                SendKeys.Send("{F5}")
                            End If
                            lbl_VlTotal_Venda.Text = Format(CDbl(lbl_VlSubTotal_Venda.Text) - Vl_Desconto + Vl_Acrescimo, "#,##0.00")
                        ' This model returns the subtotal in a 20-character buffer. Val is applied
                        ' first, and a positive value gets a comma inserted before its last two
                        ' digits, so 2550 becomes 25,50.
                        Case ModeloImpressora.Epson 'EPSON
                            Dim st_SubTotal_Saida As String
                            st_SubTotal_Saida = Space(20)
                            iRetorno = EPSON_Fiscal_Obter_SubTotal(st_SubTotal_Saida)
                            If iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Descontos - EPSON_Fiscal_Obter_SubTotal")
                            st_SubTotal_Saida = Val(st_SubTotal_Saida)
                            If st_SubTotal_Saida > 0 Then
                                st_SubTotal_Saida = Format(CDbl(Mid(st_SubTotal_Saida, 1, Len(st_SubTotal_Saida) - 2) & "," & Microsoft.VisualBasic.Right(st_SubTotal_Saida, 2)), "Standard")
                            Else
                                st_SubTotal_Saida = Format(CDbl(st_SubTotal_Saida), "Standard")
                            End If
                            ' This case leaves only on a negative subtotal, so a subtotal of
                            ' exactly 0 still reaches the discount dialog.
                            If st_SubTotal_Saida < 0 Then Exit Sub
                            Centra_Pesquisa_Sem_Maximizar(frm_Descontos)
                            Dim st_SubTotal_Confere As String
                            st_SubTotal_Confere = Space(20)
                            iRetorno = EPSON_Fiscal_Obter_SubTotal(st_SubTotal_Confere)
                            If iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Descontos - EPSON_Fiscal_Obter_SubTotal")
                            st_SubTotal_Confere = Val(st_SubTotal_Confere)
                            If st_SubTotal_Confere > 0 Then
                                st_SubTotal_Confere = Format(CDbl(Mid(st_SubTotal_Confere, 1, Len(st_SubTotal_Confere) - 2) & "," & Microsoft.VisualBasic.Right(st_SubTotal_Confere, 2)), "Standard")
                            Else
                                st_SubTotal_Confere = Format(CDbl(st_SubTotal_Confere), "Standard")
                            End If
                            If Vl_Desconto > 0 Then
                                txt_VlPagar.Text = CDbl(txt_VlPagar.Text) - Vl_Desconto
                                SendKeys.Send("{F5}")
                            End If
                            lbl_VlTotal_Venda.Text = Format(CDbl(lbl_VlSubTotal_Venda.Text) - Vl_Desconto + Vl_Acrescimo, "#,##0.00")
                        ' Here the 14-character buffer goes into Mid without Val, so its own
                        ' leading zeros are kept. "00000000012345" becomes "000000000123,45",
                        ' which is 123.45 after CDbl.
                        Case ModeloImpressora.ElginX5 'ELGIN
                            Dim st_SubTotal As String
                            st_SubTotal = Space(14)
                            iRetorno = Elgin_SubTotal(st_SubTotal)
                            If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("Descontos - Elgin_SubTotal")
                            st_SubTotal = Format(CDbl(Mid(st_SubTotal, 1, Len(st_SubTotal) - 2) & "," & Microsoft.VisualBasic.Right(st_SubTotal, 2)), "Standard")
                            If st_SubTotal <= 0 Then Exit Sub
                            Centra_Pesquisa_Sem_Maximizar(frm_Descontos)
                            Dim st_Confere As String
                            st_Confere = Space(14)
                            iRetorno = Elgin_SubTotal(st_Confere)
                            If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("Descontos - Elgin_SubTotal")
                            st_Confere = Format(CDbl(Mid(st_Confere, 1, Len(st_Confere) - 2) & "," & Microsoft.VisualBasic.Right(st_Confere, 2)), "Standard")
                            If Vl_Desconto > 0 Then
                                txt_VlPagar.Text = CDbl(txt_VlPagar.Text) - Vl_Desconto
                                SendKeys.Send("{F5}")
                            End If
                            lbl_VlTotal_Venda.Text = Format(CDbl(lbl_VlSubTotal_Venda.Text) - Vl_Desconto + Vl_Acrescimo, "#,##0.00")
                        Case ModeloImpressora.Sweda ' SWEDA
                            Dim st_SubTotal As String
                            st_SubTotal = Space(14)
                            iRetorno = ECF_SubTotal(st_SubTotal)
                            If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("Descontos - ECF_SubTotal")
                            st_SubTotal = Format(CDbl(Mid(st_SubTotal, 1, Len(st_SubTotal) - 2) & "," & Microsoft.VisualBasic.Right(st_SubTotal, 2)), "Standard")
                            If st_SubTotal <= 0 Then Exit Sub
                            Centra_Pesquisa_Sem_Maximizar(frm_Descontos)
                            ' After the dialog, ModeloImpressora.Sweda takes its totals from
                            ' CalcularTotalCupom. The False result must still be positive to go
                            ' on, and the True result becomes the amount due and the displayed
                            ' total.
                            st_SubTotal = CalcularTotalCupom(False)
                            If st_SubTotal <= 0 Then Exit Sub
                            vTotalCupom = CalcularTotalCupom(True)
                            If Vl_Desconto > 0 Then
                                txt_VlPagar.Text = vTotalCupom
                                lbl_VlTotal_Venda.Text = vTotalCupom
                                SendKeys.Send("{F5}")
                            End If
                            descontoDemaisDocumentos = Vl_Desconto
                        ' The Nfce model has no device to ask. The subtotal label is compared with
                        ' 0 through VB's implicit conversion.
                        Case ModeloImpressora.Nfce 'Urano(PRIRIRO)
                            If lbl_VlSubTotal_Venda.Text <= 0 Then Exit Sub
                            Centra_Pesquisa_Sem_Maximizar(frm_Descontos)
                            ' A one-element Vetor_Dados_Anterior gets the default screen values
                            ' first. The current screen values are then saved against TBL_PDV for
                            ' this PDV, and the current array becomes the previous one for the
                            ' next comparison.
                            If Vetor_Dados_Anterior.Length = 1 Then Vetor_Dados_Anterior = CType(CarregaVetorDadosTelaDefault(), String())
                            Vetor_Dados_Atual = CType(CarregaVetorDadosTela(GetCurrentMethodName()), String())
                            Grava_Vetor_Dados_Tela(Me, "TBL_PDV", st_PDV.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                            Vetor_Dados_Anterior = Vetor_Dados_Atual
                            Dim Total_Confere As String = String.Empty
                            ' The discount is applied only when CalcularTotalCupom(False) is still
                            ' positive after the dialog. The displayed totals come from
                            ' CalcularTotalCupom(True).
                            If CalcularTotalCupom(False) <= 0 Then Exit Sub
                            Total_Confere = CalcularTotalCupom(True)
                            If Vl_Desconto > 0 Then
                                txt_VlPagar.Text = Total_Confere
                                lbl_VlTotal_Venda.Text = Total_Confere
                                SendKeys.Send("{F5}")
                            End If
                            descontoDemaisDocumentos = Vl_Desconto

                        ' A device check through Pririro_Verifica_iRetorno_Impressora must pass
                        ' before the total is calculated. After that the flow follows the
                        ' CalcularTotalCupom pattern of the Nfce case, without saving screen data.
                        Case ModeloImpressora.PririroUsb 'Pririro para TESTES...
                            Dim N_Fabricacao As String = Space(300)
                            iRetorno = Pririro_FI_NumeroSerieMFD(Nr_Fabricacao)
                            If Not Pririro_Verifica_iRetorno_Impressora(N_Fabricacao, True) Then Exit Sub
                            Dim Total_CF_Bruto As String = String.Empty
                            Dim Total_CF_Liquido As String = String.Empty
                            If CalcularTotalCupom(False) <= 0 Then Exit Sub
                            Centra_Pesquisa_Sem_Maximizar(frm_Descontos)
                            Total_CF_Liquido = CalcularTotalCupom(True)
                            If Vl_Desconto > 0 Then
                                txt_VlPagar.Text = Total_CF_Liquido
                                lbl_VlTotal_Venda.Text = Total_CF_Liquido
                                SendKeys.Send("{F5}")
                            End If
                            descontoDemaisDocumentos = Vl_Desconto

                        ' The amount due is reduced by subtracting Vl_Desconto straight from the
                        ' text, relying on VB's conversion. The total label is then copied from
                        ' the new amount due, formatted.
                        Case ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                            If lbl_VlSubTotal_Venda.Text <= 0 Then Exit Sub
                            Centra_Pesquisa_Sem_Maximizar(frm_Descontos)
                            If Vl_Desconto > 0 Then
                                txt_VlPagar.Text = txt_VlPagar.Text - Vl_Desconto
                                SendKeys.Send("{F5}")
                            End If
                            If Vl_Desconto > 0 Then
                                lbl_VlTotal_Venda.Text = Format(CDbl(txt_VlPagar.Text), "#,##0.00")
                            End If
                            descontoDemaisDocumentos = Vl_Desconto
                    End Select

                    ' Formata_Campos runs after every case that did not exit early, including a
                    ' model code that matches no case.
                    Formata_Campos()
                End If
                If e.KeyCode = Keys.F7 Then
                    'ACRÉSCIMOS EM DAV'S, PRÉ VENDA'S, OS, ETC. ABERTA INDEPENDENTE DE ESTAR FECHANDO TUDO
                    If mnu_Outras_Funcoes_Acrescimos.Enabled = False Then Exit Sub

                    ' Ctrl+F7 mirrors the discount flow for surcharges, with frm_Acrescimos
                    ' setting Vl_Acrescimo. A registered payment disables the surcharge menu item
                    ' and ends the handler.
                    If Nr_Pagamento_Utilizados > 0 Then
                        mnu_Outras_Funcoes_Acrescimos.Enabled = False
                        Exit Sub
                    End If
                    Dim vTotalCupom As String
                    Select Case Codigo_Modelo_Impressora

                        ' The Pririro case applies only while the ECF object reports an open
                        ' document with a positive subtotal.
                        Case ModeloImpressora.Pririro 'PRIRIRO
                            If ImpressoraECF.Cupom.Status.Aberto Then
                                If ImpressoraECF.Cupom.SubTotal <= 0 Then Exit Sub
                                vTotalCupom = String.Empty
                                Centra_Pesquisa_Sem_Maximizar(frm_Acrescimos)
                                vTotalCupom = CalcularTotalCupom(True)

                                If Vl_Acrescimo > 0 Then
                                    ' When a surcharge was entered, the amount due becomes
                                    ' CalcularTotalCupom(False) and F5 is queued as in the
                                    ' discount flow.
                                    txt_VlPagar.Text = CalcularTotalCupom(False)
                                    SendKeys.Send("{F5}")
                                End If

                                ' The total label is rebuilt as subtotal plus surcharge minus
                                ' discount. For example, 100,00 plus 5 minus 0 gives 105,00.
                                lbl_VlTotal_Venda.Text = Format(CDbl(lbl_VlSubTotal_Venda.Text) + CDbl(Vl_Acrescimo) - Vl_Desconto, "#,##0.00")

                                acrescimoDemaisDocumentos = Vl_Acrescimo
                            End If

                        ' This case parses its 12-character subtotal buffer as in the discount
                        ' flow: Val first, then a comma before the last two digits.
                        Case ModeloImpressora.Daruma 'ELGIN NOVA

                            Dim st_Fiscal As String
                            st_Fiscal = Space(12)
                            iRetorno = rCFSubTotal_ECF_Daruma(st_Fiscal)
                            If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            st_Fiscal = Val(st_Fiscal)
                            st_Fiscal = Format(CDbl(Mid(st_Fiscal, 1, Len(st_Fiscal) - 2) & "," & Microsoft.VisualBasic.Right(st_Fiscal, 2)), "Standard")
                            If st_Fiscal <= 0 Then Exit Sub
                            Centra_Pesquisa_Sem_Maximizar(frm_Acrescimos)
                            Dim st_Confere As String
                            st_Confere = Space(12)
                            iRetorno = rCFSubTotal_ECF_Daruma(st_Confere)
                            If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            st_Confere = Val(st_Confere)
                            st_Confere = Format(CDbl(Mid(st_Confere, 1, Len(st_Confere) - 2) & "," & Microsoft.VisualBasic.Right(st_Confere, 2)), "Standard")
                            If Vl_Acrescimo > 0 Then
                                txt_VlPagar.Text = CDbl(txt_VlPagar.Text) + CDbl(Vl_Acrescimo)
                                txt_VlPagar.Text = Format(CDbl(txt_VlPagar.Text), "#,##0.00")
                                SendKeys.Send("{F5}")
                            End If
                            lbl_VlTotal_Venda.Text = Format(CDbl(lbl_VlSubTotal_Venda.Text) + CDbl(Vl_Acrescimo) - CDbl(Vl_Desconto), "#,##0.00")

                        ' As in the discount flow, FiscNet is read before and after the dialog,
                        ' and a non-numeric or non-positive first reading ends the handler.
                        Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                            Dim Total_CF_Bruto, Total_CF_Liquido As String
                            Total_CF_Bruto = String.Empty
                            Total_CF_Liquido = String.Empty
                            If Not FiscNet_Obtem_Retornos(Total_CF_Bruto, "Acrescimos", "LeMoeda", "NomeDadoMonetario", "TotalDocLiquido", 7, True) Then Exit Sub
                            If Not IsNumeric(Total_CF_Bruto) Then Total_CF_Bruto = 0
                            Total_CF_Bruto = Format(CDbl(Total_CF_Bruto), "Standard")
                            If Total_CF_Bruto <= 0 Then Exit Sub
                            Centra_Pesquisa_Sem_Maximizar(frm_Acrescimos)
                            If Not FiscNet_Obtem_Retornos(Total_CF_Liquido, "Acrescimos", "LeMoeda", "NomeDadoMonetario", "TotalDocLiquido", 7, True) Then Exit Sub
                            If Not IsNumeric(Total_CF_Liquido) Then Total_CF_Liquido = 0
                            Total_CF_Liquido = Format(CDbl(Total_CF_Liquido), "Standard")
                            If Vl_Acrescimo > 0 Then
                                txt_VlPagar.Text = CDbl(txt_VlPagar.Text) + CDbl(Vl_Acrescimo)
                                SendKeys.Send("{F5}")
                            End If
                            lbl_VlTotal_Venda.Text = Format(CDbl(lbl_VlSubTotal_Venda.Text) + CDbl(Vl_Acrescimo) - CDbl(Vl_Desconto), "#,##0.00")

                        ' In the surcharge flow this model exits on a subtotal of zero or less, so
                        ' a subtotal of exactly 0 ends the handler here.
                        Case ModeloImpressora.Epson 'EPSON
                            Dim st_SubTotal_Saida As String
                            st_SubTotal_Saida = Space(20)
                            iRetorno = EPSON_Fiscal_Obter_SubTotal(st_SubTotal_Saida)
                            If iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Acrescimos - EPSON_Fiscal_Obter_SubTotal")
                            st_SubTotal_Saida = Val(st_SubTotal_Saida)
                            If st_SubTotal_Saida > 0 Then
                                st_SubTotal_Saida = Format(CDbl(Mid(st_SubTotal_Saida, 1, Len(st_SubTotal_Saida) - 2) & "," & Microsoft.VisualBasic.Right(st_SubTotal_Saida, 2)), "Standard")
                            Else
                                st_SubTotal_Saida = Format(CDbl(st_SubTotal_Saida), "Standard")
                            End If
                            If st_SubTotal_Saida <= 0 Then Exit Sub

                            Centra_Pesquisa_Sem_Maximizar(frm_Acrescimos)
                            Dim st_SubTotal_Confere As String
                            st_SubTotal_Confere = Space(20)
                            iRetorno = EPSON_Fiscal_Obter_SubTotal(st_SubTotal_Confere)
                            If iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Acrescimos - EPSON_Fiscal_Obter_SubTotal")
                            st_SubTotal_Confere = Val(st_SubTotal_Confere)
                            If st_SubTotal_Confere > 0 Then
                                st_SubTotal_Confere = Format(CDbl(Mid(st_SubTotal_Confere, 1, Len(st_SubTotal_Confere) - 2) & "," & Microsoft.VisualBasic.Right(st_SubTotal_Confere, 2)), "Standard")
                            Else
                                st_SubTotal_Confere = Format(CDbl(st_SubTotal_Confere), "Standard")
                            End If
                            If Vl_Acrescimo > 0 Then
                                txt_VlPagar.Text = CDbl(txt_VlPagar.Text) + CDbl(Vl_Acrescimo)
                                SendKeys.Send("{F5}")
                            End If

                            lbl_VlTotal_Venda.Text = Format(CDbl(lbl_VlSubTotal_Venda.Text) + CDbl(Vl_Acrescimo) - CDbl(Vl_Desconto), "#,##0.00")

                        ' The 14-character buffers of ModeloImpressora.ElginX5 and
                        ' ModeloImpressora.Sweda are split as in the discount flow, and the
                        ' surcharge is added to the amount due.
                        Case ModeloImpressora.ElginX5 'ELGIN
                            Dim st_SubTotal As String
                            st_SubTotal = Space(14)
                            iRetorno = Elgin_SubTotal(st_SubTotal)
                            If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("Acrescimos - Elgin_SubTotal")
                            st_SubTotal = Format(CDbl(Mid(st_SubTotal, 1, Len(st_SubTotal) - 2) & "," & Microsoft.VisualBasic.Right(st_SubTotal, 2)), "Standard")
                            If st_SubTotal <= 0 Then Exit Sub
                            Centra_Pesquisa_Sem_Maximizar(frm_Acrescimos)
                            Dim st_Confere As String
                            st_Confere = Space(14)
                            iRetorno = Elgin_SubTotal(st_Confere)
                            If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("Acrescimos - Elgin_SubTotal")
                            st_Confere = Format(CDbl(Mid(st_Confere, 1, Len(st_Confere) - 2) & "," & Microsoft.VisualBasic.Right(st_Confere, 2)), "Standard")
                            If Vl_Acrescimo > 0 Then
                                txt_VlPagar.Text = CDbl(txt_VlPagar.Text) + CDbl(Vl_Acrescimo)
                                SendKeys.Send("{F5}")
                            End If
                            lbl_VlTotal_Venda.Text = Format(CDbl(lbl_VlSubTotal_Venda.Text) + CDbl(Vl_Acrescimo) - CDbl(Vl_Desconto), "#,##0.00")

                        Case ModeloImpressora.Sweda ' SWEDA
                            Dim st_SubTotal As String
                            st_SubTotal = Space(14)
                            iRetorno = ECF_SubTotal(st_SubTotal)
                            If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("Acrescimos - ECF_SubTotal")
                            st_SubTotal = Format(CDbl(Mid(st_SubTotal, 1, Len(st_SubTotal) - 2) & "," & Microsoft.VisualBasic.Right(st_SubTotal, 2)), "Standard")
                            If st_SubTotal <= 0 Then Exit Sub
                            Centra_Pesquisa_Sem_Maximizar(frm_Acrescimos)
                            Dim st_Confere As String
                            st_Confere = Space(14)
                            iRetorno = ECF_SubTotal(st_Confere)
                            If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("Acrescimos - ECF_SubTotal")
                            st_Confere = Format(CDbl(Mid(st_Confere, 1, Len(st_Confere) - 2) & "," & Microsoft.VisualBasic.Right(st_Confere, 2)), "Standard")
                            If Vl_Acrescimo > 0 Then
                                txt_VlPagar.Text = CDbl(txt_VlPagar.Text) + CDbl(Vl_Acrescimo)
                                SendKeys.Send("{F5}")
                            End If
                            lbl_VlTotal_Venda.Text = Format(CDbl(lbl_VlSubTotal_Venda.Text) + CDbl(Vl_Acrescimo) - CDbl(Vl_Desconto), "#,##0.00")
                        ' The Nfce surcharge changes only the screen and queues no F5.
                        Case ModeloImpressora.Nfce
                            If lbl_VlSubTotal_Venda.Text <= 0 Then Exit Sub
                            Centra_Pesquisa_Sem_Maximizar(frm_Acrescimos)
                            If Vl_Acrescimo > 0 Then
                                ' The amount due also gets the surcharge only when it still equals
                                ' the total label. With both at 50,00 and a surcharge of 2, both
                                ' become 52,00. If the amount due shows 30,00, only the label
                                ' changes, to 52,00.
                                If txt_VlPagar.Text = lbl_VlTotal_Venda.Text Then
                                    lbl_VlTotal_Venda.Text = Format(CDbl(lbl_VlTotal_Venda.Text) + Vl_Acrescimo, "#,##0.00")
                                    txt_VlPagar.Text = Format(CDbl(txt_VlPagar.Text) + Vl_Acrescimo, "#,##0.00")
                                Else
                                    lbl_VlTotal_Venda.Text = Format(CDbl(lbl_VlTotal_Venda.Text) + Vl_Acrescimo, "#,##0.00")
                                End If
                            End If
                            acrescimoDemaisDocumentos = Vl_Acrescimo
                        ' This case uses the same device check and CalcularTotalCupom pattern as
                        ' the PririroUsb discount case, then rebuilds the total label from
                        ' subtotal plus surcharge minus discount.
                        Case ModeloImpressora.PririroUsb 'Pririro para TESTES...
                            Dim N_Fabricacao As String = Space(300)
                            iRetorno = Pririro_FI_NumeroSerieMFD(Nr_Fabricacao)
                            If Not Pririro_Verifica_iRetorno_Impressora(N_Fabricacao, True) Then Exit Sub
                            Dim Total_CF_Bruto As String = String.Empty
                            Dim Total_CF_Liquido As String = String.Empty
                            If CalcularTotalCupom(False) <= 0 Then Exit Sub
                            Centra_Pesquisa_Sem_Maximizar(frm_Acrescimos)
                            Total_CF_Liquido = CalcularTotalCupom(True)
                            If Vl_Acrescimo > 0 Then
                                txt_VlPagar.Text = CalcularTotalCupom(False)
                                SendKeys.Send("{F5}")
                            End If
                            lbl_VlTotal_Venda.Text = Format(CDbl(lbl_VlSubTotal_Venda.Text) + CDbl(Vl_Acrescimo) - CDbl(Vl_Desconto), "#,##0.00")
                            acrescimoDemaisDocumentos = Vl_Acrescimo

                        ' The SAT models add the surcharge to the amount due, queue F5, and copy
                        ' the new amount into the total label.
                        Case ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                            If lbl_VlSubTotal_Venda.Text <= 0 Then Exit Sub
                            Centra_Pesquisa_Sem_Maximizar(frm_Acrescimos)
                            If Vl_Acrescimo > 0 Then
                                txt_VlPagar.Text = CDbl(txt_VlPagar.Text) + CDbl(Vl_Acrescimo)
                                SendKeys.Send("{F5}")
                            End If
                            If Vl_Acrescimo > 0 Then
                                lbl_VlTotal_Venda.Text = Format(CDbl(txt_VlPagar.Text), "#,##0.00")
                            End If
                            acrescimoDemaisDocumentos = Vl_Acrescimo
                    End Select

                    ' Atualiza_SubTotal runs before Formata_Campos, so the fields are formatted
                    ' with the subtotal already recalculated.
                    Atualiza_SubTotal()
                    Formata_Campos()
                End If
                If e.KeyCode = Keys.F8 Then
                    ' Ctrl+F8 imports a DAV. It needs the DAV menu item and the product panel
                    ' enabled, and then runs the same per-model open-document checks as the
                    ' pre-sale import.
                    If mnu_Fiscal_AbrirDAV.Enabled = False Then Exit Sub
                    If pnl_Dados_Produto.Enabled = False Then Exit Sub
                    Select Case Codigo_Modelo_Impressora
                        Case ModeloImpressora.Pririro 'PRIRIRO
                            If ImpressoraECF.Cupom.Status.Aberto Then
                                MsgBox("CUPOM FISCAL ABERTO! IMPOSSÍVEL IMPORTAR DAV.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                        Case ModeloImpressora.Daruma ' ELGIN NOVA
                            Dim st_Fiscal As String
                            Dim Retaguarda As Integer
                            st_Fiscal = Space(2)
                            iRetorno = rCFVerificarStatus_ECF_Daruma(st_Fiscal, Retaguarda)
                            If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            st_Fiscal = Val(st_Fiscal)
                            If st_Fiscal <> "0" Then
                                MsgBox("CUPOM FISCAL ABERTO! IMPOSSÍVEL IMPORTAR DAV.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If

                        Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                            Dim Documento_Aberto As String
                            Documento_Aberto = String.Empty
                            If Not FiscNet_Obtem_Retornos(Documento_Aberto, "Load Sistema", "LeIndicador", "NomeIndicador", "DocumentoAberto", 7, True) Then Exit Sub
                            If Documento_Aberto = "1" Then
                                MsgBox("CUPOM FISCAL ABERTO! IMPOSSÍVEL IMPORTAR DAV.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                        Case ModeloImpressora.Epson 'EPSON
                            Dim st_Fiscal As String
                            st_Fiscal = Space(56)
                            iRetorno = EPSON_Obter_Estado_Cupom(st_Fiscal)
                            If iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("DAV - EPSON_Obter_Estado_Cupom")
                            If Mid(st_Fiscal, 1, 2) = "01" Then
                                MsgBox("CUPOM FISCAL ABERTO! IMPOSSÍVEL IMPORTAR DAV.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                        Case ModeloImpressora.ElginX5 'ELGIN
                            iRetorno = Elgin_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                            If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("DAV - Elgin_VerificaEstadoImpressoraMFD")
                            If iSt1 = 2 Then
                                MsgBox("CUPOM FISCAL ABERTO! IMPOSSÍVEL IMPORTAR DAV.", vbCritical + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                        Case ModeloImpressora.Sweda 'SWEDA
                            iRetorno = ECF_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                            If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("DAV - ECF_VerificaEstadoImpressoraMFD")
                            If iSt1 = 2 Then
                                MsgBox("CUPOM FISCAL ABERTO! IMPOSSÍVEL IMPORTAR DAV.", vbCritical + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                        Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                            If X_Cupom_Aberto_NFCE_SAT Then
                                MsgBox("CUPOM FISCAL ABERTO! IMPOSSÍVEL IMPORTAR DAV.", vbCritical + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                        Case ModeloImpressora.PririroUsb
                            Dim iStatus_Cupom_Fiscal As Integer
                            iRetorno = Pririro_FI_FlagsFiscais(iStatus_Cupom_Fiscal)
                            If iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Pririro_FI_FlagsFiscais", False)
                            If iStatus_Cupom_Fiscal = 1 Or iStatus_Cupom_Fiscal = 39 Then
                                MsgBox("CUPOM FISCAL ABERTO! IMPOSSÍVEL IMPORTAR DAV.", vbCritical + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                    End Select
                    Centra_Pesquisa_Sem_Maximizar(frm_Importar_DAV)
                    ' Merged DAV codes come back semicolon-separated in Cd_Dav_Mesclada, and
                    ' IsNumeric skips empty or non-numeric pieces.
                    If Cd_Dav_Mesclada <> "" Then
                        Dim Orcamento_Mesclado() As String
                        Dim i As Long
                        Orcamento_Mesclado = Split(Cd_Dav_Mesclada, ";")
                        For i = 0 To Orcamento_Mesclado.Length - 1
                            If IsNumeric(Orcamento_Mesclado(i)) Then
                                st_Status.Text = "Aguarde... Cancelando DAV Mesclados."
                                lbl_Produto.Text = "Aguarde... Cancelando DAV Mesclados."
                                ' Each merged quote gets CD_STATUS 4 in TBL_ORCAMENTOS. GravarMD5
                                ' is then called right away for that same row, selected by its
                                ' CD_ORCAMENTO condition.
                                RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS = 4 WHERE CD_ORCAMENTO = " & Orcamento_Mesclado(i))
                                GravarMD5(String.Format("CD_ORCAMENTO = {0}", Orcamento_Mesclado(i)), "TBL_ORCAMENTOS", "")
                            End If
                        Next
                    End If
                    ' The merge list is cleared and the status labels reset to "Pronto." before
                    ' ImportarDav(0) and FechamentoImportacao run, so those labels do not keep the
                    ' cancelling message.
                    Cd_Dav_Mesclada = ""
                    st_Status.Text = "Pronto."
                    lbl_Produto.Text = "Pronto."
                    ImportarDav(0)
                    FechamentoImportacao()
                End If
                If e.KeyCode = Keys.F9 Then
                    ' Ctrl+F9 imports a DAV-OS. It has the same gates as Ctrl+F8, plus its own
                    ' FiscNet context string "Abrir Dav".
                    If mnu_Fiscal_AbrirDAVOS.Enabled = False Then Exit Sub
                    If pnl_Dados_Produto.Enabled = False Then Exit Sub
                    Select Case Codigo_Modelo_Impressora
                        Case ModeloImpressora.Pririro 'PRIRIRO
                            If ImpressoraECF.Cupom.Status.Aberto Then
                                MsgBox("CUPOM FISCAL ABERTO! IMPOSSÍVEL IMPORTAR DAV-OS.", vbCritical + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If

                        Case ModeloImpressora.Daruma 'ELGIN NOVA
                            Dim st_Fiscal As String
                            Dim Retaguarda As Integer
                            st_Fiscal = Space(2)
                            iRetorno = rCFVerificarStatus_ECF_Daruma(st_Fiscal, Retaguarda)
                            If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            st_Fiscal = Val(st_Fiscal)
                            If st_Fiscal <> "0" Then
                                MsgBox("CUPOM FISCAL ABERTO! IMPOSSÍVEL IMPORTAR DAV-OS.", vbCritical + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                        Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                            Dim Documento_Aberto As String
                            Documento_Aberto = String.Empty
                            If Not FiscNet_Obtem_Retornos(Documento_Aberto, "Abrir Dav", "LeIndicador", "NomeIndicador", "DocumentoAberto", 7, True) Then Exit Sub
                            If Documento_Aberto = "1" Then
                                MsgBox("CUPOM FISCAL ABERTO! IMPOSSÍVEL IMPORTAR DAV-OS.", vbCritical + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                        Case ModeloImpressora.Epson 'EPSON
                            Dim st_Fiscal As String
                            st_Fiscal = Space(56)
                            iRetorno = EPSON_Obter_Estado_Cupom(st_Fiscal)
                            If iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Abrir Dav - EPSON_Obter_Estado_Cupom")
                            If Mid(st_Fiscal, 1, 2) = "01" Then
                                MsgBox("CUPOM FISCAL ABERTO! IMPOSSÍVEL IMPORTAR DAV-OS.", vbCritical + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                        Case ModeloImpressora.ElginX5 'ELGIN
                            iRetorno = Elgin_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                            If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("Abrir Dav - Elgin_VerificaEstadoImpressoraMFD")
                            If iSt1 = 2 Then
                                MsgBox("CUPOM FISCAL ABERTO! IMPOSSÍVEL IMPORTAR DAV-OS.", vbCritical + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If

                        Case ModeloImpressora.Sweda 'SWEDA
                            iRetorno = ECF_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                            If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("Abrir Dav - ECF_VerificaEstadoImpressoraMFD")
                            ' In this check, ModeloImpressora.Sweda blocks the import when iSt1 is
                            ' 2 or more, not only when it is exactly 2.
                            If iSt1 >= 2 Then
                                MsgBox("CUPOM FISCAL ABERTO! IMPOSSÍVEL IMPORTAR DAV-OS.", vbCritical + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                        Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                            If X_Cupom_Aberto_NFCE_SAT Then
                                MsgBox("CUPOM FISCAL ABERTO! IMPOSSÍVEL IMPORTAR DAV-OS.", vbCritical + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                        Case ModeloImpressora.PririroUsb
                            Dim Status_Ecf As Integer
                            iRetorno = Pririro_FI_FlagsFiscais(Status_Ecf)
                            If iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Pririro_FI_FlagsFiscais", False)
                            If Status_Ecf = 1 Or Status_Ecf = 39 Then
                                MsgBox("CUPOM FISCAL ABERTO! IMPOSSÍVEL IMPORTAR DAV-OS.", vbCritical + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                    End Select
                    ' After frm_Importar_DAV_OS closes, ImportarDavOs runs directly, with no
                    ' handling of merged codes.
                    Centra_Pesquisa_Sem_Maximizar(frm_Importar_DAV_OS)
                    ImportarDavOs()

                End If
                ' Ctrl+F12 shows mnu_Fiscal at the same fixed point as the disabled-panel path
                ' above.
                If e.KeyCode = Keys.F12 Then
                    mnu_Fiscal.Show(Me, New Point(5, 350))
                End If
                'Seleciona o Estado para que não apareça os itens a seguir:
                Select Case st_UF.Text
                    ' This Select runs on every Control keypress. For BA, ES and PB it hides the
                    ' manual-note menu item and its separator each time, and Ctrl+F2 does nothing.
                    Case "BA", "ES", "PB"
                        mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente.Visible = False
                        ToolStripSeparator10.Visible = False
                    Case Else
                        'Utilizado para Informar Número de Cupom Fiscal Emitido por Meios Proprios.
                        If e.KeyCode = Keys.F2 Then
                            ' Outside those states, Ctrl+F2 records a manually issued note for the
                            ' last receipt. It is gated by the menu item's Enabled state.
                            If mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente.Enabled = False Then Exit Sub
                            ' Mid takes up to 20 characters of the last-receipt label, starting at
                            ' its 12th character. It returns "" when the text is shorter than 12
                            ' characters, so a short label is refused the same way as a zero
                            ' number.
                            If Mid(st_Ultimo_Cupom.Text, 12, 20) = "" Or Mid(st_Ultimo_Cupom.Text, 12, 20) = "0" Then
                                MsgBox("Número do Cupom Fiscal não pode ser Igual a Zero.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                            Dim st_PDV_Informar_NF_Emitida_Manual As String = String.Empty
                            st_PDV_Informar_NF_Emitida_Manual = st_PDV.Text
                            Dim st_CF_Informar_NF_Emitida_Manual As String = String.Empty
                            ' NR_NOTA_EMITIDA_MANUAL is looked up for this PDV, company and
                            ' branch. A numeric result means a note is already recorded, and the
                            ' user is told its number instead of being asked for another.
                            st_CF_Informar_NF_Emitida_Manual = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name,
                                                                                    "NR_NOTA_EMITIDA_MANUAL", "TBL_PDV", "CD_PDV = " _
                                                                                    & Trim(st_PDV_Informar_NF_Emitida_Manual) & " AND CD_EMPRESA = " & Codigo_Empresa _
                                                                                    & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)
                            If IsNumeric(st_CF_Informar_NF_Emitida_Manual) Then
                                MsgBox("Para Este Cupom Fiscal Já existe a Nota Manual Informada Número: " & st_CF_Informar_NF_Emitida_Manual, vbExclamation + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                            ' frm_Chamou names the manual-note form as the caller while it is open
                            ' and is cleared right after. This form opens only when
                            ' Get_Cupom_Aberto(True) returns True, the opposite test from the
                            ' other shortcuts.
                            frm_Chamou = "frm_Informar_NF_Emitida_Manualmente"
                            If Get_Cupom_Aberto(True) Then
                                Centra_Pesquisa_Sem_Maximizar(frm_Informar_NF_Emitida_Manualmente)
                            End If
                            frm_Chamou = ""
                        End If
                End Select
            Else
                ' This branch catches every modifier combination other than exactly Shift or
                ' exactly Control, so Alt+F1 or Ctrl+Shift+F2 also land here. Only F4 explicitly
                ' requires no modifier.
                If e.KeyCode = Keys.F1 Then Ajuda()
                ' Space only moves focus to the barcode box. The Enabled states of the menu items
                ' and labels decide whether F2 opens a receipt and F3 changes the quantity.
                If e.KeyCode = Keys.Space Then txt_Codigo_Barra.Focus()
                If e.KeyCode = Keys.F2 Then If mnu_Outras_Funcoes_IniciarVenda.Enabled Then Abrir_Cupom_Global(False)
                If e.KeyCode = Keys.F3 Then If lbl_Altera_Quantidade.Enabled Then Alterar_Quantidade()
                ' A user without item-cancel permission must confirm the prompt, where No is the
                ' default, and pass the authorization form. Cancelar_Item still runs only while
                ' lbl_Cancela_Item is enabled.
                If e.Modifiers = Keys.None AndAlso e.KeyCode = Keys.F4 Then
                    If X_Permite_Cancelar_Item_Cupom = False Then
                        MsgBox("O Usuário: " & st_Usuario.Text & " Não é Autorizado Para Efetuar Cancelamento de Item.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                        If MsgBox("Autoriza Cancelamento?", vbQuestion + vbDefaultButton2 + vbYesNo, My.Application.Info.Title) = vbNo Then
                            Exit Sub
                        End If
                        frm_Chamou = Me.Name & "_Cancela_Item_Cupom"
                        Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                        If X_Autorizou_Credito = False Then Exit Sub
                    End If
                    If lbl_Cancela_Item.Enabled Then Cancelar_Item()
                End If
                ' F5 starts closing the sale. A user with a checking account configured must have
                ' an open cash register, found through ObterCodigoCaixaEmAberto, whose Integer?
                ' result has no value when none is open.
                If e.KeyCode = Keys.F5 Then

                    ' Se o usuário estiver configurado com conta corrente, exige caixa aberto.
                    If Not IsNothing(_financeiroRepositorio.ObterUsuario(CInt(Codigo_Usuario)).CodigoContaCorrente) Then
                        Dim codigoCaixaEmAberto As Integer? = _financeiroRepositorio.ObterCodigoCaixaEmAberto(CInt(Codigo_Usuario))
                        If Not codigoCaixaEmAberto.HasValue Then
                            MessageBox.Show("Caixa fechado! " & vbCrLf & "Realize a abertura de caixa para prosseguir.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                    End If
                    If Codigo_Modelo_Impressora = ModeloImpressora.Nfce Then
                        Dim descontoQuantidade As Double
                        ' For the Nfce model, the item discounts of rows whose X_CANCELADO is
                        ' "NÃO" are summed. For example, 1,50 and 0 plus a cancelled row of 2,00
                        ' give 1,50. Quantity promotions are recalculated only when that sum and
                        ' the total discount are both 0.
                        descontoQuantidade = (From valor As System.Windows.Forms.DataGridViewRow In dgv_Produtos.Rows
                                              Where valor.Cells("X_CANCELADO").Value = "NÃO"
                                              Select CDbl(valor.Cells("VL_DESCONTO_ITEM").Value)).Sum()

                        If Vl_Desconto = 0 AndAlso descontoQuantidade = 0 Then
                            RecalcularProdutosPromocaoQuantidade()
                        End If

                        ' When some products fall outside their quantity-discount ranges, the user
                        ' is asked whether to continue, with No as the default. Answering No
                        ' recalculates the discounts, clears the list, resets
                        ' valorDescontoItemQuantidade and cancels the closing.
                        If listaProdutosDescontoQuantidade.Length > 0 Then
                            If MsgBox(String.Format("Existem produtos com desconto por quantidade fora do intervalo:{0}{1}Deseja continuar?", vbCrLf, listaProdutosDescontoQuantidade.ToString), MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then
                                RecalcularDescontosQuantidade()
                                listaProdutosDescontoQuantidade.Clear()
                                valorDescontoItemQuantidade = 0
                                Exit Sub
                            End If
                        End If
                    End If
                    ' The payment panel is prepared before the imported customer is applied. When
                    ' imported data carries a CPF/CNPJ, its entity code goes into txt_Cliente and
                    ' the name is read from TBL_ENTIDADES.
                    CopiarPainelAuxiliar()
                    pnl_Pagamento.Enabled = True
                    HabilitarCamposTotais()
                    If Not Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade Is Nothing Then
                        txt_Cliente.Text = Dados_Lancamento_Importar.Cd_Entidade
                        Dados_Lancamento_Importar.Ds_Nome_Entidade = retornarValorConsulta(Of String)(String.Format("SELECT DS_ENTIDADE FROM TBL_ENTIDADES WHERE CD_ENTIDADE = {0}", txt_Cliente.Text), Nothing, False)
                    End If
                    If lbl_Fechar_Venda.Enabled Then
                        ' The model list covers every model handled in this handler. A code
                        ' outside it skips Iniciar_Fechamento_Global, but the payment reset below
                        ' still runs. ModeloImpressora.PririroUsb must also pass its serial-number
                        ' check.
                        Select Case Codigo_Modelo_Impressora
                            Case ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.Nfce, ModeloImpressora.PririroUsb, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                                Dim N_Fabricacao As String = Space(300)
                                If Codigo_Modelo_Impressora = ModeloImpressora.PririroUsb Then
                                    iRetorno = Pririro_FI_NumeroSerieMFD(Nr_Fabricacao)
                                    If Not Pririro_Verifica_iRetorno_Impressora(N_Fabricacao, True) Then Exit Sub
                                End If
                                Iniciar_Fechamento_Global()
                        End Select
                        ' For a sale with no pre-sale, DAV or DAV-OS, if imported data carries a
                        ' CPF/CNPJ and txt_Cliente differs from Cd_Cliente, the customer controls
                        ' are disabled and the customer is locked for this closing.
                        If Cd_Pre_Venda = 0 And Cd_DAV = 0 And Cd_DAV_OS = 0 Then
                            If Not Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade Is Nothing Then
                                If txt_Cliente.Text <> Cd_Cliente Then
                                    lab_Cliente.Enabled = False
                                    lbl_Cliente.Enabled = False
                                    txt_Cliente.Enabled = False
                                End If
                            End If
                        End If

                        ' Payments and paid totals are cleared before Controla_Fechamento(True),
                        ' so amounts from an earlier closing that was abandoned with Escape do not
                        ' carry over.
                        Pagamentos_Cupom.Clear()
                        Vl_Total_Pago_Fechamento = 0
                        Vl_Pago_Financeiro = 0
                        Controla_Fechamento(True)
                    End If
                End If
                If e.KeyCode = Keys.F6 Then If lbl_Cancelar_Cupom.Enabled Then Cancelar_Cupom_Global(False, False)
                If e.KeyCode = Keys.F7 Then
                    ' F7 opens the TEF administrative functions. It needs the TEF administration
                    ' menu item enabled and creates a new TEF_Dedicado for the current ECF and PDV
                    ' on each press.
                    If mnu_Outras_Funcoes_AdministracaoTEF.Enabled = False Then Exit Sub
                    TefDedicado = New TEF_Dedicado(ImpressoraECF, st_PDV.Text, False)
                    Select Case Codigo_Modelo_Impressora
                        Case ModeloImpressora.Pririro 'PRIRIRO
                            Dim Status As Pririro.Fiscal.ECF.StatusImpressora
                            ' The Pririro model retries VerificarEstado until it succeeds. Each
                            ' failure shows the message and stack trace, where Yes, the default,
                            ' retries and No leaves the handler.
                            Do
                                Try
                                    Status = ImpressoraECF.VerificarEstado
                                    Exit Do
                                Catch ex As Exception
                                    Setar_Foco_Aplicacao(False)
                                    Dim icon As MessageBoxIcon = MessageBoxIcon.Exclamation
                                    Dim botoes As MessageBoxButtons = MessageBoxButtons.YesNo
                                    Dim mensagem As String = String.Format("Impressora não responde. Tentar imprimir novamente?{0}Erro: {1}{2}Pilha de Chamadas: {3}",
                                               Environment.NewLine, ex.Message, Environment.NewLine, ex.StackTrace)
                                    Dim result As DialogResult = MessageBox.Show(mensagem, My.Application.Info.Title, botoes, icon, MessageBoxDefaultButton.Button1)
                                    If result = DialogResult.No Then
                                        Exit Sub
                                    End If
                                End Try
                            Loop While True
                            If Status.CupomFiscalAberto Then
                                MsgBox("CUPOM FISCAL ABERTO! FUNÇÃO ADMINISTRATIVA TEF NÃO PODE PROSSEGUIR", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            Else
                                ' X_TEF_Dedicado and X_TEF are compared as the text "True". The
                                ' dedicated module gets Funcao 110 before its form is shown. The
                                ' dial-up module needs the form to leave a non-empty Rede_TEF.
                                ' With neither module on, a license message is shown.
                                If X_TEF_Dedicado = "True" Then
                                    TefDedicado.Funcao = 110
                                    Centra_Pesquisa_Sem_Maximizar(frm_TEF_Dedicado)
                                ElseIf X_TEF = "True" Then
                                    Centra_Pesquisa_Sem_Maximizar(frm_TEF_Discado)
                                    If Rede_TEF = "" Then Exit Sub
                                    AdministrativoTEF(Rede_TEF)
                                Else
                                    MsgBox("MÓDULO TEF NÃO LIBERADO NA LICENÇA DO SISTEMA." & vbCrLf _
                                     & "CONTATE O ADMINISTRADOR DO SISTEMA.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                    Exit Sub
                                End If
                                ' When both fields qualify, the txt_VlPagar.Focus call runs last
                                ' and keeps the focus.
                                If txt_Codigo_Barra.Enabled Then txt_Codigo_Barra.Focus()
                                If pnl_Pagamento.Visible Then If txt_VlPagar.Enabled Then txt_VlPagar.Focus()
                            End If
                        Case ModeloImpressora.Daruma 'ELGIN NOVA
                            Dim St_Fiscal As String
                            Dim Retaguarda As Integer
                            St_Fiscal = Space(2)
                            iRetorno = rCFVerificarStatus_ECF_Daruma(St_Fiscal, Retaguarda)
                            If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            St_Fiscal = Val(St_Fiscal)
                            If St_Fiscal <> "0" Then
                                MsgBox("CUPOM FISCAL ABERTO! FUNÇÃO ADMINISTRATIVA TEF NÃO PODE PROSSEGUIR.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            Else

                                If X_TEF_Dedicado = "True" Then
                                    TefDedicado.Funcao = 110
                                    Centra_Pesquisa_Sem_Maximizar(frm_TEF_Dedicado)
                                ElseIf X_TEF = "True" Then
                                    Centra_Pesquisa_Sem_Maximizar(frm_TEF_Discado)
                                    If Rede_TEF = "" Then Exit Sub
                                    AdministrativoTEF(Rede_TEF)
                                Else
                                    MsgBox("MÓDULO TEF NÃO LIBERADO NA LICENÇA DO SISTEMA." & vbCrLf _
                                     & "CONTATE O ADMINISTRADOR DO SISTEMA.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                    Exit Sub
                                End If

                                If txt_Codigo_Barra.Enabled Then txt_Codigo_Barra.Focus()
                                If pnl_Pagamento.Visible Then If txt_VlPagar.Enabled Then txt_VlPagar.Focus()
                            End If
                        Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                            Dim Documento_Aberto As String
                            Documento_Aberto = String.Empty
                            If Not FiscNet_Obtem_Retornos(Documento_Aberto, "TEF", "LeIndicador", "NomeIndicador", "DocumentoAberto", 7, True) Then Exit Sub
                            If Documento_Aberto = "1" Then
                                MsgBox("CUPOM FISCAL ABERTO! FUNÇÃO ADMINISTRATIVA TEF NÃO PODE PROSSEGUIR.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                            If X_TEF_Dedicado = "True" Then
                                TefDedicado.Funcao = 110
                                Centra_Pesquisa_Sem_Maximizar(frm_TEF_Dedicado)
                            ElseIf X_TEF = "True" Then
                                Centra_Pesquisa_Sem_Maximizar(frm_TEF_Discado)
                                If Rede_TEF = "" Then Exit Sub
                                AdministrativoTEF(Rede_TEF)
                            Else
                                MsgBox("MÓDULO TEF NÃO LIBERADO NA LICENÇA DO SISTEMA." & vbCrLf _
                                 & "CONTATE O ADMINISTRADOR DO SISTEMA.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                            If txt_Codigo_Barra.Enabled Then txt_Codigo_Barra.Focus()
                            If pnl_Pagamento.Visible Then If txt_VlPagar.Enabled Then txt_VlPagar.Focus()
                        Case ModeloImpressora.Epson 'EPSON
                            Dim st_Fiscal As String = Space(56)
                            iRetorno = EPSON_Obter_Estado_Cupom(st_Fiscal)
                            If iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("TEF - EPSON_Obter_Estado_Cupom")
                            If Mid(st_Fiscal, 1, 2) = "01" Then
                                MsgBox("CUPOM FISCAL ABERTO! FUNÇÃO ADMINISTRATIVA TEF NÃO PODE PROSSEGUIR.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            Else

                                If X_TEF_Dedicado = "True" Then
                                    TefDedicado.Funcao = 110
                                    Centra_Pesquisa_Sem_Maximizar(frm_TEF_Dedicado)
                                ElseIf X_TEF = "True" Then
                                    Centra_Pesquisa_Sem_Maximizar(frm_TEF_Discado)
                                    If Rede_TEF = "" Then Exit Sub
                                    AdministrativoTEF(Rede_TEF)
                                Else
                                    MsgBox("MÓDULO TEF NÃO LIBERADO NA LICENÇA DO SISTEMA." & vbCrLf _
                                     & "CONTATE O ADMINISTRADOR DO SISTEMA.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                    Exit Sub
                                End If
                                If txt_Codigo_Barra.Enabled Then txt_Codigo_Barra.Focus()
                                If pnl_Pagamento.Visible Then If txt_VlPagar.Enabled Then txt_VlPagar.Focus()
                            End If
                        Case ModeloImpressora.ElginX5 'ELGIN
                            iRetorno = Elgin_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                            If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("TEF - Elgin_VerificaEstadoImpressoraMFD")
                            If iSt1 = 2 Then
                                MsgBox("CUPOM FISCAL ABERTO! FUNÇÃO ADMINISTRATIVA TEF NÃO PODE PROSSEGUIR.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            Else
                                If X_TEF_Dedicado = "True" Then
                                    TefDedicado.Funcao = 110
                                    Centra_Pesquisa_Sem_Maximizar(frm_TEF_Dedicado)
                                ElseIf X_TEF = "True" Then
                                    Centra_Pesquisa_Sem_Maximizar(frm_TEF_Discado)
                                    If Rede_TEF = "" Then Exit Sub
                                    AdministrativoTEF(Rede_TEF)
                                Else
                                    MsgBox("MÓDULO TEF NÃO LIBERADO NA LICENÇA DO SISTEMA." & vbCrLf _
                                     & "CONTATE O ADMINISTRADOR DO SISTEMA.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                    Exit Sub
                                End If
                                If txt_Codigo_Barra.Enabled Then txt_Codigo_Barra.Focus()
                                If pnl_Pagamento.Visible Then If txt_VlPagar.Enabled Then txt_VlPagar.Focus()
                            End If
                        Case ModeloImpressora.Sweda ' SWEDA
                            iRetorno = ECF_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                            If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("TEF - ECF_VerificaEstadoImpressoraMFD")
                            If iSt1 = 2 Then
                                MsgBox("CUPOM FISCAL ABERTO! FUNÇÃO ADMINISTRATIVA TEF NÃO PODE PROSSEGUIR.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                            If X_TEF_Dedicado = "True" Then
                                TefDedicado.Funcao = 110
                                Centra_Pesquisa_Sem_Maximizar(frm_TEF_Dedicado)
                            ElseIf X_TEF = "True" Then
                                Centra_Pesquisa_Sem_Maximizar(frm_TEF_Discado)
                                If Rede_TEF = "" Then Exit Sub
                                AdministrativoTEF(Rede_TEF)
                            Else
                                MsgBox("MÓDULO TEF NÃO LIBERADO NA LICENÇA DO SISTEMA." & vbCrLf _
                                 & "CONTATE O ADMINISTRADOR DO SISTEMA.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                            If txt_Codigo_Barra.Enabled Then txt_Codigo_Barra.Focus()
                            If pnl_Pagamento.Visible Then If txt_VlPagar.Enabled Then txt_VlPagar.Focus()
                        Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                            If X_Cupom_Aberto_NFCE_SAT Then
                                MsgBox("CUPOM FISCAL ABERTO! FUNÇÃO ADMINISTRATIVA TEF NÃO PODE PROSSEGUIR.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If

                            If X_TEF_Dedicado = "True" Then
                                TefDedicado.Funcao = 110
                                Centra_Pesquisa_Sem_Maximizar(frm_TEF_Dedicado)
                            ElseIf X_TEF = "True" Then
                                Centra_Pesquisa_Sem_Maximizar(frm_TEF_Discado)
                                If Rede_TEF = "" Then Exit Sub
                                AdministrativoTEF(Rede_TEF)
                            Else
                                MsgBox("MÓDULO TEF NÃO LIBERADO NA LICENÇA DO SISTEMA." & vbCrLf _
                                 & "CONTATE O ADMINISTRADOR DO SISTEMA.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            End If

                            If txt_Codigo_Barra.Enabled Then txt_Codigo_Barra.Focus()
                            If pnl_Pagamento.Visible Then If txt_VlPagar.Enabled Then txt_VlPagar.Focus()

                        Case ModeloImpressora.PririroUsb 'Pririro para Testes...
                            Dim iStatus_Cupom_Fiscal As Integer
                            iRetorno = Pririro_FI_FlagsFiscais(iStatus_Cupom_Fiscal)
                            If iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("TEF - Pririro_FI_FlagsFiscais", False)
                            ' In the TEF check, ModeloImpressora.PririroUsb treats the flag values
                            ' 1, 33, 35 and 37 as an open document, a different set from the 1 and
                            ' 39 used by the imports.
                            If iStatus_Cupom_Fiscal = 1 Or iStatus_Cupom_Fiscal = 33 Or iStatus_Cupom_Fiscal = 35 Or iStatus_Cupom_Fiscal = 37 Then
                                MsgBox("CUPOM FISCAL ABERTO! FUNÇÃO ADMINISTRATIVA TEF NÃO PODE PROSSEGUIR.", vbCritical + vbOKOnly, My.Application.Info.Title)
                                Exit Sub
                            Else
                                If X_TEF_Dedicado = "True" Then
                                    TefDedicado.Funcao = 110
                                    Centra_Pesquisa_Sem_Maximizar(frm_TEF_Dedicado)
                                ElseIf X_TEF = "True" Then
                                    Centra_Pesquisa_Sem_Maximizar(frm_TEF_Discado)
                                    If Rede_TEF = "" Then Exit Sub
                                    AdministrativoTEF(Rede_TEF)
                                Else
                                    MsgBox("MÓDULO TEF NÃO LIBERADO NA LICENÇA DO SISTEMA." & vbCrLf _
                                     & "CONTATE O ADMINISTRADOR DO SISTEMA.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                    Exit Sub
                                End If
                                If txt_Codigo_Barra.Enabled Then txt_Codigo_Barra.Focus()
                                If pnl_Pagamento.Visible Then If txt_VlPagar.Enabled Then txt_VlPagar.Focus()
                            End If
                    End Select
                End If
                If e.KeyCode = Keys.F8 Then
                    ' F8 and F9 check the user's permission first and report a refusal. With
                    ' permission, the cash supply or withdrawal runs only while its menu item is
                    ' enabled, and otherwise nothing happens.
                    If X_Permite_Suprimento_PDV Then
                        If mnu_Outras_Funcoes_Suprimento.Enabled Then Suprimento()
                    Else
                        MsgBox("USUÁRIO SEM PERMISSÃO PARA EFETUAR SUPRIMENTO DE CAIXA!", vbExclamation + vbOKOnly, My.Application.Info.Title)
                        Exit Sub
                    End If
                End If
                If e.KeyCode = Keys.F9 Then
                    If X_Permite_Sangria_PDV Then
                        If mnu_Outras_Funcoes_Sangria.Enabled Then Sangria()
                    Else
                        MsgBox("USUÁRIO SEM PERMISSÃO PARA EFETUAR SANGRIA DE CAIXA!", vbExclamation + vbOKOnly, My.Application.Info.Title)
                        Exit Sub
                    End If
                End If
                If e.KeyCode = Keys.F10 Then
                    Select Case Codigo_Modelo_Impressora
                        ' F10 opens the cash register through Abrir_Caixa_Global for the listed
                        ' models, when the open-register menu item is enabled.
                        Case ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.Nfce, ModeloImpressora.PririroUsb, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                            If mnu_Outras_Funcoes_AbrirCaixa.Enabled Then Abrir_Caixa_Global()
                    End Select
                End If
                If e.KeyCode = Keys.F11 Then
                    ' F11 closes the cash register only while its menu item is enabled.
                    If mnu_Outras_Funcoes_FecharCaixa.Enabled Then
                        Fechar_Caixa()
                    End If
                End If
                If e.KeyCode = Keys.F12 Then
                    ' With the barcode box focused, F12 cycles the lookup mode stored in the label
                    ' text: BARRAS, then PRODUTO, then BALANÇA, then MÚLTIPLO, then back to
                    ' BARRAS. Any other label text is left unchanged.
                    If Me.ActiveControl.Name = "txt_Codigo_Barra" Then
                        If lbl_Codigo_Pesquisa.Text = "CÓDIGO BARRAS" Then
                            lbl_Codigo_Pesquisa.Text = "CÓDIGO PRODUTO"
                        ElseIf lbl_Codigo_Pesquisa.Text = "CÓDIGO BALANÇA" Then
                            lbl_Codigo_Pesquisa.Text = "CÓDIGO MÚLTIPLO"
                        ElseIf lbl_Codigo_Pesquisa.Text = "CÓDIGO PRODUTO" Then
                            lbl_Codigo_Pesquisa.Text = "CÓDIGO BALANÇA"
                        ElseIf lbl_Codigo_Pesquisa.Text = "CÓDIGO MÚLTIPLO" Then
                            lbl_Codigo_Pesquisa.Text = "CÓDIGO BARRAS"
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Every exception, from device calls, database queries or text-to-number conversion,
            ' ends the key handling here and is reported with the method and form names. Changes
            ' made before the failure stay in place.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

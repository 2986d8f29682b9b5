' Handles the main point-of-sale form's fiscal and other-functions menu entries: certificate and
' fiscal settings, sale closing, cash closing, operator reports, payment form selection, item
' surcharges and printer rounding or truncation programming. Most entries first call
' Get_Cupom_Aberto(True) and stop when it returns True, then open another form through the
' Centra_* helpers. Device work branches on Variaveis.Codigo_Modelo_Impressora, and each printer
' model gets its own driver calls and result checks. Driver results pass through the shared
' Variaveis.iRetorno. Caught exceptions go to Trata_Erros with the current method name appended.
Imports Mivorio.Empresarial.Design.Repositorio
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Entities.dbo
Imports Mivorio.Empresarial.Negocio
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Repositorio.Financeiro

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region "Declarações"

#End Region

#Region "Menu Opções Fiscais"

    ''' <summary>
    ''' When the certificate central is in use, the signing certificate is taken from it and the
    ''' handler stops after the notice, so the local certificate selection below is never offered.
    ''' </summary>
    Private Sub mnu_Fiscal_NFCe_Certificado_Click(sender As Object, e As EventArgs) Handles mnu_Fiscal_NFCe_Certificado.Click
        If Variaveis.CentralCertificadosServico.ObterUsoCentralCertificados() Then
            Variaveis.Certificado_Digital = Variaveis.CentralCertificadosServico.ObterCertificadoParaAssinatura()
            MsgBox("Você está utilizando a Central de Certificados!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Exit Sub
        End If

        ' The global certificate is replaced by an empty X509Certificate2 before
        ' Get_Certificado_NFCe(True) runs, so a previously loaded certificate is not left in place
        ' while a new one is chosen.
        Dim NFe_Certificado As New nfe
        Variaveis.Certificado_Digital = New System.Security.Cryptography.X509Certificates.X509Certificate2
        NFe_Certificado.Get_Certificado_NFCe(True)
    End Sub

    Private Sub mnu_Fiscal_NFCe_Configuracoes_Click(sender As Object, e As EventArgs) Handles mnu_Fiscal_NFCe_Configuracoes.Click
        ' Fiscal settings cannot be opened while a receipt is open; the same guard protects the
        ' file management, cash closing, operator report and registers entries.
        If Get_Cupom_Aberto(True) = True Then Exit Sub

        Centra_Detalhamento_Sem_Maximizar(frm_NFCe_Configuracoes, 1)
    End Sub

    Private Sub mnu_Fiscal_NFCe_Gerenciamento_Arquivo_NFCE_Click(sender As Object, e As EventArgs) Handles mnu_Fiscal_NFCe_Gerenciamento_Arquivo_NFCE.Click
        If Get_Cupom_Aberto(True) = True Then Exit Sub

        Centra_Detalhamento_Sem_Maximizar(frm_NFCe_Gerenciamento_Arquivo_XML, 1)
    End Sub

#End Region

#Region "Menu Outras Funções"

    Private Sub mnu_Outras_Funcoes_AlterarQuantidade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Outras_Funcoes_AlterarQuantidade.Click

        ' The on-screen label's Enabled state is the gate, so this menu entry only works when the
        ' matching shortcut label is currently available; cancel item and close sale follow the
        ' same rule.
        If lbl_Altera_Quantidade.Enabled = True Then

            Alterar_Quantidade()

        End If

    End Sub

    Private Sub mnu_Outras_Funcoes_CancelarItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Outras_Funcoes_CancelarItem.Click

        If lbl_Cancela_Item.Enabled = True Then

            Cancelar_Item()

        End If

    End Sub

    Private Sub mnu_Outras_Funcoes_FecharVenda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Outras_Funcoes_FecharVenda.Click

        ' The open-register check applies only to users linked to a current account. A user whose
        ' CodigoContaCorrente is Nothing skips it and can close a sale without an open register.
        If Not IsNothing(_financeiroRepositorio.ObterUsuario(Variaveis.Codigo_Usuario).CodigoContaCorrente) Then
            If Not _financeiroRepositorio.ObterCodigoCaixaEmAberto(Variaveis.Codigo_Usuario).HasValue Then
                MessageBox.Show("Caixa fechado! " & Chr(13) & Chr(10) & "Realize a abertura de caixa para prosseguir.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        End If

        Try
            If lbl_Fechar_Venda.Enabled = True Then

                ' Only the listed models start the global closing. For any other model the payment
                ' reset and Controla_Fechamento below still run, but Iniciar_Fechamento_Global is
                ' not called.
                Select Case Variaveis.Codigo_Modelo_Impressora

                    Case ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.Nfce, ModeloImpressora.PririroUsb, ModeloImpressora.SatCfe
                        ' Quantity promotions are rechecked only for the NFC-e model, before
                        ' anything is closed.
                        If Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.Nfce Then
                            Call RecalcularProdutosPromocaoQuantidade()
                            ' listaProdutosDescontoQuantidade collects text describing items whose
                            ' quantity falls outside their discount range. When it is empty, no
                            ' prompt is shown and closing goes ahead.
                            If listaProdutosDescontoQuantidade.Length > 0 Then
                                ' DefaultButton2 makes No the default answer. No recalculates the
                                ' quantity discounts, clears the list and sets
                                ' valorDescontoItemQuantidade back to 0 so the next attempt starts
                                ' fresh, then abandons the closing. Yes keeps the out-of-range
                                ' items as they are.
                                If MsgBox(String.Format("Existem produtos com desconto por quantidade fora do intervalo:{0}{1}Deseja continuar?", vbCrLf, listaProdutosDescontoQuantidade.ToString()), MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = vbNo Then
                                    Call RecalcularDescontosQuantidade()
                                    listaProdutosDescontoQuantidade.Clear()
                                    valorDescontoItemQuantidade = 0
                                    Exit Sub
                                End If
                            End If
                        End If
                        Iniciar_Fechamento_Global()

                End Select

                ' Collected payments and both paid totals are reset each time closing starts, so
                ' reopening the closing discards any earlier partial payments.
                Pagamentos_Cupom.Clear()

                Vl_Total_Pago_Fechamento = 0

                Vl_Pago_Financeiro = 0

                Controla_Fechamento(True)

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub mnu_Outras_Funcoes_FechamentoCaixa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Outras_Funcoes_FechamentoCaixa.Click

        If Get_Cupom_Aberto(True) = True Then
            Exit Sub
        End If
        CentraMDIFilho_Modal(frm_Fechamento_Caixa, 1)

    End Sub

    Private Sub mnu_Outras_Funcoes_Recarregar_Forma_Pagto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Outras_Funcoes_Recarregar_Forma_Pagto.Click

        Try

            ' Payment forms are reloaded only for the listed printer models. With NFC-e or SAT
            ' selected, the handler does nothing.
            Select Case Variaveis.Codigo_Modelo_Impressora

                Case ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb

                    Recarregar_Forma_Pagamento(True)

            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub mnu_Outras_Funcoes_NotaFiscalPaulista_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Outras_Funcoes_NotaFiscalPaulista.Click

        If Get_Cupom_Aberto(True) = True Then Exit Sub

        Centra_Pesquisa_Sem_Maximizar(frm_CAT52)

    End Sub

    Private Sub mnu_Outras_Funcoes_Relatorio_Operador_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Outras_Funcoes_Relatorio_Operador.Click

        If Get_Cupom_Aberto(True) = True Then
            Exit Sub
        End If

        ' frm_Chamou tells the authorisation form which action asked for it. The outcome is read
        ' back from X_Autorizou_Credito once that form has closed.
        Variaveis.frm_Chamou = Me.Name & "_Relatorio_Operador"

        Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

        If Variaveis.X_Autorizou_Credito = True Then

            lbl_Produto.Text = "Aguarde... Verificando se Imprime Relatório Gerencial Relatório de Operador(a)." 'Verifica se Imprime Relatório Gerencial Retirada de Caixa"

            ' Printing depends on the X_EMITIR_RELATORIO_RETIRADA_DE_CAIXA column of the current
            ' printer's row, looked up by Cd_Impressora. The status label stays visible while the
            ' lookup runs.
            Me.X_Imprime_Relatorio_Operador = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_EMITIR_RELATORIO_RETIRADA_DE_CAIXA", "TBL_PDV_IMPRESSORAS", "CD_IMPRESSORA = " & Variaveis.Cd_Impressora, "", "", False)

            If Me.X_Imprime_Relatorio_Operador = True Then

                If MsgBox("CONFIRMA EMITIR RELATÓRIO DO OPERADOR DE CAIXA?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then

                    ' Device printers produce the report through Gera_Relatorio_Operador. NFC-e
                    ' and SAT instead fill a report layout from the stored documents table.
                    If Variaveis.Codigo_Modelo_Impressora <> ModeloImpressora.Nfce And Variaveis.Codigo_Modelo_Impressora <> ModeloImpressora.SatCfe Then

                        Gera_Relatorio_Operador()

                    Else

                        Dim Dt_Hoje As String

                        ' The date comes from the server rather than the local clock. It is
                        ' formatted year/month/day to fit the CDATE call inside the selection
                        ' formula.
                        Dt_Hoje = Busca_DataHora_Servidor(4).ToString("yyyy/MM/dd")

                        Dim Sql As New System.Text.StringBuilder
                        ' This builds a record selection formula using braces field syntax:
                        ' today's documents for the current user and printer. For example, user 7
                        ' and printer 2 add "CD_USUARIO} = 7 AND" and "CD_IMPRESSORA} = 2" to the
                        ' date test.
                        Sql.Append("{SRE_TMP_PDV_DEMAIS_DOCUMENTOS_NFCESAT.DT_LANCAMENTO} = CDATE('" & Dt_Hoje & "') " & _
                                   "AND {SRE_TMP_PDV_DEMAIS_DOCUMENTOS_NFCESAT.CD_USUARIO} = " & Variaveis.Codigo_Usuario & " AND {SRE_TMP_PDV_DEMAIS_DOCUMENTOS_NFCESAT.CD_IMPRESSORA} = " & Variaveis.Cd_Impressora & "")
                        ' Documents whose origin is 'RG' are left out of the operator report.
                        Sql.Append(" AND {SRE_TMP_PDV_DEMAIS_DOCUMENTOS_NFCESAT.DS_ORIGEM} <> 'RG'")
                        Variaveis.Ds_Formula_Relatorio = Sql.ToString

                        Variaveis.Imp_Estilo = 1
                        Variaveis.frm_Chamou = "frmRelatorioOperadorNFCESAT"


                        ' The formula, Imp_Estilo and frm_Chamou all travel through Variaveis, so
                        ' they must be set before Centra_Relatorio opens the layout.
                        Centra_Relatorio("rel_Operador_NFCESAT.lay", "Relatório Operador", "Relatório Operador", False, 0)

                    End If

                End If

            End If

            ' The status label is reset after either report path, and also after the user
            ' declines, but only when authorisation was granted.
            lbl_Produto.Text = "Pronto."

        End If

    End Sub

    Private Sub mnu_Programar_ECF_ProgramaArredondamento_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Programar_ECF_ProgramaArredondamento.Click

        Try
            If Get_Cupom_Aberto(True) = True Then
                Exit Sub
            End If
            ' Any answer but Yes returns before the database or the printer is touched.
            If MsgBox("ESTA FUNÇÃO REALIZA O ARREDONDAMENTO" & vbNewLine & _
                      "DA IMPRESSORA FISCAL. " & vbNewLine & _
                      "PARA PROGRAMAR, SOMENTE APÓS A REDUÇÃO Z." & vbNewLine & vbNewLine & _
                      "CONFIRMA A PROGRAMAÇÃO?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, My.Application.Info.Title) <> MsgBoxResult.Yes Then Exit Sub
            ' A value of 1 in NR_ARREDONDAR_TRUNCAR marks rounding; the truncation handler writes
            ' 0 to the same column. The row is updated and GravarMD5 is called for the same filter
            ' before any device call, and the model branches below do not revert this when they
            ' report an error.
            RepositorioBaseEmpresarial.ObterInstancia.Query(String.Format("UPDATE TBL_PDV_IMPRESSORAS SET NR_ARREDONDAR_TRUNCAR = 1 WHERE CD_IMPRESSORA = {0}", jalneMex.Variaveis.Codigo_Impressora))
            GravarMD5(String.Format("CD_IMPRESSORA = {0}", jalneMex.Variaveis.Codigo_Impressora), "TBL_PDV_IMPRESSORAS", "")
            ' Each model has its own programming call. Most treat iRetorno = 1 as success, and the
            ' unsupported models only show a message while keeping the database change.
            Select Case Variaveis.Codigo_Modelo_Impressora

                Case ModeloImpressora.Pririro
                    'PROGRAMAÇÃO DO ARREDONDAMENTO
                    Call Variaveis.ImpressoraECF.Inicializacao.HabilitarArredondamento()

                    If Variaveis.iRetorno <> 1 Then
                        Call Pririro_Verifica_iRetorno_Impressora("mnu_Programar_ECF_ProgramaTruncamento - Pririro_FI_Truncamento", False)
                        MsgBox("OCORREU UM ERRO NA FUNÇÃO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If

                    MsgBox("PROGRAMAÇÃO EFETUADA COM SUCESSO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                Case ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginFitPadraoFiscnet
                    MsgBox("FUNÇÃO NÃO SUPORTADA PARA ESTE MODELO DE ECF!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Case ModeloImpressora.ElginX5
                    Variaveis.iRetorno = Elgin_ECF.Elgin_ProgramaArredondamento()

                    If Variaveis.iRetorno <> 1 Then
                        Call Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("mnu_Programar_ECF_ProgramaTruncamento - Elgin_ProgramaTruncamento")
                        MsgBox("OCORREU UM ERRO NA FUNÇÃO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If
                    MsgBox("PROGRAMAÇÃO EFETUADA COM SUCESSO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Case ModeloImpressora.Sweda
                    Variaveis.iRetorno = ECF_ECF.ECF_ProgramaArredondamento()

                    If Variaveis.iRetorno <> 1 Then
                        Call ECF_ECF.Sweda_Verifica_iRetorno_Impressora("mnu_Programar_ECF_ProgramaTruncamento - ECF_ProgramaTruncamento")
                        MsgBox("OCORREU UM ERRO NA FUNÇÃO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If
                    MsgBox("PROGRAMAÇÃO EFETUADA COM SUCESSO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Case ModeloImpressora.PririroUsb
                    ' The USB model's call and result check are in
                    ' ConfigurarFucaoArredondamentoPririroUsb.
                    ConfigurarFucaoArredondamentoPririroUsb()

            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Pririro USB (model 10) rounding. Success is 1; any other value is reported through
    ''' Pririro_Verifica_iRetorno_Impressora.
    ''' </summary>
    Private Sub ConfigurarFucaoArredondamentoPririroUsb()
        ' The driver result is stored in the shared Variaveis.iRetorno. Any value other than 1
        ' triggers the error report and skips the success message.
        Variaveis.iRetorno = Pririro_FI_ProgramaArredondamento()

        If Variaveis.iRetorno <> 1 Then
            Call Pririro_Verifica_iRetorno_Impressora("mnu_Programar_ECF_ProgramaTruncamento - Pririro_FI_ProgramaArredondamento", False)
            MsgBox("OCORREU UM ERRO NA FUNÇÃO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Exit Sub
        End If
        ' The success text is built with AppendLine, so the message ends in a line break.
        Dim arredonda As New Text.StringBuilder
        arredonda.AppendLine("PROGRAMAÇÃO DE ARREDONDAMENTO EFETUADA COM SUCESSO!")
        MsgBox(arredonda.ToString, MsgBoxStyle.Exclamation, My.Application.Info.Title)
    End Sub

    ''' <summary>
    ''' Pririro USB (model 10) truncation, with the same return check as rounding.
    ''' </summary>
    Private Sub ConfigurarFucaoTruncamentoPririroUsb()

        ' Follows the same flow as the rounding routine: a failure is reported through the checker
        ' and a generic error, and success shows a confirmation.
        Variaveis.iRetorno = Pririro_FI_ProgramaTruncamento()

        If Variaveis.iRetorno <> 1 Then
            Call Pririro_Verifica_iRetorno_Impressora("mnu_Programar_ECF_ProgramaTruncamento - Pririro_FI_ProgramaTruncamento", False)
            MsgBox("OCORREU UM ERRO NA FUNÇÃO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Exit Sub
        End If
        Dim truncamento As New Text.StringBuilder
        truncamento.AppendLine("PROGRAMAÇÃO DE TRUNCAMENTO EFETUADA COM SUCESSO!")
        MsgBox(truncamento.ToString, MsgBoxStyle.Exclamation, My.Application.Info.Title)
    End Sub

    Private Sub mnu_Programar_ECF_ProgramaTruncamento_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Programar_ECF_ProgramaTruncamento.Click

        Try
            If Get_Cupom_Aberto(True) = True Then
                Exit Sub
            End If
            ' Uses the same confirmation as rounding; declining leaves the database and the
            ' printer untouched.
            If MsgBox("ESTA FUNÇÃO REALIZA O TRUNCAMENTO" & vbNewLine & _
                      "DA IMPRESSORA FISCAL. " & vbNewLine & _
                      "PARA PROGRAMAR, SOMENTE APÓS A REDUÇÃO Z." & vbNewLine & vbNewLine & _
                      "CONFIRMA A PROGRAMAÇÃO?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, My.Application.Info.Title) <> MsgBoxResult.Yes Then Exit Sub
            ' A value of 0 here marks truncation, the counterpart of the 1 written by the rounding
            ' handler. As there, the row and its GravarMD5 call happen before the printer is
            ' programmed.
            RepositorioBaseEmpresarial.ObterInstancia.Query(String.Format("UPDATE TBL_PDV_IMPRESSORAS SET NR_ARREDONDAR_TRUNCAR = 0 WHERE CD_IMPRESSORA = {0}", jalneMex.Variaveis.Codigo_Impressora))
            GravarMD5(String.Format("CD_IMPRESSORA = {0}", jalneMex.Variaveis.Codigo_Impressora), "TBL_PDV_IMPRESSORAS", "")
            Select Case Variaveis.Codigo_Modelo_Impressora

                Case ModeloImpressora.Pririro

                    'PROGRAMAÇÃO DO TRUNCAMANTO
                    Call Variaveis.ImpressoraECF.Inicializacao.HabilitarTruncamento()

                    If Variaveis.iRetorno <> 1 Then
                        Call Pririro_Verifica_iRetorno_Impressora("mnu_Programar_ECF_ProgramaTruncamento - Pririro_FI_Truncamento", False)
                        MsgBox("OCORREU UM ERRO NA FUNÇÃO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If
                    MsgBox("PROGRAMAÇÃO EFETUADA COM SUCESSO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Case ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginFitPadraoFiscnet
                    MsgBox("FUNÇÃO NÃO SUPORTADA PARA ESTE MODELO DE ECF!", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                Case ModeloImpressora.ElginX5
                    Variaveis.iRetorno = Elgin_ECF.Elgin_ProgramaTruncamento()

                    If Variaveis.iRetorno <> 1 Then
                        Call Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("mnu_Programar_ECF_ProgramaTruncamento - Elgin_ProgramaTruncamento")
                        MsgBox("OCORREU UM ERRO NA FUNÇÃO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If
                    MsgBox("PROGRAMAÇÃO EFETUADA COM SUCESSO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Case ModeloImpressora.Sweda
                    Variaveis.iRetorno = ECF_ECF.ECF_ProgramaTruncamento()

                    If Variaveis.iRetorno <> 1 Then
                        Call ECF_ECF.Sweda_Verifica_iRetorno_Impressora("mnu_Programar_ECF_ProgramaTruncamento - ECF_ProgramaTruncamento")
                        MsgBox("OCORREU UM ERRO NA FUNÇÃO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If
                    MsgBox("PROGRAMAÇÃO EFETUADA COM SUCESSO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Case ModeloImpressora.PririroUsb
                    ConfigurarFucaoTruncamentoPririroUsb()
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#Region "Formas de Pagamentos"

    Private Sub cmb_FormaPagamento_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_FormaPagamento.SelectedValueChanged

        Try

            ' Installments can be configured only for payment forms that support them, and only
            ' while Nr_Pagamento_Utilizados is 0. Once one payment has been recorded, the button
            ' stays disabled.
            If Get_Forma_Pagamento_Parcelas(cmb_FormaPagamento.Text) = True Then

                If Nr_Pagamento_Utilizados >= 1 Then

                    'Verifica se já foi feito algum pagamento

                    btn_Forma_Pagamento_Parcelas.Enabled = False

                Else

                    btn_Forma_Pagamento_Parcelas.Enabled = True

                End If

            Else

                btn_Forma_Pagamento_Parcelas.Enabled = False

            End If

            ' formaPagamento receives the combo text split on " - ". For example, "3 - CARTAO"
            ' gives {"3", "CARTAO"}, so code reading it depends on the code-dash-description
            ' format.
            formaPagamento = Split(cmb_FormaPagamento.Text, " - ")

            ' Interest is recalculated on every selection change, so the shown value always
            ' follows the chosen form.
            AtualizarValorJuroComposto()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Forma_Pagamento_Parcelas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Forma_Pagamento_Parcelas.Click

        Try

            ' frm_Nome is set before the installments form opens, so that form can tell how it was
            ' reached.
            Variaveis.frm_Nome = "CHAMOU_CADASTRO"

            Centra_Detalhamento_Sem_Maximizar(frm_Financeiro_Forma_Pagamento_Parcelas, 2)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Registers an item surcharge on the fiscal printer for item Cod_Item, saves the amount in
    ''' TBL_PDV_ITENS for the current st_PDV and refreshes the subtotal. VL_IPI arrives as decimal
    ''' text in the current culture, and each model branch converts it to the form its driver takes.
    ''' </summary>
    Private Sub Gerar_Acrescimo(ByVal Cod_Item As String,
                                ByVal VL_IPI As String)
        Try
            ' bc_icms keeps the untouched amount, because a branch below strips separators from
            ' VL_IPI; the later database update uses this copy. Example with a comma-decimal
            ' culture: "12,50" becomes 12.5 through CDbl, then "12,5" through CStr, then "12.5",
            ' and ROUND(12.5,2,1) stores 12.50, where the non-zero third argument truncates
            ' instead of rounding.
            Dim bc_icms As String = String.Empty
            bc_icms = VL_IPI
            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro
                    Call Variaveis.ImpressoraECF.Cupom.AcrescerItem(Cod_Item, Pririro.Fiscal.ECF.TipoAcrescimoDesconto.ValorMonetario, VL_IPI)
                Case ModeloImpressora.Daruma
                    Dim i_lTipoAcrescimo As String
                    i_lTipoAcrescimo = "A$"
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iCFLancarAcrescimoItem_ECF_Daruma(Cod_Item, i_lTipoAcrescimo, VL_IPI)

                    'Verifica se houve erro:
                    If Variaveis.iRetorno <> 1 Then
                        Call Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                    End If

                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                    ' The parameter list is cleared, filled by name and then run as one command. A
                    ' failed check exits before the amount is saved.
                    Call FiscNet_Limpa_Parametros()
                    Call DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "Cancelar", "False", 0)
                    Call DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "NumItem", Cod_Item, 0)
                    ' CDbl followed by CStr normalises the amount text in the current culture
                    ' before it is passed.
                    Call DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "ValorAcrescimo", CStr(CDbl(VL_IPI)), 9)
                    Call DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "ValorPercentual", CStr(0), 9)
                    Call DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "AcresceItemFiscal")

                    'Verifica se houve erro:
                    If FiscNet_Verifica_iRetorno_Impressora("Acrescimo IPI - DLLG2_ExecutaComando: AcresceItemFiscal", True) = False Then
                        Exit Sub
                    End If
                Case ModeloImpressora.Epson
                    ' This model takes the amount as digits only, so "1.234,56" becomes "123456".
                    VL_IPI = Replace(VL_IPI, ".", "")
                    VL_IPI = Replace(VL_IPI, ",", "")

                    Variaveis.iRetorno = Epson_ECF.EPSON_Fiscal_Desconto_Acrescimo_Item(VL_IPI, 2, False, False)

                    ' For this model success is 0, not the 1 the other branches expect.
                    If Variaveis.iRetorno <> 0 Then
                        Call Epson_Verifica_iRetorno_Impressora("Acrescimo IPI - EPSON_Fiscal_Desconto_Acrescimo_Item")
                    End If
                Case ModeloImpressora.ElginX5
                    Dim DECO As String = "A"
                    Dim DECP As String = "$"
                    Call Elgin_ECF.Elgin_AcrescimoDescontoItemMFD(Cod_Item, DECO, DECP, VL_IPI)

                    ' This branch, the FiscNet branch and the USB branch exit on failure before
                    ' the database update. The other branches only report the error and still save
                    ' the surcharge.
                    If Variaveis.iRetorno <> 1 Then
                        Call Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Acrescimo IPI - Elgin_AcrescimoDescontoItemMFD")
                        Exit Sub
                    End If

                Case ModeloImpressora.Sweda
                    Dim DECO As String = "A"
                    Dim DECP As String = "$"
                    Call ECF_ECF.ECF_AcrescimoDescontoItemMFD(Cod_Item, DECO, DECP, VL_IPI)

                    If Variaveis.iRetorno <> 1 Then
                        Call ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Acrescimo IPI - ECF_AcrescimoDescontoItemMFD")
                    End If

                Case ModeloImpressora.PririroUsb
                    Dim DECO As String = "A"
                    Dim DECP As String = "$"
                    Call Pririro_FI_AcrescimoDescontoItemMFD(Cod_Item, DECO, DECP, VL_IPI)

                    If Variaveis.iRetorno <> 1 Then
                        Call Pririro_Verifica_iRetorno_Impressora("Acrescimo IPI - Pririro_FI_AcrescimoDescontoItemMFD", True)
                        Exit Sub
                    End If
            End Select
            'Grava o Valor do Acrescimo:
            RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV_ITENS SET VL_ACRESCIMO_ITEM = ROUND(" & Replace(CStr(CDbl(bc_icms)), ",", ".") & ",2, 1) WHERE (CD_PDV = " & CLng(st_PDV.Text) & ") AND (CD_ITEM = " & CLng(Cod_Item) & ")")

            VL_IPI = Replace(bc_icms, ".", ",")
            VL_IPI = Format(CDbl(bc_icms), "#,##0.00")
            ' Runs after the surcharge is stored, so the displayed subtotal includes it.
            Atualiza_SubTotal()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub mnu_Fiscal_Registros_PAFECF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Fiscal_Registros_PAFECF.Click


        Try
            ' The PAF-ECF registers screen stays closed while a receipt is open.
            If Get_Cupom_Aberto(True) = True Then
                Exit Sub
            End If
            Centra_Pesquisa_Sem_Maximizar(frm_Registros_PAF_ECF)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

End Class

' Cancels the sale currently open at the point of sale, whether it is a receipt on an ECF printer
' or an NFC-e, SAT CF-e or MF-e document, and then reverses that sale's local records. Control
' runs from model guards and password authorization, through a retransmission step for the
' electronic documents, to reading the receipt counter (COO) from the ECF and issuing its cancel
' command. The TBL_PDV row of the sale supplies linked pre-sale, DAV and DAV-OS codes, which are
' marked cancelled before entries, finance, stock and credit limit are reversed. State is shared
' through the Variaveis module (printer model, driver return codes, printer code) and through the
' form's controls, above all st_PDV, which holds the sale code. Loading_Inicia and a disabled
' pnl_Dados_Produto bracket the printer work, and every early exit after that point re-enables the
' panel and ends the loading display itself.
Imports Pririro
Imports Pririro.Fiscal
Imports Caliburn.Micro.Platform
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Empresarial.Servico
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.UTILITARIOS
Imports Mivorio.Empresarial.NEGOCIOS
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Elgin
Imports Mivorio.Empresarial.Gertec
Imports nMivorio.Configuracoes
Imports NINJECTOR = nMivorio.Configuracoes.NInjector
Imports Mivorio.Empresarial.Design.ViewModels.Abstractions

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region "FUNÇÕES CALIBURN PREFERENCIAIS"

#Region "CANCELAR CUPOM GLOBAL"

    ''' <summary>
    ''' Função para efetuar o cancelamento do cupom atual nas impressoras ECF Fiscais.
    ''' </summary>
    ''' <param name="X_PreVenda">Caso True, a função será executada sem a autorização via senha.</param>
    ''' <param name="davMesclada">Caso True, a função será executada sem a autorização via senha.</param>
    Public Sub Cancelar_Cupom_Global(ByVal X_PreVenda As Boolean, Optional ByVal davMesclada As Boolean = False)
        ' The outer handler catches only PririroException. Any other exception propagates to the
        ' caller.
        Try
            ' A 300-character buffer passed as the message argument of the status check below.
            Dim Mensagem = Space(300)

            ' This guard runs before any UI change, so an exit here leaves the loading display and
            ' the panel untouched.
            If Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.PririroUsb Then

                If Not Pririro_ECF.Pririro_Verifica_iRetorno_Impressora(Mensagem, True) Then
                    Exit Sub
                End If

            End If

            If Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.Epson Then

                ' When gerouCarne is set for this model, the routine reports that there is no
                ' receipt and stops before asking for authorization.
                If Variaveis.gerouCarne = True Then
                    MsgBox("NENHUM CUPOM ENCONTRADO PARA CANCELAMENTO!", vbExclamation, My.Application.Info.Title)
                    Exit Sub
                End If

            End If

            ' Electronic models identify the sale by st_PDV alone; a blank or exactly "0" value
            ' after trimming means no open sale and exits silently. A value such as "00" passes
            ' this test.
            If Funcoes.Contains(Variaveis.Codigo_Modelo_Impressora, New Long() {ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe}) Then
                If Trim(st_PDV.Text) = "" Then Exit Sub
                If Trim(st_PDV.Text) = "0" Then Exit Sub
            End If

            ' The password prompt is skipped when either flag is set. frm_Chamou tells the
            ' authorization form who called it, and the flag is read right after the call, so the
            ' form must have set X_Autorizou_Credito by the time it returns.
            If Not X_PreVenda AndAlso davMesclada = False Then
                Variaveis.frm_Chamou = Me.Name & "_Cancelar_Cupom"
                Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                If Not Variaveis.X_Autorizou_Credito Then Exit Sub
            End If

            ' Set only when a transmission form was opened in this run; later it suppresses the
            ' "already cancelled" warning for a document just cancelled here.
            Dim cancelar As Boolean = False

            Select Case Variaveis.Codigo_Modelo_Impressora

                Case ModeloImpressora.Nfce
                    ' Repeats until a status check passes or the user declines. A passing check at
                    ' the top means nothing had to be retransmitted: cancelar stays False and a
                    ' numeric document number draws the "not transmitted" notice. On Yes the loop
                    ' restarts at that first check, so a success found there takes the first
                    ' branch and clears cancelar again.
                    Do
                        If Verificar_Status_NFCe_SAT_CFe(Me, st_PDV.Text, True) Then
                            cancelar = False

                            If IsNumeric(st_NrDocumeto.Text) Then MsgBox("NÚMERO DO DOCUMENTO NFC-e NÃO FOI TRANSMITIDO!" & vbNewLine & "AJUSTE/INUTILIZE O NÚMERO DO DOCUMENTO PARA GERAÇÃO DOS PRÓXIMOS DOCUMENTOS.", vbExclamation, My.Application.Info.Title)
                            Exit Do
                        End If
                        'TENTAR CANCELAÇÃO NOVAMENTE
                        Variaveis.frm_Nome = Me.Name & "_Cancelar"
                        Centra_Pesquisa_Sem_Maximizar(frm_NFCe_Transmitir)

                        cancelar = True

                        ' The second check follows the transmission form; passing it leaves the
                        ' loop with cancelar still True.
                        If Not Verificar_Status_NFCe_SAT_CFe(Me, st_PDV.Text, True) Then
                            'TENTAR NOVAMENTE A CANCELAÇÃO E CASO FALHE MOSTRAR A MENSAGEM.
                            If MsgBox("NFC-E NÃO FOI CANCELADA!" & vbNewLine & vbNewLine & "TENTAR CANCELAMENTO NOVAMENTE?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then
                                MsgBox("NFC-e NÃO CANCELADA!" & vbNewLine & "O DOCUMENTO ATUAL ESTÁ AUTORIZADO, PODENDO SER CANCELADO POSTERIORMENTE DE ACORDO COM O PRAZO DA LEGISLAÇÃO EM VIGOR.", vbExclamation, My.Application.Info.Title)
                                Exit Sub
                            End If
                        Else
                            Exit Do
                        End If
                    Loop While True

                ' Model 11 follows model 9 but retries only once. On Yes the transmission form
                ' opens again and the status is checked once more. If it still fails, the routine
                ' ends with the document still authorized, before the local reversal.
                Case ModeloImpressora.SatCfe
                    If Not Verificar_Status_NFCe_SAT_CFe(Me, st_PDV.Text, True) Then
                        'TENTAR CANCELAÇÃO NOVAMENTE
                        Variaveis.frm_Nome = Me.Name & "_Cancelar"
                        Centra_Pesquisa_Sem_Maximizar(frm_SATCFe_Transmitir)

                        cancelar = True

                        If Not Verificar_Status_NFCe_SAT_CFe(Me, st_PDV.Text, True) Then
                            'TENTAR NOVAMENTE A CANCELAÇÃO E CASO FALHE MOSTRAR A MENSAGEM.
                            If MsgBox("SAT CF-e NÃO FOI CANCELADA!" & vbNewLine & vbNewLine & "TENTAR CANCELAMENTO NOVAMENTE?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then
                                MsgBox("SAT CF-e NÃO CANCELADA!" & vbNewLine & "O DOCUMENTO ATUAL ESTÁ AUTORIZADO, PODENDO SER CANCELADO POSTERIORMENTE DE ACORDO COM O PRAZO DA LEGISLAÇÃO EM VIGOR.", vbExclamation, My.Application.Info.Title)
                                Exit Sub
                            Else
                                ' Second and last attempt for this model, made with the same
                                ' caller name so the transmission form acts as a cancellation.
                                Variaveis.frm_Nome = Me.Name & "_Cancelar"
                                Centra_Pesquisa_Sem_Maximizar(frm_SATCFe_Transmitir)
                                If Not Verificar_Status_NFCe_SAT_CFe(Me, st_PDV.Text, True) Then
                                    MsgBox("SAT CF-e NÃO CANCELADA!" & vbNewLine & "O DOCUMENTO ATUAL ESTÁ AUTORIZADO, PODENDO SER CANCELADO POSTERIORMENTE DE ACORDO COM O PRAZO DA LEGISLAÇÃO EM VIGOR.", vbExclamation, My.Application.Info.Title)
                                    Exit Sub
                                End If
                            End If
                        End If
                    Else
                        ' Status already passes on entry, so no transmission form opens and
                        ' cancelar stays False.
                        If IsNumeric(st_NrDocumeto.Text) Then MsgBox("NÚMERO DO DOCUMENTO SAT CF-e NÃO FOI TRANSMITIDO!" & vbNewLine & "AJUSTE/INUTILIZE O NÚMERO DO DOCUMENTO PARA GERAÇÃO DOS PRÓXIMOS DOCUMENTOS.", vbExclamation, My.Application.Info.Title)
                        cancelar = False
                    End If

            End Select

            ' From here on the loading display is active and product entry is disabled; each
            ' failure branch below undoes both before leaving.
            Loading_Inicia()

            pnl_Dados_Produto.Enabled = False

            ' iCOO receives the receipt counter as text; the other two are driver buffers.
            ' X_Erro_Cancela_Cupom gathers read failures so they all leave through the single exit
            ' further down.
            Dim iCOO As String = String.Empty
            Dim iCOOBemafi As String = String.Empty
            Dim mCOOSweda As String = String.Empty
            Dim X_Erro_Cancela_Cupom As Boolean = False

            ' Reads the current receipt number for each ECF model. Electronic models match no case
            ' and leave iCOO empty, since their row is found by st_PDV.
            Select Case Variaveis.Codigo_Modelo_Impressora

                Case ModeloImpressora.Pririro
                    ' The number comes straight from the printer object, with no return code to
                    ' check.
                    iCOO = Variaveis.ImpressoraECF.Cupom.Numero

                Case ModeloImpressora.Daruma

                    ' Both buffers are pre-filled to six characters for the driver. Information
                    ' index 27 fills iCOOBemafi and index 26 fills iCOO; a failure on the first
                    ' read sets the flag and still performs the second, while a failure on the
                    ' second exits at once.
                    iCOO = Space(6)
                    iCOOBemafi = Space(6)
                    Dim iRetornoComando As String = 27
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.rRetornarInformacao_ECF_Daruma(iRetornoComando, iCOOBemafi) '27
                    If Not Variaveis.iRetorno = 1 Then
                        pnl_Dados_Produto.Enabled = True

                        Loading_Fim()

                        Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                        X_Erro_Cancela_Cupom = True
                    End If

                    iRetornoComando = 26
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.rRetornarInformacao_ECF_Daruma(iRetornoComando, iCOO) '26
                    If Not Variaveis.iRetorno = 1 Then
                        pnl_Dados_Produto.Enabled = True

                        Loading_Fim()

                        Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                        X_Erro_Cancela_Cupom = True
                        Exit Sub
                    End If

                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                    iCOO = Space(6)
                    ' The helper reports failure by returning False; iCOO is pre-sized to six
                    ' characters before the call.
                    If Not Urano_ECF.FiscNet_Obtem_Retornos(iCOO, "Cancelar Cupom", "LeInteiro", "NomeInteiro", "COO", 7, True) Then
                        pnl_Dados_Produto.Enabled = True
                        Loading_Fim()

                        X_Erro_Cancela_Cupom = True
                    End If

                Case ModeloImpressora.Epson
                    ' The counters arrive in one 84-character buffer and the first six characters
                    ' are taken as the COO before the return code is tested. This driver reports
                    ' success as 0, unlike the branches that expect 1.
                    iCOO = Space(6)
                    mCOOSweda = Space(84)
                    Variaveis.iRetorno = EPSON_Obter_Contadores(mCOOSweda)
                    iCOO = Mid(mCOOSweda, 1, 6)
                    If Not Variaveis.iRetorno = 0 Then
                        pnl_Dados_Produto.Enabled = True
                        Loading_Fim()

                        Epson_ECF.Epson_Verifica_iRetorno_Impressora("Cancelar_Cupom_Epson - EPSON_Obter_Contadores")
                        X_Erro_Cancela_Cupom = True
                    End If

                Case ModeloImpressora.ElginX5
                    iCOO = Space(6)
                    ' Success is a return of 1; any other value goes to the driver's own error
                    ' display.
                    Variaveis.iRetorno = Elgin_NumeroCupom(iCOO)
                    If Not Variaveis.iRetorno = 1 Then
                        Loading_Fim()
                        pnl_Dados_Produto.Enabled = True
                        Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Montar Itens Perdidos - Elgin_NumeroCupom")
                        X_Erro_Cancela_Cupom = True
                    End If
                Case ModeloImpressora.Sweda
                    iCOO = Space(6)
                    Variaveis.iRetorno = ECF_ECF.ECF_NumeroCupom(iCOO)
                    If Not Variaveis.iRetorno = 1 Then
                        Loading_Fim()
                        pnl_Dados_Produto.Enabled = True

                        ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Montar Itens Perdidos - ECF_NumeroCupom")
                        X_Erro_Cancela_Cupom = True
                    End If

                Case ModeloImpressora.PririroUsb
                    iCOO = Space(7)
                    Variaveis.iRetorno = Pririro_FI_NumeroCupom(iCOO)
                    ' The printer returns 7 characters, converted once the read succeeds. For
                    ' example, "0000456" becomes "456".
                    If Variaveis.iRetorno = 1 Then iCOO = CInt(iCOO)
                    If Not Variaveis.iRetorno = 1 Then
                        Loading_Fim()
                        pnl_Dados_Produto.Enabled = True
                        Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Montar Itens Perdidos - Pririro_FI_NumeroCupom", True)
                        X_Erro_Cancela_Cupom = True
                    Else
                        ' After a good number read, this branch also checks that the printer is
                        ' on, and either failure sets the same flag.
                        Variaveis.iRetorno = Pririro_FI_VerificaImpressoraLigada()
                        If Not Variaveis.iRetorno = 1 Then
                            Loading_Fim()
                            pnl_Dados_Produto.Enabled = True
                            Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Montar Itens Perdidos - Pririro_FI_VerificaImpressoraLigada", True)
                            X_Erro_Cancela_Cupom = True
                        End If
                    End If
            End Select
            ' Common exit for every failed counter read; no database work has happened yet.
            If X_Erro_Cancela_Cupom Then
                iCOO = Nothing
                iCOOBemafi = Nothing
                mCOOSweda = Nothing

                Exit Sub
            End If

            st_Status.Text = "Aguarde... Cancelando Cupom."
            lbl_Produto.Text = "Aguarde... Cancelando Cupom."

            Dim X_Cod_Pre_Venda As String = String.Empty
            Dim X_Cod_Dav As String = String.Empty
            Dim X_Cod_Dav_OS As String = String.Empty
            Dim SQL_Columns As String = ""
            Dim X_Falha_Cancela_Cupom As Boolean

            ' ECF numbers are converted to integer form, so a padded "000456" becomes "456" in the
            ' SQL filters and in the cancel call below. Electronic models keep the empty string.
            ' Text that CInt cannot convert raises InvalidCastException, which the outer handler
            ' does not catch.
            iCOO = If(Funcoes.Contains(Variaveis.Codigo_Modelo_Impressora, New Long() {ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb}),
                     CInt(iCOO),
                     iCOO)

            ' Average-cost entries are removed by the st_PDV value as it stands now, before the
            ' sale row is looked up again.
            CustoMedioVenda.ExcluirCustoMedio(st_PDV.Text, "frm_Principal")

            ' Electronic models match on CD_PDV and ECF models on the normalized receipt number;
            ' both are limited to this printer. Cd_Impressora is appended after String.Format, so
            ' iCOO "456" and printer 3 give "WHERE NR_CUPOM_FISCAL = 456  AND CD_IMPRESSORA = 3".
            Dim dtResult As Object = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(String.Format("SELECT" &
                                     " CD_PRE_VENDA," &
                                     " CD_DAV," &
                                     " CD_DAV_OS," &
                                     " CD_IMPRESSORA," &
                                     " NR_CUPOM_FISCAL" &
                                     " FROM DBO.TBL_PDV WITH (NOLOCK) WHERE {0} " &
                                     " AND CD_IMPRESSORA = ", If(Funcoes.Contains(Variaveis.Codigo_Modelo_Impressora, New Long() {ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe}), "CD_PDV = " & st_PDV.Text, "NR_CUPOM_FISCAL = " & iCOO)) &
                                 Variaveis.Cd_Impressora)

            ' No row leaves all three codes empty, so the IsNumeric tests below skip every
            ' linked-document update.
            If dtResult IsNot Nothing Then
                If dtResult.CD_PRE_VENDA IsNot Nothing Then X_Cod_Pre_Venda = dtResult.CD_PRE_VENDA

                If dtResult.CD_DAV IsNot Nothing Then X_Cod_Dav = dtResult.CD_DAV

                If dtResult.CD_DAV_OS IsNot Nothing Then X_Cod_Dav_OS = dtResult.CD_DAV_OS
            End If

            X_Falha_Cancela_Cupom = False

            ' Issues the cancel command on the ECF. Electronic models have no case here, because
            ' their cancellation happened through the transmission forms, or happens later through
            ' the MF-e XML.
            Select Case Variaveis.Codigo_Modelo_Impressora

                Case ModeloImpressora.Pririro
                    Try
                        ' Any exception from the printer object is caught here and shown in upper
                        ' case, so it never reaches the outer handler.
                        Variaveis.ImpressoraECF.Cupom.Cancelar()
                    Catch ex As Exception
                        Loading_Fim()
                        pnl_Dados_Produto.Enabled = True

                        MsgBox(ex.Message.ToUpper, vbExclamation, My.Application.Info.Title)
                        X_Falha_Cancela_Cupom = True
                    End Try

                Case ModeloImpressora.Daruma
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iCFCancelar_ECF_Daruma()
                    If Not Variaveis.iRetorno = 1 Then
                        Loading_Fim()
                        pnl_Dados_Produto.Enabled = True

                        Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                        X_Falha_Cancela_Cupom = True
                    End If

                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                    ' The parameter reset helper runs before the command, and the outcome is read
                    ' through the verification helper rather than a return code.
                    FiscNet_Limpa_Parametros()
                    Call DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "CancelaCupom")
                    If Not FiscNet_Verifica_iRetorno_Impressora("CancelaCupom - DLLG2_ExecutaComando: CancelaCupom", True) Then
                        Loading_Fim()
                        pnl_Dados_Produto.Enabled = True
                        X_Falha_Cancela_Cupom = True
                    End If

                Case ModeloImpressora.Epson
                    ' Success is again 0 for this driver.
                    Variaveis.iRetorno = EPSON_Fiscal_Cancelar_Cupom()
                    If Not Variaveis.iRetorno = 0 Then
                        Loading_Fim()
                        pnl_Dados_Produto.Enabled = True
                        Epson_ECF.Epson_Verifica_iRetorno_Impressora("Cancelar Cupom - EPSON_Fiscal_Cancelar_Cupom")
                        X_Falha_Cancela_Cupom = True
                    End If

                Case ModeloImpressora.ElginX5
                    Variaveis.iRetorno = Elgin_CancelaCupom()
                    If Not Variaveis.iRetorno = 1 Then
                        Loading_Fim()
                        pnl_Dados_Produto.Enabled = True
                        Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Cancelar Cupom - Elgin_CancelaCupom")
                        X_Falha_Cancela_Cupom = True
                    End If
                Case ModeloImpressora.Sweda
                    Variaveis.iRetorno = ECF_ECF.ECF_CancelaCupom()
                    If Not Variaveis.iRetorno = 1 Then
                        Loading_Fim()
                        pnl_Dados_Produto.Enabled = True
                        ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Cancelar Cupom - ECF_CancelaCupom")
                        X_Falha_Cancela_Cupom = True
                    End If

                Case ModeloImpressora.PririroUsb
                    ' Status byte 1 selects the cancel call. When iSt1 = 2 the routine uses
                    ' Pririro_FI_CancelaCupom. Otherwise it uses Pririro_FI_CancelaCupomCV0909
                    ' with the normalized receipt number.
                    Pririro_FI_RetornoImpressoraMFD(Variaveis.iAck, Variaveis.iSt1, Variaveis.iSt2, Variaveis.iSt3)
                    If Variaveis.iSt1 = 2 Then
                        Variaveis.iRetorno = Pririro_FI_CancelaCupom()
                    Else
                        Variaveis.iRetorno = Pririro_FI_CancelaCupomCV0909(iCOO)
                    End If
                    If Not Variaveis.iRetorno = 1 Then
                        Loading_Fim()
                        pnl_Dados_Produto.Enabled = True
                        Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Cancelar Cupom - Pririro_FI_CancelaCupom", True)
                        X_Falha_Cancela_Cupom = True
                    End If
            End Select
            ' A failed cancel ends the routine before any linked document, entry or stock record
            ' is touched.
            If X_Falha_Cancela_Cupom Then
                iCOO = Nothing
                iCOOBemafi = Nothing
                mCOOSweda = Nothing
                X_Cod_Pre_Venda = Nothing
                X_Cod_Dav = Nothing
                X_Cod_Dav_OS = Nothing
                SQL_Columns = Nothing

                Exit Sub
            End If

            ' Errors in TEF handling or the status updates are reported through Trata_Erros, and
            ' execution goes on to the local reversal regardless.
            Try
                'SE EXISTIR TRANSAÇÃO 'TEF PENDENTE DE 'CANCELAMENTO, CANCELAR.
                If Variaveis.X_TEF_Dedicado = "True" Then
                    'TEF DEDICADO
                    Variaveis.TefDedicado?.Confirma_Cancela_Transacao_TEF(0)
                Else
                    ' If any object in the chain is Nothing, the comparison yields Nothing, which
                    ' If treats as False, so no pending-transaction check runs.
                    If Variaveis.ImpressoraECF?.TEF?.Transacoes?.Count > 0 Then
                        lbl_Produto.Text = "Aguarde... Verificando Transações TEF."

                        Cancelar_TransacaoTEF_Pendente()
                    End If
                End If

                'MARCAR COMO CANCELADO O STATUS EM TBL_PDV_PRE_VENDA SE 'NECESSÁRIO'
                If IsNumeric(X_Cod_Pre_Venda) Then

                    st_Status.Text = "Aguarde... Cancelando Pré-Venda."

                    lbl_Produto.Text = "Aguarde... Cancelando Pré-Venda."

                    ' The pre-sale gets status 4 and standalone status -1; GravarMD5 then runs for
                    ' the header table and the items table with the same filter.
                    RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV_PRE_VENDA SET CD_STATUS = 4, CD_STATUS_PDV_STANDALONE = -1 WHERE CD_PRE_VENDA = " & X_Cod_Pre_Venda)

                    Procedures.GravarMD5(String.Format("CD_PRE_VENDA = {0}", X_Cod_Pre_Venda), "TBL_PDV_PRE_VENDA", "")
                    Procedures.GravarMD5(String.Format("CD_PRE_VENDA = {0}", X_Cod_Pre_Venda), "TBL_PDV_PRE_VENDA_ITENS", "")

                    Dim X_Cd_Pedido As String = String.Empty

                    ' The linked order is updated only when CD_PEDIDO is numeric and
                    ' TBL_STATUS_GLOBAL has a row with X_PERDIDO = 1; that row's CD_STATUS is
                    ' copied onto the order. Without such a row the order is left as it is.
                    X_Cd_Pedido = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_PEDIDO", "TBL_PDV_PRE_VENDA", "CD_PRE_VENDA = " & X_Cod_Pre_Venda, "", "", False)

                    If Not Trim(X_Cd_Pedido) = "" Then
                        If IsNumeric(X_Cd_Pedido) Then

                            Dim X_Status As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_STATUS", "TBL_STATUS_GLOBAL", "X_PERDIDO = 1", "", "", False)

                            If IsNumeric(X_Status) Then
                                st_Status.Text = "Aguarde... Atualizando Status do Pedido (Pré-Venda)."

                                RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PEDIDOS SET CD_STATUS = " & X_Status & " WHERE CD_PEDIDO = " & X_Cd_Pedido)

                            End If
                        End If
                    End If

                    X_Cd_Pedido = Nothing
                End If

                'MARCAR COMO CANCELADO O STATUS EM TBL_ORCAMENTOS SE 'NECESSÁRIO'
                If IsNumeric(X_Cod_Dav) Then
                    st_Status.Text = "Aguarde... Cancelando DAV."

                    lbl_Produto.Text = "Aguarde... Cancelando DAV."

                    ' Same status values as the pre-sale; only the header table gets GravarMD5.
                    RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS = 4, CD_STATUS_PDV_STANDALONE = -1 WHERE CD_ORCAMENTO = " & X_Cod_Dav)
                    Procedures.GravarMD5(String.Format("CD_ORCAMENTO = {0}", X_Cod_Dav), "TBL_ORCAMENTOS", "")

                End If

                'MARCAR COMO CANCELADO O STATUS EM TBL_ORDEM_SERVICO SE 'NECESSÁRIO'
                If IsNumeric(X_Cod_Dav_OS) Then
                    st_Status.Text = "Aguarde... Cancelando DAV-OS."

                    lbl_Produto.Text = "Aguarde... Cancelando DAV-OS."

                    ' Same pattern for the service order, keyed by CD_ORDEM.
                    RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_STATUS = 4, CD_STATUS_PDV_STANDALONE = -1 WHERE CD_ORDEM = " & X_Cod_Dav_OS)
                    Procedures.GravarMD5(String.Format("CD_ORDEM = {0}", X_Cod_Dav_OS), "TBL_ORDEM_SERVICO", "")

                End If

            Catch Ex As Exception
                Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
            End Try

            st_Status.Text = "Aguarde... Recuperando Último Lançamento."
            lbl_Produto.Text = "Aguarde... Recuperando Último Lançamento."

            ' A client-side cursor on the shared connection lets RecordCount report the real row
            ' count below.
            Dim RsMovimento As New ADODB.Recordset

            With RsMovimento
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Select Case Variaveis.Codigo_Modelo_Impressora

                Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                    ' The key choice mirrors the earlier lookup: sale code for electronic models,
                    ' normalized receipt number for ECF models.
                    SQL_Columns = "SELECT CD_PDV, CD_STATUS, NR_CUPOM_FISCAL FROM DBO.TBL_PDV WITH (NOLOCK)" &
                                     " WHERE CD_PDV = " & st_PDV.Text &
                                     " AND CD_IMPRESSORA = " & Variaveis.Cd_Impressora

                Case Else
                    SQL_Columns = "SELECT CD_PDV, CD_STATUS, NR_CUPOM_FISCAL FROM DBO.TBL_PDV WITH (NOLOCK)" &
                                     " WHERE NR_CUPOM_FISCAL = " & iCOO &
                                     " AND CD_IMPRESSORA = " & Variaveis.Cd_Impressora

            End Select

            RsMovimento.Open(SQL_Columns, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly, -1)
            SQL_Columns = String.Empty

            ' A found row refreshes the last-receipt label. For ECF models it also replaces st_PDV
            ' with that row's CD_PDV, so the reversal below targets that sale.
            If RsMovimento.RecordCount > 0 Then
                Select Case Variaveis.Codigo_Modelo_Impressora

                    Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                        Variaveis.X_Cupom_Aberto_NFCE_SAT = False

                    Case Else
                        st_PDV.Text = RsMovimento.Fields("CD_PDV").Value

                End Select

                st_Ultimo_Cupom.Text = "Últ. Cupom: " & RsMovimento.Fields("NR_CUPOM_FISCAL").Value

                ' A stored status of 4 with no transmission in this run and no Z reduction draws
                ' the warning, yet the routine still goes on to reverse the sale.
                If Not X_Reducao_Z AndAlso Not cancelar AndAlso RsMovimento.Fields("CD_STATUS").Value = 4 Then
                    MsgBox("ÚLTIMO CUPOM FISCAL JÁ CANCELADO!", vbExclamation, My.Application.Info.Title)
                End If
            Else
                ' No matching row: ECF models set st_PDV to "0", which skips the reversal block
                ' below.
                Select Case Variaveis.Codigo_Modelo_Impressora

                    Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                        Variaveis.X_Cupom_Aberto_NFCE_SAT = False

                    Case Else
                        st_PDV.Text = "0"

                End Select

                st_Ultimo_Cupom.Text = "Últ. Cupom: 0"

                If Not X_Reducao_Z Then
                    MsgBox("NENHUM CUPOM ENCONTRADO PARA CANCELAMENTO!", vbExclamation, My.Application.Info.Title)
                End If
            End If
            RsMovimento.Close()
            RsMovimento = Nothing

            Select Case Variaveis.Codigo_Modelo_Impressora

                Case ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb
                    ' The cupom XML is generated only for ECF models and only when
                    ' X_Gerar_XML_Cupom is set.
                    If Variaveis.X_Gerar_XML_Cupom Then Gera_XML_Cupom_StandAlone(True)

            End Select

            ' Coercing non-numeric text to "0" keeps CDbl from throwing and skips the reversal.
            If Not IsNumeric(st_PDV.Text) Then st_PDV.Text = "0"

            If CDbl(st_PDV.Text) > 0 Then
                ' The count of other documents for this sale sets the flag passed to
                ' Cancelar_Lancamento_Cupom_PDV: True when there are none, False otherwise. The
                ' count is read for every model but is unused for MF-e.
                Dim x_Count As Integer = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)(String.Format("SELECT COUNT(*) FROM TBL_PDV_DEMAIS_DOCUMENTOS WHERE CD_PDV = {0}", st_PDV.Text))

                ' MF-e generates its cancellation XML with "C" in place of the entry reversal;
                ' finance, stock and credit-limit steps still follow for every model.
                If Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe Then
                    Call gerarXmlCancelamentoMFe(CInt(st_PDV.Text), "C")

                ElseIf x_Count = 0 Then
                    Call Cancelar_Lancamento_Cupom_PDV(st_PDV.Text, Me, True)
                Else
                    Call Cancelar_Lancamento_Cupom_PDV(st_PDV.Text, Me, False)
                End If

                Call Cancelar_Financeiro_Cupom(st_PDV.Text, Me)

                Call Cancelar_Estoque(st_PDV.Text, Me)

                st_Status.Text = "Aguarde... Excluindo Lançamento Limite Crédito."

                RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM DBO.TBL_ENTIDADES_LIMITE_CREDITO WHERE CD_PDV = " & st_PDV.Text)

                ' The filter is empty and the query selects the stock rows of this sale's
                ' materials in the current branch and company.
                GravarMD5("", "TBL_MATERIAIS_ESTOQUE", String.Format("SELECT * FROM TBL_MATERIAIS_ESTOQUE E INNER JOIN TBL_PDV_ITENS I ON E.CD_MATERIAL = I.CD_MATERIAL WHERE I.CD_PDV = {0} AND E.CD_FILIAL = {1} AND E.CD_EMPRESA = {2}", st_PDV.Text, Variaveis.Codigo_Filial, Variaveis.Codigo_Empresa))
            End If

            ' Form-level sale codes, the advance-payment flag, the payment combo and the
            ' standalone TEF payment code are reset so the next sale starts clean.
            Cd_Pre_Venda = 0
            Cd_DAV = 0
            Cd_DAV_OS = 0

            _pagoComAdiantamento = False

            ZerarCmbFormaPagamento()

            Variaveis.Cod_Pagamento_TEF_Avulso = ""

            Select Case Variaveis.Codigo_Modelo_Impressora

                ' Only electronic models clear the sale code and document number; ECF models keep
                ' st_PDV as set above.
                Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                    st_PDV.Text = "0"
                    st_NrDocumeto.Text = ""

            End Select

            ' These run after the codes and payment state are cleared, then the panel is
            ' re-enabled.
            Montar_Caixa_Aberto_Global(True)

            Controla_Fechamento(False)

            pnl_Dados_Produto.Enabled = True

            st_Status.Text = "Pronto."

            lbl_Produto.Text = "Pronto."

            ' A new import holder replaces the previous one, so data from the cancelled sale is
            ' not carried into the next sale.
            Dados_Lancamento_Importar = New Dados_Importar_Cupom

            Call Loading_Fim()

            ' GravarMD5CupomFiscal runs after the loading display has ended.
            Call GravarMD5CupomFiscal()

            'GRAVAR NOVA ALIQUOTA DO ICMS CUPOM PARA IMPRESSORAS ECF SEM CONTROLE HW
            If Funcoes.Contains(Variaveis.Codigo_Modelo_Impressora, New Long() {ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb}) Then

                ' The ECF configuration refresh applies only to the ECF models.
                Atualiza_Configuracao_ECF()

            End If

            lbl_Produto.Text = "PDV LIVRE"

            X_Cod_Pre_Venda = Nothing
            X_Cod_Dav = Nothing
            X_Cod_Dav_OS = Nothing

            iCOO = Nothing
            iCOOBemafi = Nothing
            mCOOSweda = Nothing

            SQL_Columns = Nothing

        Catch ex As Pririro.PririroException
            ' Only PririroException reaches here; it re-enables product entry and passes the
            ' message and the method name to Trata_Erros.
            pnl_Dados_Produto.Enabled = True

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

#End Region


End Class

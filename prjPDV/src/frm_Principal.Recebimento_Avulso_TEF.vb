' Runs a standalone card payment for a receivable title or, when X_Adiantamento is true, for an
' advance, and prints a non-fiscal receipt for it. The method clears the shared payment fields and
' stops if the configured printer model reports an open fiscal receipt or TEF is not licensed. The
' payment or advance dialog then fills those fields. The method prints the receipt on the device,
' or builds its text for the Nfce and SatCfe models, records it with Grava_Demais_Documentos, and
' sends the card request through TEF_Dedicado or the folder-based TEF object. Approval leads to
' financial entries and a closing form; refusal clears the fields and offers to cancel the
' receipt.
Imports Mivorio.Empresarial.DBO

Partial Public Class frm_Principal
    Inherits Form
    '
    Private Sub Recebimento_Avulso_TEF(Optional ByVal X_Adiantamento As Boolean = False)
        '
        Dim i_Qtd_Digitos As Integer
        ' Declared as Nothing before the Try so the Finally block can tell whether the dialog was
        ' ever created. If its constructor throws, Dispose is skipped.
        Dim Adiantamento_TEF As frm_Adiantamento_TEF = Nothing
        '
        Try
            ' Created on every call, but shown and used only when X_Adiantamento is true.
            Adiantamento_TEF = New frm_Adiantamento_TEF
            '
            X_Adiantamento_TEF = X_Adiantamento
            '
            Lista_Pagamento_TEF_Avulso = New List(Of Titulos_Baixa_TEF_Avulso)
            ' These shared fields are cleared before the payment dialog fills them. The empty
            ' checks below rely on that to detect a dialog that set nothing.
            Vl_Pagamento_TEF_Avulso = "0"
            ' Ds_Forma_Pagamento_Avulso is later split on " - " and its first part is used as the
            ' payment method code, so whatever fills it must store it in the "code - description"
            ' shape.
            Ds_Forma_Pagamento_Avulso = String.Empty
            ' After an approved dedicated transaction, a non-empty Cod_Pagamento_TEF_Avulso
            ' triggers Gera_Pagamento_Avulso_TEF and opens the closing form. Left empty, only an
            ' advance opens that form.
            Cod_Pagamento_TEF_Avulso = String.Empty
            ' The NFCe title code is cleared too. The model 11 receipt and the PDV lookups read it
            ' later.
            Cod_Pagamento_TEF_Avulso_NFCe = String.Empty
            ' For every model except Nfce, an empty index ends the method once the dialog closes.
            ' The index text goes to the device calls: whole for most models, as its CDbl value
            ' for the Epson case, and cut to two characters for PririroUsb.
            Ds_Indice_Totalizador_Nao_Fiscal = String.Empty
            '
            If mnu_Outras_Funcoes_AdministracaoTEF.Enabled = True Then
                ' Everything below runs only while the TEF administration menu is enabled.
                ' Otherwise the method just resets the shared state.
                Dim vr_Valor As Decimal
                ' Filled by Split below. Index 0 is the method code and index 1 the text that may
                ' be replaced by the description stored for the device.
                Dim vr_Pagamento() As String
                '
                Select Case Codigo_Modelo_Impressora
                    ' Each model reports an open fiscal receipt differently. Any open receipt
                    ' stops the method before anything is printed. Models 9 and 11 have no case
                    ' here and skip this check.
                    Case Is = ModeloImpressora.Pririro
                        'PRIRIRO
                        If ImpressoraECF.VerificarEstado().CupomFiscalAberto = True Then
                            '
                            Loading_Fim()
                            '
                            MsgBox("CUPOM FISCAL ABERTO! FUNÇÃO ADMINISTRATIVA TEF NÃO PODE PROSSEGUIR", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                            ' MsgBox is modal, so the cursor goes back to default only after the
                            ' operator dismisses the warning. Each model case below keeps the same
                            ' order: Loading_Fim, message, cursor, exit.
                            Me.Cursor = Cursors.Default
                            '
                            Exit Sub
                            '
                        End If
                        '
                    Case Is = ModeloImpressora.Daruma
                        'DARUMA
                        Dim vr_Resultado As String = String.Empty
                        '
                        vr_Resultado = Space(2)
                        '
                        iRetorno = Daruma_ECF_FrameWork.rCFVerificarStatus_ECF_Daruma(vr_Resultado, i_Qtd_Digitos)
                        '
                        If iRetorno <> 1 Then
                            '
                            DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            '
                        End If
                        '
                        vr_Resultado = Val(vr_Resultado)
                        '
                        If vr_Resultado <> "0" Then
                            '
                            Loading_Fim()
                            '
                            MsgBox("CUPOM FISCAL ABERTO! FUNÇÃO ADMINISTRATIVA TEF NÃO PODE PROSSEGUIR.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                            ' Val turns the two-character status into a number and the assignment
                            ' stores it back as text. So "00" becomes "0" and passes, while "01"
                            ' becomes "1" and stops here. A failed status read only shows the
                            ' return message; the comparison still runs on whatever the buffer
                            ' holds.
                            Me.Cursor = Cursors.Default
                            '
                            vr_Resultado = Nothing
                            '
                            Exit Sub
                            '
                        End If
                        '
                        vr_Resultado = Nothing
                        '
                    Case Is = ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                        ' A failed status read ends the method with no message of its own here.
                        Dim vr_Resposta As String = String.Empty
                        '
                        If FiscNet_Obtem_Retornos(vr_Resposta, "TEF", "LeIndicador", "NomeIndicador", "DocumentoAberto", 7, True) = False Then
                            '
                            Me.Cursor = Cursors.Default
                            '
                            Loading_Fim()
                            '
                            Exit Sub
                            '
                        End If
                        '
                        If vr_Resposta = "1" Then
                            '
                            Loading_Fim()
                            '
                            MsgBox("CUPOM FISCAL ABERTO!  FUNÇÃO ADMINISTRATIVA TEF NÃO PODE PROSSEGUIR.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                            ' Only the exact reply "1" counts as an open document. Any other text,
                            ' including an empty reply, lets the method go on to the license
                            ' check.
                            Me.Cursor = Cursors.Default
                            '
                            vr_Resposta = Nothing
                            '
                            Exit Sub
                            '
                        End If
                        '
                    Case Is = ModeloImpressora.Epson
                        'EPSON
                        Dim lRetorno As String = String.Empty
                        '
                        lRetorno = Space(56)
                        '
                        iRetorno = EPSON_Obter_Estado_Cupom(lRetorno)
                        '
                        If iRetorno <> 0 Then
                            '
                            Epson_Verifica_iRetorno_Impressora("TEF - EPSON_Obter_Estado_Cupom")
                            '
                        End If
                        '
                        If Mid$(lRetorno, 1, 2) = "01" Then
                            ' 
                            Loading_Fim()
                            '
                            MsgBox("CUPOM FISCAL ABERTO! FUNÇÃO ADMINISTRATIVA TEF NÃO PODE PROSSEGUIR.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                            ' Only the first two characters of the 56-character buffer are
                            ' compared. A nonzero return shows the device message through
                            ' Epson_Verifica_iRetorno_Impressora, but the method still goes on to
                            ' this comparison.
                            Me.Cursor = Cursors.Default
                            '
                            lRetorno = Nothing
                            '
                            Exit Sub
                            ' 
                        End If
                        '
                        lRetorno = Nothing
                        '
                    Case Is = ModeloImpressora.ElginX5
                        'Sweda 720 WLS ou EMBRATECH G5P COM WINDOWS
                        iRetorno = Elgin_ECF.Elgin_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                        '
                        If iRetorno <> 1 Then
                            '
                            Elgin_Verifica_iRetorno_Impressora("TEF - Elgin_VerificaEstadoImpressoraMFD")
                            '
                        End If
                        '
                        If iSt1 = 2 Then
                            '
                            Loading_Fim()
                            '
                            MsgBox("CUPOM FISCAL ABERTO! FUNÇÃO ADMINISTRATIVA TEF NÃO PODE PROSSEGUIR.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                            ' iSt1 is a class-level field rather than a local, and only the value
                            ' 2 counts as open. A return other than 1 is reported through
                            ' Elgin_Verifica_iRetorno_Impressora, yet the comparison still runs
                            ' afterwards.
                            Me.Cursor = Cursors.Default
                            '
                            Exit Sub
                            '
                        End If
                        '
                    Case Is = ModeloImpressora.Sweda
                        'Sweda 3
                        iRetorno = ECF_ECF.ECF_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                        '
                        If iRetorno <> 1 Then
                            '
                            Sweda_Verifica_iRetorno_Impressora("TEF - ECF_VerificaEstadoImpressoraMFD")
                            '
                        End If
                        '
                        If iSt1 = 2 Then
                            '
                            Loading_Fim()
                            '
                            MsgBox("CUPOM FISCAL ABERTO! FUNÇÃO ADMINISTRATIVA TEF NÃO PODE PROSSEGUIR.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                            ' Same rule as the ElginX5 case, but through the ECF_ECF status call
                            ' and the Sweda helper. Both cases read the same iAck and iSt fields.
                            Me.Cursor = Cursors.Default
                            '
                            Exit Sub
                            '
                        End If
                        '
                    Case Is = ModeloImpressora.PririroUsb
                        'PRIRIRO
                        Dim vr_Sts_Fiscal As Integer
                        '
                        iRetorno = Pririro_FI_FlagsFiscais(vr_Sts_Fiscal)
                        '
                        If iRetorno <> 1 Then
                            '
                            Pririro_Verifica_iRetorno_Impressora("TEF - Pririro_FI_FlagsFiscais", False)
                            '
                        End If
                        '
                        If vr_Sts_Fiscal = 1 Or vr_Sts_Fiscal = 33 Or vr_Sts_Fiscal = 35 Or vr_Sts_Fiscal = 37 Then
                            ' Cupom aberto
                            '
                            Loading_Fim()
                            '
                            MsgBox("CUPOM FISCAL ABERTO! FUNÇÃO ADMINISTRATIVA TEF NÃO PODE PROSSEGUIR.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                            ' Exactly four flag values count as open. vr_Sts_Fiscal starts at 0,
                            ' so if the read leaves it untouched, the method goes on as if no
                            ' receipt were open.
                            Me.Cursor = Cursors.Default
                            '
                            Exit Sub
                            '
                        End If
                        '
                End Select
                '
                If X_TEF <> "True" And X_TEF_Dedicado <> "True" Then
                    '
                    Loading_Fim()
                    '
                    MsgBox("MÓDULO TEF NÃO LIBERADO NA LICENÇA DO SISTEMA." & vbNewLine & "CONTATE O ADMINISTRADOR DO SISTEMA.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    ' The license check runs after the printer check. Either value being "True"
                    ' enables TEF.
                    Me.Cursor = Cursors.Default
                    '
                    Exit Sub
                    '
                End If
                '
                If Not X_Adiantamento Then _
                Centra_Pesquisa_Sem_Maximizar(frm_Pagamento_Avuslo_TEF)

                ' Closing the advance dialog without confirming ends the method before any receipt
                ' is printed.
                If X_Adiantamento Then
                    ' ShowDialog blocks until the advance dialog closes. The payment form is not
                    ' shown on this path, so the checks below work on whatever the advance dialog
                    ' left in the shared fields.
                    Adiantamento_TEF.ShowDialog()
                    If Not Adiantamento_TEF.ConfirmacaoOperacao Then
                        Loading_Fim()
                        ' Exit Sub inside the Try still runs the Finally block, so the advance
                        ' dialog is disposed on this exit as well.
                        Exit Sub
                    End If
                End If
                '
                If Codigo_Modelo_Impressora <> ModeloImpressora.Nfce Then
                    ' Only model 9 goes on without a non-fiscal totalizer index.
                    If Ds_Indice_Totalizador_Nao_Fiscal = "" Then
                        ' No message is shown here. Loading_Fim is the only feedback, and the
                        ' cursor is not reset.
                        Loading_Fim()
                        Exit Sub
                    End If
                End If
                ' An empty payment method or network ends the method silently, before anything is
                ' printed.
                If Ds_Forma_Pagamento_Avulso = "" Then
                    Loading_Fim()
                    Exit Sub
                End If
                ' This method neither sets nor clears Rede_TEF. It is checked for both TEF paths,
                ' though only the folder-based path further down reads it to choose its folders.
                If Rede_TEF = "" Then
                    Loading_Fim()
                    '
                    Exit Sub
                    '
                End If
                '
                If Not IsNumeric(Vl_Pagamento_TEF_Avulso) Then _
                Vl_Pagamento_TEF_Avulso = "0"
                '
                If CDbl(Vl_Pagamento_TEF_Avulso) <= 0 Then
                    ' A non-numeric amount was already forced to "0". Zero or a negative amount
                    ' clears the title list and stops here.
                    Lista_Pagamento_TEF_Avulso = New List(Of Titulos_Baixa_TEF_Avulso)
                    ' Discards any titles the dialog may have added to Lista_Pagamento_TEF_Avulso
                    ' before leaving.
                    Me.Cursor = Cursors.Default
                    Loading_Fim()
                    ' This exit shows no message either. The method leaves through Finally, which
                    ' disposes the advance dialog.
                    Exit Sub
                End If
                '
                vr_Valor = CDec(0)
                ' CDbl above and CDec here both parse with the current culture, so under pt-BR
                ' "12,50" becomes 12.5. A value IsNumeric accepts but Decimal cannot hold, such as
                ' "1E300", passes CDbl yet throws here, and the Catch reports it. The Split below
                ' needs " - " in the text. Without it the array has one element, and any later use
                ' of index 1 throws into the Catch.
                vr_Valor = CDec(Vl_Pagamento_TEF_Avulso)
                ' The payment text must look like "code - description". For example, "3 - CARTAO"
                ' splits into "3" and "CARTAO". Index 0 feeds lookups by code and index 1 is the
                ' text sent to the printer.
                vr_Pagamento = Split(Ds_Forma_Pagamento_Avulso, " - ")
                '
                st_Status.Text = "Aguarde... Pesquisando Forma de Pagamento ECF."
                '
                Dim vr_Descricao_Impressora As String
                ' 
                vr_Descricao_Impressora = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_FORMA_PAGAMENTO_ECF", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & vr_Pagamento(0), "", "", False)
                '
                If Trim(vr_Descricao_Impressora) <> "" Then
                    '
                    vr_Pagamento(1) = vr_Descricao_Impressora
                    '
                End If
                '
                Dim vr_NumeroCupom As String = String.Empty
                ' Each model prints the non-fiscal receipt and, where it can, sets vr_NumeroCupom.
                ' That number later becomes the card request's receipt number and the advance's
                ' document number.
                Select Case Codigo_Modelo_Impressora
                    ' On a failed return these device cases end through Exit Sub. That skips
                    ' Grava_Demais_Documentos and the card request, and unlike the earlier checks
                    ' they neither call Loading_Fim nor reset the cursor.
                    Case Is = ModeloImpressora.Pririro
                        ' PRIRIRO
                        Dim X_Valor As String
                        '
                        X_Valor = CStr(vr_Valor)
                        ' X_Valor is CStr of a Decimal, so its decimal separator follows the
                        ' current culture. For example, 12.5 becomes "12,5" under pt-BR.
                        iRetorno = Pririro_ECF.Pririro_FI_RecebimentoNaoFiscal(Ds_Indice_Totalizador_Nao_Fiscal, X_Valor, vr_Pagamento(1))
                        '
                        If iRetorno <> 1 Then
                            '
                            Pririro_Verifica_iRetorno_Impressora("Recebimento Avulso TEF - Pririro_FI_RecebimentoNaoFiscal", False)
                            '
                            Exit Sub
                            '
                        End If
                        '
Retorna_Numero_NC_TEF:
                        '
                        'RETORNA O NUMERO DO CUPOM
                        vr_NumeroCupom = Space(6)
                        '
                        iRetorno = Pririro_ECF.Pririro_FI_NumeroCupom(vr_NumeroCupom)
                        '
                        If iRetorno <> 1 Then
                            '
                            Pririro_Verifica_iRetorno_Impressora("Recebimento Avulso TEF - Pririro_FI_NumeroCupom", False)
                            '
                            Exit Sub
                            '
                        End If
                        '
                    Case Is = ModeloImpressora.Daruma
                        ' DARUMA
                        Dim X_Descricao As String
                        ' X_Valor is assigned twice from the same CStr(vr_Valor): once for the
                        ' receive call and once for the payment call.
                        Dim X_Valor As String
                        ' X_ECF_ECF first carries the payment method text. It is then reused to
                        ' pass the two information indexes as text.
                        Dim X_ECF_ECF As String
                        '
Envia_NC_TEF:
                        ' Abre item
                        iRetorno = Daruma_ECF_FrameWork.iCNFAbrirPadrao_ECF_Daruma()
                        '
                        If iRetorno <> 1 Then
                            '
                            DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            '
                        End If
                        '
                        X_Descricao = Trim(Ds_Indice_Totalizador_Nao_Fiscal)
                        ' Every return in this case is only reported through
                        ' DarumaFramework_Mostrar_Retorno_ECF. So the open, receive, total, pay
                        ' and close steps and the two reads all run to the end even after a failed
                        ' step. X_Descricao here holds the trimmed totalizer index.
                        X_Valor = CStr(vr_Valor)
                        '
                        iRetorno = Daruma_ECF_FrameWork.iCNFReceberSemDesc_ECF_Daruma(X_Descricao, X_Valor)
                        '
                        If iRetorno <> 1 Then
                            '
                            DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            '
                        End If
                        '
                        iRetorno = Daruma_ECF_FrameWork.iCNFTotalizarComprovantePadrao_ECF_Daruma()
                        '
                        If iRetorno <> 1 Then
                            '
                            DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            '
                        End If
                        '
                        X_ECF_ECF = Trim(vr_Pagamento(1))
                        ' The payment call gets the trimmed method text, the same amount text and
                        ' an emptied X_Descricao as its third argument.
                        X_Valor = CStr(vr_Valor)
                        X_Descricao = ""
                        iRetorno = Daruma_ECF_FrameWork.iCNFEfetuarPagamento_ECF_Daruma(X_ECF_ECF, X_Valor, X_Descricao)
                        '
                        If iRetorno <> 1 Then
                            '
                            DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            '
                        End If
                        '
                        iRetorno = Daruma_ECF_FrameWork.iCNFEncerrarPadrao_ECF_Daruma()
                        '
                        If iRetorno <> 1 Then
                            '
                            DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            '
                        End If
                        '
                        Dim X_Numero_Caixa As String
                        ' 
Busca_Cupom_Caixa:
                        ' 
                        X_Numero_Caixa = Space(6)
                        ' Both reads write into six-space buffers. vr_NumeroCupom keeps the second
                        ' read's text, leading zeros included, and the advance update and the card
                        ' request convert that text later.
                        vr_NumeroCupom = Space(6)
                        ' 
                        X_ECF_ECF = CStr(27)
                        iRetorno = Daruma_ECF_FrameWork.rRetornarInformacao_ECF_Daruma(X_ECF_ECF, X_Numero_Caixa)
                        '
                        If iRetorno <> 1 Then
                            '
                            DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            '
                        End If
                        ' 
                        X_ECF_ECF = CStr(26)
                        ' The six-character buffer receives the receipt number.
                        iRetorno = Daruma_ECF_FrameWork.rRetornarInformacao_ECF_Daruma(X_ECF_ECF, vr_NumeroCupom)
                        '
                        If iRetorno <> 1 Then
                            '
                            DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            '
                        End If
                        ' 
                    Case Is = ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                        ' [NAO USADO]
                        MsgBox("FUNÇÃO NÃO DISPONÍVEL NESSA VERSÃO!", vbExclamation + vbOKOnly, My.Application.Info.Title)
                        Me.Cursor = Cursors.Default
                        ' Here Loading_Fim runs after the message, the reverse of the order used
                        ' in the open-receipt checks.
                        Loading_Fim()
                        ' Models 4 and 8 stop here, before anything is recorded or sent to TEF.
                        Exit Sub
                        ' 
                    Case Is = ModeloImpressora.Epson
                        ' EPSON
                        Dim sComprovante As String
                        ' The four locals start empty and go to the open call.
                        ' X_Indice_Totalizador and vr_Codigo_Item are then reused as the item's
                        ' totalizer and amount.
                        Dim lValor As String
                        Dim vr_Codigo_Item As String
                        Dim X_Indice_Totalizador As String
                        ' 
Envia_NC_TEF_Epson:
                        ' 
                        sComprovante = ""
                        ' Only the close call's return is checked. The returns of the open, item
                        ' and payment calls are each overwritten by the next call.
                        lValor = ""
                        vr_Codigo_Item = ""
                        ' X_Indice_Totalizador later receives CDbl of the totalizer index, stored
                        ' back as text, so "01" becomes "1". A non-numeric index throws into the
                        ' Catch after the receipt has already been opened.
                        X_Indice_Totalizador = ""
                        '
                        iRetorno = EPSON_NaoFiscal_Abrir_Comprovante(sComprovante, lValor, vr_Codigo_Item, _
                                                                       X_Indice_Totalizador, 1)
                        '
                        X_Indice_Totalizador = CDbl(Ds_Indice_Totalizador_Nao_Fiscal)
                        ' Format uses the current culture and the comma is then stripped. Under a
                        ' comma-decimal culture, 12.5 gives "12,50" and then "1250", an amount in
                        ' hundredths.
                        vr_Codigo_Item = Replace(Format(CDbl(vr_Valor), "#.00"), ",", "")
                        '
                        iRetorno = EPSON_NaoFiscal_Vender_Item(X_Indice_Totalizador, vr_Codigo_Item, 2)
                        '
                        iRetorno = EPSON_NaoFiscal_Pagamento(vr_Pagamento(1), Replace(Format(CDbl(vr_Valor), "#.00"), ",", ""), _
                                                               2, "", "")
                        '
                        iRetorno = EPSON_NaoFiscal_Fechar_Comprovante(True)
                        '
                        If iRetorno <> 0 Then
                            '
                            Epson_Verifica_iRetorno_Impressora("Recebimento Título TEF - EPSON_NaoFiscal_Pagamento")
                            ' A failed close exits before the receipt number is read or anything
                            ' is recorded.
                            Exit Sub
                            '
                        End If
                        '
                        'TRAZ O NUMERO DO COMPROVANTE
                        Dim vr_Contadores As String = String.Empty
                        ' Only the first six characters of this 84-character buffer are kept as
                        ' the receipt number.
                        vr_Contadores = Space(84)
                        '
                        iRetorno = EPSON_Obter_Contadores(vr_Contadores)
                        '
                        If iRetorno <> 0 Then
                            '
                            Epson_Verifica_iRetorno_Impressora("Abrir Cupom - EPSON_Obter_Contadores")
                            '
                        End If
                        '
                        vr_NumeroCupom = Mid$(vr_Contadores, 1, 6)
                        vr_Contadores = Nothing
                        '
                    Case Is = ModeloImpressora.ElginX5
                        'Sweda 720 WLS ou EMBRATECH G5P COM WINDOWS
                        Dim X_Valor As String
                        '
                        X_Valor = CStr(vr_Valor)
                        ' This case goes through the Elgin_RecebimentoNaoFiscal wrapper with the
                        ' full index, the CStr amount and the description from vr_Pagamento(1).
                        iRetorno = Elgin_RecebimentoNaoFiscal(Ds_Indice_Totalizador_Nao_Fiscal, X_Valor, vr_Pagamento(1))
                        '
                        If iRetorno <> 1 Then
                            '
                            Elgin_Verifica_iRetorno_Impressora("Recebimento Avulso TEF - Elgin_RecebimentoNaoFiscal")
                            '
                            Exit Sub
                            '
                        End If
RETORNA_NUMERO_CUPOM_Sweda720WlsEmbratechG5P:
                        'RETORNA O NUMERO DO CUPOM
                        vr_NumeroCupom = Space(6)
                        ' No return check follows this read, so vr_NumeroCupom holds whatever the
                        ' call left in the six-space buffer.
                        iRetorno = Elgin_NumeroCupom(vr_NumeroCupom)
                        '
                    Case Is = ModeloImpressora.Sweda
                        'Sweda 3
                        Dim X_Valor As String
                        '
                        X_Valor = CStr(vr_Valor)
                        ' When Sweda_Verifica_iRetorno_Impressora returns False, the method ends
                        ' before a receipt number is read.
                        iRetorno = ECF_RecebimentoNaoFiscal(Ds_Indice_Totalizador_Nao_Fiscal, X_Valor, vr_Pagamento(1))
                        '
                        If Sweda_Verifica_iRetorno_Impressora("Recebimento Título TEF - ECF_RecebimentoNaoFiscal") = False Then
                            '
                            Exit Sub
                            '
                        End If
RETORNA_NUMERO_CUPOM_Sweda3:
                        'RETORNA O NUMERO DO CUPOM
                        vr_NumeroCupom = Space(6)
                        ' As in the ElginX5 case, the return of ECF_NumeroCupom is not checked
                        ' before vr_NumeroCupom is used further down.
                        iRetorno = ECF_NumeroCupom(vr_NumeroCupom)
                        '
                    Case Is = ModeloImpressora.Nfce
                        ' Model 9 only builds the receipt text here. Imprimir_Direto sends it near
                        ' the end, so any early exit leaves it unprinted.
                        Dim vr_Data_Emissao As String = String.Empty
                        ' Both strings are filled from Busca_DataHora_Servidor. The Space presets
                        ' below are replaced straight away.
                        Dim vr_Hora_Emissao As String = String.Empty
                        ' 
                        vr_Data_Emissao = Space(10)
                        vr_Hora_Emissao = Space(8)
                        '
                        vr_Data_Emissao = Busca_DataHora_Servidor(1)
                        vr_Hora_Emissao = Busca_DataHora_Servidor(3)
                        '
                        st_Status.Text = "Aguarde... Imprimindo Comprovante Não Fiscal."
                        '
                        With ReturnObjectDapperNomes()
                            ' The text goes into the class-level sbImprimir_Direto, which this
                            ' method appends to without clearing first. In this method, only this
                            ' case and SatCfe append to it. The builder is sent near the end only
                            ' when it is not empty.
                            sbImprimir_Direto.Append("+----------------------------------------------+" & vbNewLine)
                            ' The date and time sit between pipes, three spaces apart.
                            sbImprimir_Direto.Append("|" & vr_Data_Emissao & "   " & vr_Hora_Emissao & "|" & vbNewLine)
                            sbImprimir_Direto.Append("COMPROVANTE NÃO-FISCAL" & vbNewLine)
                            sbImprimir_Direto.Append("+----------------------------------------------+" & vbNewLine)
                            ' DS_EMPRESA and DS_FILIAL come from the object that
                            ' ReturnObjectDapperNomes returns, read through the With block.
                            sbImprimir_Direto.Append("Empresa:" & .DS_EMPRESA & vbNewLine)
                            ' The branch name is cut to 25 characters.
                            sbImprimir_Direto.Append("Filial:" & Mid(.DS_FILIAL, 1, 25) & vbNewLine)
                            ' Nr_Caixa_ECF and Nr_Fabricacao_ECF are class fields, printed as they
                            ' stand.
                            sbImprimir_Direto.Append("Caixa:" & Nr_Caixa_ECF & " Número Série:" & Nr_Fabricacao_ECF & vbNewLine)
                            ' The title line uses ReturnNumeroCupomPacela with both title codes.
                            ' The SatCfe case instead prints the NFCe title code with its hyphens
                            ' removed.
                            sbImprimir_Direto.Append("Código Título:" & ReturnNumeroCupomPacela(Cod_Pagamento_TEF_Avulso_NFCe, Cod_Pagamento_TEF_Avulso) & vbNewLine)
                            sbImprimir_Direto.Append("+----------------------------------------------+" & vbNewLine)
                            ' The amount is printed with CStr, not with the "#,##0.00" format the
                            ' TEF values use. The same value can therefore look different on the
                            ' receipt and in the card request.
                            sbImprimir_Direto.Append("001 Recebimento   " & "CON:0001  " & CStr(vr_Valor) & vbNewLine)
                            sbImprimir_Direto.Append("              " & "----------------------------------" & vbNewLine)
                            sbImprimir_Direto.Append("TOTAL         R$" & CStr(vr_Valor) & vbNewLine)
                            ' vr_Pagamento(1) is the description from
                            ' TBL_FINANCEIRO_FORMAS_PAGAMENTO when one was found; otherwise it is
                            ' the text after " - ".
                            sbImprimir_Direto.Append("Forma Pagto: " & vr_Pagamento(1) & vbNewLine)
                            sbImprimir_Direto.Append("+----------------------------------------------+" & vbNewLine)
                            sbImprimir_Direto.Append("WWW.SISTEMAPDV.EXAMPLE          " & vbNewLine)
                            sbImprimir_Direto.Append("+----------------------------------------------+" & vbNewLine)
                            sbImprimir_Direto.Append(vbNewLine)
                            sbImprimir_Direto.Append("NÃO É DOCUMENTO FISCAL" & vbNewLine)
                        End With
                        '
                        vr_Data_Emissao = Nothing
                        vr_Hora_Emissao = Nothing
                        '
                    Case Is = ModeloImpressora.PririroUsb
                        'Pririro MP4000 TH FI II
                        'ENVIO PARA ECF
                        iRetorno = Pririro_FI_RecebimentoNaoFiscal(Mid$(Ds_Indice_Totalizador_Nao_Fiscal, 1, 2), Mid$(Format(CDbl(vr_Valor), "#.00"), 1, 14), Mid$(vr_Pagamento(1), 1, 16))
                        '
                        If iRetorno <> 1 Then
                            '
                            Pririro_Verifica_iRetorno_Impressora("Recebimento Avulso TEF - Pririro_FI_RecebimentoNaoFiscal", False)
                            '
                            Exit Sub
                            '
                        End If
                        'RETORNA O NUMERO DO CUPOM
                        vr_NumeroCupom = Space(7)
                        ' The receipt call before this clipped its arguments with Mid. For
                        ' example, a 20-character description keeps its first 16. The number is
                        ' read into a seven-character buffer, one longer than the six the other
                        ' models use.
                        iRetorno = Pririro_FI_NumeroCupom(vr_NumeroCupom)
                        '
                        If iRetorno <> 1 Then
                            '
                            Pririro_Verifica_iRetorno_Impressora("Recebimento Avulso TEF - Pririro_FI_NumeroCupom", False)
                            '
                            Exit Sub
                            '
                        End If
                        ' CInt drops the leading zeros of the seven-character buffer, e.g.
                        ' "0001234" becomes "1234".
                        vr_NumeroCupom = CInt(vr_NumeroCupom)
                    ' Like the Nfce case, this case only builds text. It prints company and branch
                    ' codes instead of names, and it sets vr_NumeroCupom from the title code, so
                    ' that value reaches the advance update and the card request.
                    Case Is = ModeloImpressora.SatCfe
                        Dim dDataEmissao As String = String.Empty
                        Dim dHoraEmissao As String = String.Empty
                        ' 
                        dDataEmissao = Space(10)
                        dHoraEmissao = Space(8)
                        '
                        dDataEmissao = Busca_DataHora_Servidor(1)
                        ' The date and time are read the same way as in the Nfce case, with the
                        ' same two selector arguments.
                        dHoraEmissao = Busca_DataHora_Servidor(3)
                        '
                        st_Status.Text = "Aguarde... Imprimindo Comprovante Não Fiscal."
                        '
                        vr_NumeroCupom = Cod_Pagamento_TEF_Avulso_NFCe
                        ' Model 11 reads no number from a device. It uses the title code with
                        ' every hyphen removed, e.g. "123-1" becomes "1231", and that value later
                        ' feeds CInt and CDbl.
                        vr_NumeroCupom = Replace(vr_NumeroCupom, "-", "")
                        '
                        sbImprimir_Direto.Append("+----------------------------------------------+" & vbNewLine)
                        sbImprimir_Direto.Append("|" & dDataEmissao & "   " & dHoraEmissao & "|" & vbNewLine)
                        sbImprimir_Direto.Append("COMPROVANTE NÃO-FISCAL" & vbNewLine)
                        sbImprimir_Direto.Append("+----------------------------------------------+" & vbNewLine)
                        ' Codigo_Empresa and Codigo_Filial share one line here, where the Nfce
                        ' case prints two lines of names.
                        sbImprimir_Direto.Append("Empresa:" & Codigo_Empresa & " Filial:" & Codigo_Filial & vbNewLine)
                        sbImprimir_Direto.Append("Caixa:" & Nr_Caixa_ECF & " Número Série:" & Nr_Fabricacao_ECF & vbNewLine)
                        sbImprimir_Direto.Append("Código Título:" & vr_NumeroCupom & vbNewLine)
                        sbImprimir_Direto.Append("+----------------------------------------------+" & vbNewLine)
                        sbImprimir_Direto.Append("001 Recebimento   " & "CON:0001  " & CStr(vr_Valor) & vbNewLine)
                        sbImprimir_Direto.Append("              " & "----------------------------------" & vbNewLine)
                        sbImprimir_Direto.Append("TOTAL         R$" & CStr(vr_Valor) & vbNewLine)
                        sbImprimir_Direto.Append("Forma Pagto: " & vr_Pagamento(1) & vbNewLine)
                        sbImprimir_Direto.Append("+----------------------------------------------+" & vbNewLine)
                        sbImprimir_Direto.Append("WWW.SISTEMAPDV.EXAMPLE          " & vbNewLine)
                        sbImprimir_Direto.Append("+----------------------------------------------+" & vbNewLine)
                        sbImprimir_Direto.Append(vbNewLine)
                        sbImprimir_Direto.Append("NÃO É DOCUMENTO FISCAL" & vbNewLine)
                        '
                        dDataEmissao = Nothing
                        dHoraEmissao = Nothing
                        '
                End Select
                '
                Grava_Demais_Documentos("CN", vr_Pagamento(1), CStr(vr_Valor), False, "", "", vr_Pagamento(1), "")
                '
                If txt_Codigo_Barra.Enabled Then _
                txt_Codigo_Barra.Focus()
                '
                If X_Adiantamento_TEF AndAlso Trim(vr_NumeroCupom) <> "" Then
                    ' When a receipt number exists, the advance's receivable and transfer rows get it as their
                    ' document number before the card transaction runs. CDbl needs vr_NumeroCupom
                    ' to be numeric.
                    st_Status.Text = "Aguarde... Atualizando Documento Título a Receber."
                    ' Both updates write the receipt number into NR_DOCUMENTO and set
                    ' CD_ORIGEM_DADOS to 17, keyed by the class fields Cd_CR_Adiantamento and
                    ' Cd_TRF_Adiantamento. String.Format places CDbl(vr_NumeroCupom) straight into
                    ' the SQL, so "001234" becomes 1234. They run before the card request, so both
                    ' rows are already written if a declined card leads to
                    ' Excluir_Dados_Adiantamento.
                    lbl_Produto.Text = "Aguarde... Atualizando Documento Título a Receber."
                    '
                    RepositorioBaseEmpresarial.ObterInstancia.Query(String.Format("UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER SET NR_DOCUMENTO = {0}, CD_ORIGEM_DADOS = 17 WHERE (CD_LANCAMENTO = {1})", CDbl(vr_NumeroCupom), Cd_CR_Adiantamento))
                    '
                    st_Status.Text = "Aguarde... Atualizando Documento Transferência."
                    lbl_Produto.Text = "Aguarde... Atualizando Documento Transferência."
                    '
                    RepositorioBaseEmpresarial.ObterInstancia.Query(String.Format("UPDATE DBO.TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS SET NR_DOCUMENTO = {0}, CD_ORIGEM_DADOS = 17 WHERE (CD_TRANSFERENCIA = {1})", CDbl(vr_NumeroCupom), Cd_TRF_Adiantamento))
                    '
                End If
                '
                If X_TEF_Dedicado = "True" Then
                    ' Only the part before the first hyphen is the title code, e.g. "123-1" gives
                    ' "123". A code with no hyphen is used whole.
                    Dim TituloSelecionadoPdv = _faturamentoRepositorio.ObterPdvTituloReceberSelecionado(Cod_Pagamento_TEF_Avulso_NFCe.Split("-").FirstOrDefault())
                    ' ConsultouPdv is passed to TEF_Dedicado. It becomes True only when a title is
                    ' found but no PDV launch matches its document number.
                    Dim ConsultouPdv As Boolean = False
                    ' Stays 0 when no title is found, and the client lookup below then runs with
                    ' code 0.
                    Dim CodigoCliente As Integer = 0
                    '
                    If Not IsNothing(TituloSelecionadoPdv) Then
                        ' When the title's document number matches a PDV launch, that launch
                        ' supplies the PDV code and the client. Otherwise the parcel id stands in
                        ' and ConsultouPdv is set.
                        Dim lancamentoPdv As Mivorio.Empresarial.Entities.PDV.Pdv = _faturamentoRepositorio.ObterLancamentoPdvPorNumeroCupomFiscal(CInt(TituloSelecionadoPdv.NumeroDocumento))
                        ' CInt(NumeroDocumento) must convert. A non-integer document number throws
                        ' into the Catch before any card request is made.
                        If Not IsNothing(lancamentoPdv) Then
                            st_PDV.Text = lancamentoPdv.Codigo
                            ' The launch's CodigoEntidade later picks the client shown on the
                            ' electronic invoice form.
                            CodigoCliente = lancamentoPdv.CodigoEntidade
                        Else
                            st_PDV.Text = TituloSelecionadoPdv.CodigoIdParcela
                            ConsultouPdv = True
                        End If
                    End If
                    '
                    TefDedicado = New TEF_Dedicado(ImpressoraECF, st_PDV.Text, ConsultouPdv)
                    ' frm_Chamou is a shared marker, set before frm_TEF_Dedicado is shown. The
                    ' decline path below overwrites it before the authorization form opens.
                    frm_Chamou = "frm_Pagamento_Avulso_TEF"
                    '
                    Dim vTransmissaoNFCe = New TransmissaoNFCe
                    ' The payment method's GerarNFCe flag is read here and again after the
                    ' transaction. It decides whether the electronic invoice form or the
                    ' non-fiscal settlement form is shown.
                    If _repositorioFinanceiro.ObterFormaPagamento(vr_Pagamento(0)).GerarNFCe Then
                        ' CodigoCliente is the launch's client, or 0 when no title or launch
                        ' matched. The entity is fetched through _repositorioUsuario cast to
                        ' RepositorioBasico.
                        Dim cliente As Mivorio.Empresarial.Entities.Entidades.Entidade = DirectCast(_repositorioUsuario, Mivorio.Empresarial.Repositorio.RepositorioBasico).ObterEntidade(Of Mivorio.Empresarial.Entities.Entidades.Entidade)(CodigoCliente)
                        vTransmissaoNFCe.lblCliente.Text = cliente.Nome
                        ' The amount is shown with two decimals and group separators, the same
                        ' text later given to the dedicated transaction.
                        vTransmissaoNFCe.txtValorNFCe.Text = Format(CDbl(vr_Valor), "#,##0.00")
                        vTransmissaoNFCe.CodigoFormaPagamento = vr_Pagamento(0)
                        vTransmissaoNFCe.CodigoCliente = CodigoCliente
                        ' A PDV record is inserted and its new code used only when
                        ' VerificarIntegracaoDTef, converted with CBool, is True.
                        If CBool(VerificarIntegracaoDTef("frm_TEF_Dedicado")) Then
                            ' InserirPdv receives the record that PopularDadosPdv builds from the
                            ' filled form and the method code. Its result becomes the form's
                            ' CodigoPdv.
                            vTransmissaoNFCe.CodigoPdv = _pdvRepositorio.InserirPdv(PopularDadosPdv(vTransmissaoNFCe, vr_Pagamento(0)))
                            ' CodigoPdv is reached through the type name, so it is a Shared
                            ' member. It keeps the new code for any later TransmissaoNFCe, not
                            ' only vTransmissaoNFCe.
                            TransmissaoNFCe.CodigoPdv = vTransmissaoNFCe.CodigoPdv
                            ' st_PDV now shows the inserted code, which replaces the code taken
                            ' from the launch or parcel above.
                            st_PDV.Text = vTransmissaoNFCe.CodigoPdv
                            ' TefDedicado is rebuilt so it carries the PDV code just inserted. The
                            ' instance from the earlier construction still holds the old st_PDV
                            ' value.
                            TefDedicado = New TEF_Dedicado(ImpressoraECF, st_PDV.Text, ConsultouPdv)
                        End If
                    End If
                    '
                    TefDedicado.Funcao = -1
                    ' Model 9 reads no receipt number, so this stays empty for it.
                    TefDedicado.Cupom_Fiscal = vr_NumeroCupom
                    ' "#,##0.00" also follows the current culture. For example, 1234.5 becomes
                    ' "1.234,50" under pt-BR.
                    TefDedicado.Valor_Total_Cupom = Format(CDbl(vr_Valor), "#,##0.00")
                    ' Valor and Valor_Total_Cupom get the same formatted amount, so the
                    ' transaction covers the whole receipt value.
                    TefDedicado.Valor = Format(CDbl(vr_Valor), "#,##0.00")
                    ' This may be the device description from the table rather than the text the
                    ' dialog stored.
                    TefDedicado.Ds_Forma_Pagamento = vr_Pagamento(1)
                    ' The code part of the payment text, kept alongside the description from index
                    ' 1.
                    TefDedicado.Cod_Forma_Pagamento = vr_Pagamento(0)
                    ' Marks the transaction as belonging to a non-fiscal receipt, not a sale.
                    TefDedicado.X_Recebimento_Nao_Fiscal = True
                    '
                    Centra_Pesquisa_Sem_Maximizar(frm_TEF_Dedicado)
                    '
                    If TefDedicado.Cod_Retorno_Sitef <> 0 Then
                        '
                        TefDedicado.X_Transacao_Efetivada = False
                        '
                    Else
                        '
                        Setar_Foco_Aplicacao(False)
                        '
                        Select Case Codigo_Modelo_Impressora
                            ' Finaliza runs only when Cod_Retorno_Sitef is 0. Any other code marks
                            ' the transaction as not done.
                            Case Is = ModeloImpressora.Pririro, ModeloImpressora.PririroUsb
                                'PRIRIRO
                                Dim Objeto_TEF_Dedicado_Pririro As TEF_Dedicado_Pririro
                                '
                                Objeto_TEF_Dedicado_Pririro = New TEF_Dedicado_Pririro(TefDedicado, ImpressoraECF)
                                ' Each listed model wraps the filled TefDedicado and ImpressoraECF
                                ' in its own class and calls Finaliza. Only X_Transacao_Efetivada,
                                ' read after this Select, decides what follows.
                                Objeto_TEF_Dedicado_Pririro.Finaliza()
                                '
                            Case Is = ModeloImpressora.Daruma
                                'DARUMA
                                Dim Objeto_TEF_Dedicado_Daruma As TEF_Dedicado_Daruma
                                '
                                Objeto_TEF_Dedicado_Daruma = New TEF_Dedicado_Daruma(TefDedicado, ImpressoraECF)
                                Objeto_TEF_Dedicado_Daruma.Finaliza()
                                '
                            Case Is = ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                                'FISCNET
                                Dim Objeto_TEF_Dedicado_FiscNet As TEF_Dedicado_FiscNet
                                '
                                Objeto_TEF_Dedicado_FiscNet = New TEF_Dedicado_FiscNet(TefDedicado, ImpressoraECF)
                                Objeto_TEF_Dedicado_FiscNet.Finaliza()
                                '
                            Case Is = ModeloImpressora.Epson
                                Dim Objeto_TEF_Dedicado_Epson As TEF_Dedicado_Epson
                                '
                                Objeto_TEF_Dedicado_Epson = New TEF_Dedicado_Epson(TefDedicado, ImpressoraECF)
                                Objeto_TEF_Dedicado_Epson.Finaliza()
                                '
                            Case Is = ModeloImpressora.ElginX5
                                'Sweda 720 WLS ou EMBRATECH G5P COM WINDOWS
                                Dim Objeto_TEF_Dedicado_Elgin As TEF_Dedicado_Elgin
                                '
                                Objeto_TEF_Dedicado_Elgin = New TEF_Dedicado_Elgin(TefDedicado, ImpressoraECF)
                                Objeto_TEF_Dedicado_Elgin.Finaliza()
                                '
                            Case Is = ModeloImpressora.Sweda

                                'Sweda 3
                                Dim Objeto_TEF_Dedicado_Sweda As TEF_Dedicado_Sweda
                                '
                                Objeto_TEF_Dedicado_Sweda = New TEF_Dedicado_Sweda(TefDedicado, ImpressoraECF)
                                Objeto_TEF_Dedicado_Sweda.Finaliza()
                            Case Is = ModeloImpressora.Nfce
                                ' For model 9, a TipoTef of Cferede skips Finaliza entirely.
                                If TefDedicado.TipoTef <> Mivorio.Empresarial.Entities.Faturamento.Enumeradores.TipoTef.Cferede Then
                                    ' The NFCe and SAT wrappers take a third argument, True, which
                                    ' the device wrappers above do not.
                                    Dim Objeto_TEF_Dedicado_NFCe As TEF_Dedicado_NFCe
                                    '
                                    Objeto_TEF_Dedicado_NFCe = New TEF_Dedicado_NFCe(TefDedicado, ImpressoraECF, True)
                                    Objeto_TEF_Dedicado_NFCe.Finaliza()
                                End If
                            Case Is = ModeloImpressora.SatCfe
                                Dim objeto_TEF_Dedicado_SAT_CFe As TEF_Dedicado_SAT_CFe
                                '
                                objeto_TEF_Dedicado_SAT_CFe = New TEF_Dedicado_SAT_CFe(TefDedicado, ImpressoraECF, True)
                                objeto_TEF_Dedicado_SAT_CFe.Finaliza()
                        End Select
                    End If
                    '
                    If TefDedicado.X_Transacao_Efetivada Then
                        '
                        If X_Adiantamento_TEF Then Adiantamento_TEF.Gera_Financeiro()
                        'GRAVA A BAIXA
                        If Trim(Cod_Pagamento_TEF_Avulso) <> "" Then _
                        Gera_Pagamento_Avulso_TEF()
                        '
                        If X_Adiantamento_TEF Then Gerar_Recibo_Adiantamento_TEF()

                        ' Order matters here. The advance's financial entries come first, then the
                        ' settlement of the chosen title, then the advance receipt. The closing
                        ' document form opens only for an advance or when a title code exists.
                        If X_Adiantamento OrElse Trim(Cod_Pagamento_TEF_Avulso) <> "" Then
                            ' GerarNFCe is read again here through a new ObterFormaPagamento call
                            ' rather than reused from the earlier read.
                            If _repositorioFinanceiro.ObterFormaPagamento(vr_Pagamento(0)).GerarNFCe Then
                                ' vTransmissaoNFCe had its client, amount and codes filled before
                                ' the transaction only if GerarNFCe was True at that point. It is
                                ' shown here with the argument 2.
                                Centra_Detalhamento_Sem_Maximizar(vTransmissaoNFCe, 2)
                            Else
                                ' Otherwise the non-fiscal settlement form opens instead of the
                                ' invoice form.
                                Centra_Detalhamento_Sem_Maximizar(frm_Financeiro_Baixa_Titulos_Baixa_Documento_Nao_Fiscal, 2)
                            End If
                        End If
                        '
                    Else
                        '
                        Lista_Pagamento_TEF_Avulso = New List(Of Titulos_Baixa_TEF_Avulso)
                        ' The Ds_ and Cod_ fields become Nothing here rather than String.Empty as
                        ' at the top. VB string comparison treats Nothing and "" alike, so later
                        ' empty checks still see them as empty.
                        Vl_Pagamento_TEF_Avulso = "0"
                        Ds_Forma_Pagamento_Avulso = Nothing
                        Cod_Pagamento_TEF_Avulso = Nothing
                        Ds_Indice_Totalizador_Nao_Fiscal = Nothing
                        '
                        Loading_Fim()
                        Me.Cursor = Cursors.Default
                        '
                        Setar_Foco_Aplicacao(False)
                        '
                        Excluir_Dados_Adiantamento()
                        '
                        If Codigo_Modelo_Impressora <> ModeloImpressora.Nfce Then
                            ' Every model except 9 has already printed a non-fiscal receipt, so a
                            ' declined card must be cancelled there too. If the authorization form
                            ' is refused, the method exits and the receipt stays uncancelled.
                            MsgBox("OPERAÇÃO NÃO FOI REALIZADA! " & vbNewLine & "O COMPROVANTE NÃO FISCAL DEVE SER CANCELADO A SEGUIR!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                            ' For a form named frm_Principal, this sets frm_Chamou to
                            ' "frm_Principal_Cancelar_NC" before the authorization form opens.
                            frm_Chamou = Me.Name & "_Cancelar_NC"
                            Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                            ' X_Autorizou_Credito is a shared flag, read once the authorization
                            ' form has closed.
                            If Not X_Autorizou_Credito Then
                                Exit Sub
                            End If
                            ' Runs only after authorization. TefDedicado is cleared right after,
                            ' whichever branch ran.
                            Cancela_Recebimento_Nao_Fiscal()
                        End If
                        '
                        TefDedicado = Nothing
                        ' This exit skips Imprimir_Direto and the final reset below.
                        Exit Sub
                        '
                    End If
                    ' 
                Else
                    '
                    st_Status.Text = "Aguarde... TEF PAY&GO " & Rede_TEF & "."
                    ' This path uses ImpressoraECF.TEF and exchanges requests and responses
                    ' through the folders chosen below.
                    lbl_Produto.Text = "Aguarde... TEF PAY&GO " & Rede_TEF & "."
                    '
                    Select Case Rede_TEF
                        ' The request and response folders depend on Rede_TEF. TECBAN and BANRISUL
                        ' share one pair, and any network not listed uses the default pair.
                        Case Is = "HIPERCARD", "HCARD"
                            'HIPERCARD
                            ImpressoraECF.TEF.PathSolicitacao = "C:\HiperTEF\req"
                            ImpressoraECF.TEF.PathResposta = "C:\HiperTEF\resp"
                            ' 
                        Case Is = "TECBAN"
                            'TECBAN
                            ImpressoraECF.TEF.PathSolicitacao = "C:\Tef_disc\req"
                            ImpressoraECF.TEF.PathResposta = "C:\Tef_disc\resp"
                            ' 
                        Case Is = "BANRISUL"
                            'BANRISUL
                            ImpressoraECF.TEF.PathSolicitacao = "C:\Tef_disc\req"
                            ImpressoraECF.TEF.PathResposta = "C:\Tef_disc\resp"
                            ' 
                        Case Else
                            ' 
                            'Outros TEFs
                            ImpressoraECF.TEF.PathSolicitacao = "C:\TEF_DIAL\REQ"
                            ImpressoraECF.TEF.PathResposta = "C:\TEF_DIAL\RESP"
                            ' 
                    End Select
                    '
                    ImpressoraECF.TEF.TravarTeclado(True)
                    ' The keyboard is locked for two seconds while the manager is checked.
                    ' Thread.Sleep runs on the UI thread, so the form freezes for that time.
                    Threading.Thread.Sleep(2000)
                    '
                    Me.Cursor = Cursors.WaitCursor
                    ' Loading_Inicia starts only after the first two-second pause, so the wait
                    ' cursor and indicator appear after that delay.
                    Loading_Inicia()
                    '
                    If ImpressoraECF.TEF.GerenciadorAtivo() = False Then
                        '
                        Loading_Fim()
                        ' The keyboard is unlocked before the message box is shown.
                        Me.Cursor = Cursors.Default
                        '
                        ImpressoraECF.TEF.TravarTeclado(False)
                        '
                        Setar_Foco_Aplicacao(False)
                        ' The message appears after Setar_Foco_Aplicacao, and lbl_Produto keeps a
                        ' copy of it afterwards.
                        MsgBox("O GERENCIADOR PADRÃO NÃO ESTÁ ATIVO.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, My.Application.Info.Title)
                        lbl_Produto.Text = "O Gerenciador Padrão não está ativo."
                        '
                        Exit Sub
                        '
                    End If
                    '
                    ImpressoraECF.TEF.TravarTeclado(False)
                    ' After unlocking, the method waits five more seconds before sending the
                    ' request, also blocking the UI thread.
                    Threading.Thread.Sleep(5000)
                    '
                    '
                    lbl_Produto.Text = "Aguarde... Iniciando Solicitação TEF."
                    '
                    Dim solicitacaoCartao As Pririro.Fiscal.TEF.SolicitacaoCartao
                    ' vr_NumeroCupom goes out as the card request's receipt number. Model 9 reads
                    ' none, so 0 goes out for it. Any other model's must hold a number, or CInt
                    ' throws and the Catch ends the method after the receipt is already printed.
                    solicitacaoCartao = ImpressoraECF.TEF.CriarSolicitacaoCartao(vr_Pagamento(1), vr_Valor, If(Codigo_Modelo_Impressora = ModeloImpressora.Nfce, 0, CInt(vr_NumeroCupom)))
                    ' resposta starts as Nothing and is replaced by the result of
                    ' EnviarSolicitacao. Its Status and TextoOperador drive everything below.
                    Dim resposta As Pririro.Fiscal.TEF.Transacao
                    resposta = Nothing
                    '
                    resposta = ImpressoraECF.TEF.EnviarSolicitacao(solicitacaoCartao)
                    '
                    If resposta.Status <> "0" Then
                        '
                        Lista_Pagamento_TEF_Avulso = New List(Of Titulos_Baixa_TEF_Avulso)
                        ' A non-"0" status is treated as not approved. The shared fields are
                        ' cleared and the advance data removed before the operator sees the
                        ' message.
                        Vl_Pagamento_TEF_Avulso = "0"
                        ' Mirrors the dedicated path's decline reset, again using Nothing for the
                        ' text fields.
                        Ds_Forma_Pagamento_Avulso = Nothing
                        Cod_Pagamento_TEF_Avulso = Nothing
                        Ds_Indice_Totalizador_Nao_Fiscal = Nothing
                        '
                        Loading_Fim()
                        Me.Cursor = Cursors.Default
                        '
                        Setar_Foco_Aplicacao(False)
                        '
                        Excluir_Dados_Adiantamento()
                        '
                        MsgBox(resposta.TextoOperador.ToUpper(), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                        '
                        If txt_VlPagar.Enabled Then txt_VlPagar.Focus()
                        '
                        lbl_Produto.Text = resposta.TextoOperador.ToUpper()
                        '
                        Me.Cursor = Cursors.Default
                        '
                        If Codigo_Modelo_Impressora <> ModeloImpressora.Nfce Then
                            ' Same rule as the dedicated path: a printed non-fiscal receipt needs
                            ' authorization before Cancela_Recebimento_Nao_Fiscal runs. Without it
                            ' the method exits and the receipt is left as printed.
                            MsgBox("OPERAÇÃO NÃO FOI REALIZADA! " & vbNewLine & "O COMPROVANTE NÃO FISCAL DEVE SER CANCELADO A SEGUIR!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                            frm_Chamou = Me.Name & "_Cancelar_NC"
                            Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                            If Not X_Autorizou_Credito Then
                                '
                                Exit Sub
                                '
                            End If
                            Cancela_Recebimento_Nao_Fiscal()
                        End If
                        '
                        Exit Sub
                        '
                    End If
                    '
                    lbl_Produto.Text = resposta.TextoOperador.ToUpper()
                    '
                    If ImpressoraECF.TEF.Transacoes.Count > 0 Then
                        '
                        If X_Adiantamento_TEF Then Adiantamento_TEF.Gera_Financeiro()
                        'CONSULTA TRANSAÇÕES
                        ImprimirTEF()
                        '
                        If X_Adiantamento_TEF Then
                            ' The client comes from the PDV launch matched by the title's document
                            ' number.
                            If _repositorioFinanceiro.ObterFormaPagamento(vr_Pagamento(0)).GerarNFCe Then
                                ' Reached only when the TEF object holds at least one transaction,
                                ' so a "0" status with no transactions skips the advance entries
                                ' and ImprimirTEF. The first part of the NFCe title code finds the
                                ' title, and CInt of its NumeroDocumento finds the PDV launch
                                ' whose CodigoEntidade becomes the client.
                                Dim tituloPdv = _faturamentoRepositorio.ObterPdvTituloReceberSelecionado(Cod_Pagamento_TEF_Avulso_NFCe.Split("-").FirstOrDefault())
                                Dim lancamentoPdv As Mivorio.Empresarial.Entities.PDV.Pdv = _faturamentoRepositorio.ObterLancamentoPdvPorNumeroCupomFiscal(CInt(tituloPdv.NumeroDocumento))
                                Dim cliente As Mivorio.Empresarial.Entities.Entidades.Entidade = DirectCast(_repositorioUsuario, Mivorio.Empresarial.Repositorio.RepositorioBasico).ObterEntidade(Of Mivorio.Empresarial.Entities.Entidades.Entidade)(lancamentoPdv.CodigoEntidade)
                                ' A new form instance is built here, because vTransmissaoNFCe
                                ' exists only in the dedicated path.
                                Dim transmissaoAdiantamento As New TransmissaoNFCe
                                transmissaoAdiantamento.lblCliente.Text = cliente.Nome
                                transmissaoAdiantamento.txtValorNFCe.Text = Format(CDbl(vr_Valor), "#,##0.00")
                                transmissaoAdiantamento.CodigoFormaPagamento = vr_Pagamento(0)
                                transmissaoAdiantamento.CodigoCliente = lancamentoPdv.CodigoEntidade
                                Centra_Detalhamento_Sem_Maximizar(transmissaoAdiantamento, 2)
                            Else
                                ' Without GerarNFCe, the non-fiscal settlement form opens, as in
                                ' the dedicated path.
                                Centra_Detalhamento_Sem_Maximizar(frm_Financeiro_Baixa_Titulos_Baixa_Documento_Nao_Fiscal, 2)
                            End If
                        End If
                    End If
                End If
                '
                If sbImprimir_Direto.Length > 0 Then _
                Imprimir_Direto()
                '
                vr_Valor = Nothing
                vr_Pagamento = Nothing
                vr_NumeroCupom = Nothing
                '
            End If
            '
            Lista_Pagamento_TEF_Avulso = New List(Of Titulos_Baixa_TEF_Avulso)
            ' Early exits skip this reset. The reset at the top of the next call clears the same
            ' fields.
            Vl_Pagamento_TEF_Avulso = "0"
            ' Only the normal end reaches this reset. It also clears
            ' Cod_Pagamento_TEF_Avulso_NFCe, which the decline paths leave set.
            Ds_Forma_Pagamento_Avulso = Nothing
            Cod_Pagamento_TEF_Avulso = Nothing
            Cod_Pagamento_TEF_Avulso_NFCe = Nothing
            Ds_Indice_Totalizador_Nao_Fiscal = Nothing
            '
            Me.Cursor = Cursors.Default
            Loading_Fim()
            '
            st_Status.Text = "Pronto."
            ' The status bar and the product label go back to their idle texts.
            lbl_Produto.Text = "PDV LIVRE."
            ' 
        Catch ex As Exception
            '
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " &
            System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
            '
        Finally
            ' Finally runs on every exit from the Try, including each Exit Sub and any exception
            ' reported through Trata_Erros. So the advance dialog, once created at the top, is
            ' always disposed.
            If Adiantamento_TEF IsNot Nothing Then Adiantamento_TEF.Dispose()
        End Try
        ' 
    End Sub
    '
End Class

' Prints a payment receipt on the configured fiscal printer for titles that the receivables
' screens have already settled. On load, the form fills the type combo with the printer's
' non-fiscal totalizers, leaving out supply and withdrawal entries. It also summarizes the titles,
' taken either from the collective grid on frm_Financeiro_Baixa_Titulos or from the single
' settlement form. Confirming validates the inputs, builds one ReciboPagamentoTitulo per title and
' hands each to ImprimirComprovanteNaoFiscal. That method registers a non-fiscal receipt, records
' it as "CN", prints the text in a management report and records that as "RG". Every stage
' branches on Variaveis.Codigo_Modelo_Impressora. The caller learns the outcome through
' DialogResult.
Option Strict Off
Imports Mivorio.Tools.Funcoes
Public Class frm_Financeiro_Baixa_Titulos_Baixa_Documento_Nao_Fiscal

    ''' <summary>
    ''' Printer object used only by the Pririro branch of ImprimirComprovanteNaoFiscal. It is built
    ''' only in the Load handler's Pririro case, so that print branch depends on Load having run
    ''' with the same model selected.
    ''' </summary>
    Dim ImpressoraECF As Pririro.Fiscal.ECF.ImpressoraFiscal

    ''' <summary>
    ''' Prints the receipt for one title. IndiceTotalizadorNaoFiscal is the totalizer selected in
    ''' cmb_Tipo_Pagamento, already cut by EmitirComprovantesNaoFiscal to the form that model
    ''' expects. Errors are caught here and passed to Trata_Erros, so a failure on one title does
    ''' not stop the caller's loop from printing the next.
    ''' </summary>
    Private Sub ImprimirComprovanteNaoFiscal(Recibo As ReciboPagamentoTitulo, IndiceTotalizadorNaoFiscal As String)

        Try

            ' The payment-form combo holds "code - name" text. For example, "3 - DINHEIRO" gives
            ' code 3 and the name "DINHEIRO". Text without " - " leaves no second element, and the
            ' next line then fails into the Catch.
            Dim Separador As String() = Split(cmb_FormaPagamento.Text, " - ")
            Dim FormaPagamento As String = Separador(1).Trim
            ' Looks up the printer-side name for the selected payment-form code. When that name is
            ' non-blank it replaces the combo name, so the printer receives its own configured
            ' name for the payment form.
            Dim FormaPagamentoEcf = retornarValorConsulta(Of String)($"SELECT DS_FORMA_PAGAMENTO_ECF FROM TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = {CLng(Val(Separador(0)))}", "", False).Trim
            Dim iStringNumeroCupom As String
            Dim iStringTipoPagamento As String
            Dim DataHora As Date
            Dim sMensagem As New System.Text.StringBuilder
            Dim sbMensagem As New System.Text.StringBuilder
            ' ValorParcela arrives as a "Standard"-formatted string; an unreadable value falls
            ' back to zero. With Option Strict Off, the Decimal is later assigned straight to
            ' String variables, so the printers receive it formatted in the current culture.
            Dim ValorRecibo As Decimal = ToDecimal(Recibo.ValorParcela, 0D)
            If Not FormaPagamentoEcf.Equals("") Then FormaPagamento = FormaPagamentoEcf

            ' Server date and time, so the printed place-and-date line does not depend on the
            ' local clock.
            DataHora = Busca_DataHora_Servidor(4)
            ' sbMensagem holds the header and amount lines, and sMensagem holds the closing and
            ' signature lines. Each printer branch sends them as two separate print calls in this
            ' order.
            sbMensagem.Append($"+----------------------------------------------+{vbCrLf}")
            sbMensagem.Append($"|        RECIBO DE PAGAMENTO DE TITULO         |{vbCrLf}")
            sbMensagem.Append($"+----------------------------------------------+{vbCrLf}")
            ' The customer name is cut to 30 characters so the line stays within the receipt's
            ' ruled width.
            sbMensagem.Append($"RECEBI(EMOS) DE {Mid(Recibo.NomeEntidade, 1, 30)}{vbCrLf}")
            sbMensagem.Append($"NR. DOCTO...: {Recibo.NumeroDocumento}{vbCrLf}")
            sbMensagem.Append($"NR. PARCELA.: {Recibo.NumeroParcela}{vbCrLf}")
            sbMensagem.Append($"VENCIMENTO..: {Recibo.DataVencimento}{vbCrLf}")
            sbMensagem.Append($"------------------------------------------------{vbCrLf}")
            ' Prints the amount both in figures and in words, using the same ValorParcela string.
            sbMensagem.Append($"RECEBI(EMOS) A QUANTIA DE R$ {Recibo.ValorParcela} ({NumeroToExtenso(CDec(Recibo.ValorParcela))}.){vbCrLf}")
            sMensagem.Append($"PARA MAIOR CLAREZA FIRMAMOS O PRESENTE RECIBO.{vbCrLf}")
            sMensagem.Append($"REF. AO RECEBIMENTO DO DOCUMENTO NRO {Recibo.NumeroDocumento}.{vbCrLf}")
            sMensagem.Append($"------------------------------------------------{vbCrLf}{vbCrLf}")
            sMensagem.Append($"{Variaveis.Ds_Cidade_Recibo}/{Recibo.UF}, {Format(DataHora, "dd/MM/yyyy")}{vbCrLf}{vbCrLf}{vbCrLf}")
            sMensagem.Append($"________________________________________________{vbCrLf}{vbCrLf}")
            ' Cuts the signing branch name to 40 characters.
            sMensagem.Append($"ASS.: {Mid(Variaveis.Ds_Filial_Recibo, 1, 40)}{vbCrLf}")

            frm_Principal.st_Status.Text = "Aguarde... Imprimindo Recibo."
            ' Each printer case follows the same pattern: register the receipt on the totalizer,
            ' record "CN", open a management report, print both text blocks, close the report and
            ' record "RG". The order of the two Grava_Demais_Documentos calls mirrors the order of
            ' the two printed documents.
            Select Case Variaveis.Codigo_Modelo_Impressora

                ' Uses the direct function library to register the receipt, and the object model
                ' held in ImpressoraECF to print the report.
                Case ModeloImpressora.Pririro '========================================================= FS345 - Ok

                    iStringTipoPagamento = ValorRecibo
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_RecebimentoNaoFiscal(IndiceTotalizadorNaoFiscal, iStringTipoPagamento, FormaPagamento)

                    ' The cupom-number call fills a preallocated buffer, so it is sized to six
                    ' spaces before the call.
                    iStringNumeroCupom = Space(6)
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_NumeroCupom(iStringNumeroCupom)

                    frm_Principal.Grava_Demais_Documentos("CN", FormaPagamento, ValorRecibo, False, "", "", FormaPagamento, "")
                    ' Closes a management report left open, so that AbrirGerencial starts from a
                    ' closed state.
                    If ImpressoraECF.OperacaoNaoFiscal.Status.GerencialAberto Then
                        ImpressoraECF.OperacaoNaoFiscal.Relatorio.Fechar()
                    End If

                    ImpressoraECF.OperacaoNaoFiscal.AbrirGerencial()
                    ImpressoraECF.OperacaoNaoFiscal.Relatorio.Imprimir(sbMensagem.ToString)
                    ImpressoraECF.OperacaoNaoFiscal.Relatorio.Imprimir(sMensagem.ToString)
                    ImpressoraECF.OperacaoNaoFiscal.Relatorio.Fechar()
                    frm_Principal.Grava_Demais_Documentos("RG", FormaPagamento, ValorRecibo, False, "", "", "", "")

                ' Runs the full receipt cycle step by step: open, receive without discount,
                ' totalize, pay, close. This model signals success with a return of 1, and any
                ' other value is shown to the user without stopping the sequence.
                Case ModeloImpressora.Daruma '========================================================== Daruma - Ok

                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iCNFAbrirPadrao_ECF_Daruma
                    If Variaveis.iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)

                    ' Here the totalizer argument is the description text, because
                    ' EmitirComprovantesNaoFiscal passes the part of the combo text after "NN - "
                    ' for this model.
                    iStringTipoPagamento = Trim(IndiceTotalizadorNaoFiscal).ToString
                    Dim iStringValor As String = ValorRecibo
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iCNFReceberSemDesc_ECF_Daruma(iStringTipoPagamento, iStringValor)
                    If Variaveis.iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)

                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iCNFTotalizarComprovantePadrao_ECF_Daruma
                    If Variaveis.iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)

                    Dim bNumeroCupom As String
                    iStringValor = ValorRecibo
                    bNumeroCupom = ""

                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iCNFEfetuarPagamento_ECF_Daruma(FormaPagamento, iStringValor, bNumeroCupom)
                    If Variaveis.iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)

                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iCNFEncerrarPadrao_ECF_Daruma
                    If Variaveis.iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)

                    ' Six-character buffers filled by the information queries below. The values
                    ' read into them are not used further in this method.
                    Dim NumeroItemVendido As String = Space(6)
                    Dim NumeroCupom As String = Space(6)
                    Dim iNumeroString As String = 27


                    Variaveis.iRetorno = Daruma_ECF_FrameWork.rRetornarInformacao_ECF_Daruma(iNumeroString, NumeroItemVendido)

                    iNumeroString = 26
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.rRetornarInformacao_ECF_Daruma(iNumeroString, NumeroCupom)

                    frm_Principal.Grava_Demais_Documentos("CN", FormaPagamento, ValorRecibo, False, "", "", FormaPagamento, "")

                    ' The report-open call takes the title "REL. GERENCIAL", passed in the reused
                    ' string variable.
                    bNumeroCupom = "REL. GERENCIAL"
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iRGAbrir_ECF_Daruma(bNumeroCupom)
                    If Variaveis.iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)

                    bNumeroCupom = sbMensagem.ToString
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iRGImprimirTexto_ECF_Daruma(bNumeroCupom)
                    bNumeroCupom = sMensagem.ToString
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iRGImprimirTexto_ECF_Daruma(bNumeroCupom)

                    ' Only the return value of the second text print is checked here.
                    If Variaveis.iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)

                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iRGFechar_ECF_Daruma()
                    If Variaveis.iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)

                    frm_Principal.Grava_Demais_Documentos("RG", FormaPagamento, ValorRecibo, False, "", "", "", "")

                ' In this branch the library signals success with a return of 0. The four string
                ' parameters open the receipt with empty values.
                Case ModeloImpressora.Epson '========================================================== EPSON - Ok

                    Dim Param1 As String = ""
                    Dim Param2 As String = ""
                    Dim Param3 As String = ""
                    Dim Param4 As String = ""

                    Variaveis.iRetorno = EPSON_NaoFiscal_Abrir_Comprovante(Param1, Param2, Param3, Param4, 1)

                    ' The totalizer index passes through CDbl, so a two-digit index such as "02"
                    ' arrives as the number 2 in string form.
                    Param4 = CDbl(IndiceTotalizadorNaoFiscal)
                    ' Formats the amount with two decimals and strips commas. With a comma decimal
                    ' separator, 1234.5 becomes "1234,50" and then "123450", which is the amount
                    ' in cents with no separator.
                    Param3 = Replace(Format(Convert.ToDouble(ValorRecibo), "#.00"), ",", "")
                    Variaveis.iRetorno = EPSON_NaoFiscal_Vender_Item(Param4, Param3, 2)

                    Param3 = Replace(Format(Convert.ToDouble(ValorRecibo), "#.00"), ",", "")
                    Dim Parametro = 2
                    Param4 = ""
                    Param2 = ""

                    Variaveis.iRetorno = EPSON_NaoFiscal_Pagamento(FormaPagamento, Param3, Parametro, Param4, Param2)

                    Variaveis.iRetorno = EPSON_NaoFiscal_Fechar_Comprovante(True)
                    ' If closing the receipt fails, the error is reported and the method exits
                    ' before recording "CN" or printing the report.
                    If Variaveis.iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Recibo Titulo - EPSON_NaoFiscal_Pagamento") : Exit Sub
                    ' Preallocated 84-character buffer for the counters query.
                    Dim strRetorno As String = Space(84)
                    Variaveis.iRetorno = EPSON_Obter_Contadores(strRetorno)
                    If Variaveis.iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Abrir Cupom - EPSON_Obter_Contadores")

                    frm_Principal.Grava_Demais_Documentos("CN", FormaPagamento, ValorRecibo, False, "", "", FormaPagamento, "")

                    'Parte 1 - Deve ser igual ao programa configurado no ECF
                    Param2 = "1"
                    Variaveis.iRetorno = EPSON_NaoFiscal_Abrir_Relatorio_Gerencial(Param2)
                    If Variaveis.iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Recibo Titulo - EPSON_NaoFiscal_Abrir_Relatorio_Gerencial")

                    Param2 = sbMensagem.ToString
                    Variaveis.iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Param2)

                    Param2 = sMensagem.ToString
                    Variaveis.iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Param2)

                    If Variaveis.iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Recibo Titulo - EPSON_NaoFiscal_Imprimir_LinhaEX")

                    Variaveis.iRetorno = EPSON_NaoFiscal_Fechar_Relatorio_Gerencial(True)
                    If Variaveis.iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Recibo Titulo - EPSON_NAOFISCAL_FECHAR_RELATORIO_GERENCIAL")

                    frm_Principal.Grava_Demais_Documentos("RG", FormaPagamento, ValorRecibo, False, "", "", "", "")

                ' Same sequence as the Pririro branch, except that the report is opened and closed
                ' with dedicated calls. Success here is a return of 1.
                Case ModeloImpressora.ElginX5
                    iStringTipoPagamento = ValorRecibo
                    Variaveis.iRetorno = Elgin_ECF.Elgin_RecebimentoNaoFiscal(IndiceTotalizadorNaoFiscal, iStringTipoPagamento, FormaPagamento)

                    ' The cupom number is read into a six-character buffer but not used further.
                    iStringNumeroCupom = Space(6)
                    Variaveis.iRetorno = Elgin_ECF.Elgin_NumeroCupom(iStringNumeroCupom)

                    frm_Principal.Grava_Demais_Documentos("CN", FormaPagamento, ValorRecibo, False, "", "", FormaPagamento, "")

                    Variaveis.iRetorno = Elgin_ECF.Elgin_AbreRelatorioGerencial
                    If Variaveis.iRetorno <> 1 Then Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Recibo Titulo - Elgin_AbreRelatorioGerencial")

                    iStringTipoPagamento = sbMensagem.ToString
                    Variaveis.iRetorno = Elgin_ECF.Elgin_RelatorioGerencial(iStringTipoPagamento)
                    iStringTipoPagamento = sMensagem.ToString
                    Variaveis.iRetorno = Elgin_ECF.Elgin_RelatorioGerencial(iStringTipoPagamento)
                    If Variaveis.iRetorno <> 1 Then Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Recibo Titulo - Elgin_RelatorioGerencial")

                    Variaveis.iRetorno = Elgin_ECF.Elgin_FechaRelatorioGerencial
                    If Variaveis.iRetorno <> 1 Then Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Recibo Titulo - Elgin_FechaRelatorioGerencial")

                    frm_Principal.Grava_Demais_Documentos("RG", FormaPagamento, ValorRecibo, False, "", "", "", "")

                ' Same sequence through the ECF_ECF wrapper. The report text is printed with the
                ' MFD/TEF gerencial call.
                Case ModeloImpressora.Sweda
                    iStringTipoPagamento = ValorRecibo

                    Variaveis.iRetorno = ECF_ECF.ECF_RecebimentoNaoFiscal(IndiceTotalizadorNaoFiscal, iStringTipoPagamento, FormaPagamento)

                    iStringNumeroCupom = Space(6)
                    Variaveis.iRetorno = ECF_ECF.ECF_NumeroCupom(iStringNumeroCupom)

                    frm_Principal.Grava_Demais_Documentos("CN", FormaPagamento, ValorRecibo, False, "", "", FormaPagamento, "")

                    Variaveis.iRetorno = ECF_ECF.ECF_AbreRelatorioGerencial
                    If Variaveis.iRetorno <> 1 Then ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Recibo Titulo - ECF_AbreRelatorioGerencial")

                    iStringTipoPagamento = sbMensagem.ToString
                    Variaveis.iRetorno = ECF_ECF.ECF_UsaRelatorioGerencialMFDTEF(iStringTipoPagamento)

                    iStringTipoPagamento = sMensagem.ToString
                    Variaveis.iRetorno = ECF_ECF.ECF_UsaRelatorioGerencialMFDTEF(iStringTipoPagamento)
                    If Variaveis.iRetorno <> 1 Then ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Recibo Titulo - ECF_UsaRelatorioGerencialMFDTEF")

                    Variaveis.iRetorno = ECF_ECF.ECF_FechaRelatorioGerencial
                    If Variaveis.iRetorno <> 1 Then ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Recibo Titulo - ECF_FechaRelatorioGerencial")

                    frm_Principal.Grava_Demais_Documentos("RG", FormaPagamento, ValorRecibo, False, "", "", "", "")

                ' No fiscal receipt is issued for these models. "CN" is still recorded first, then
                ' both text blocks are added to the shared Variaveis.sbImprimir_Direto buffer and
                ' sent by Imprimir_Direto.
                Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe '========================================================= SwedaMF4200

                    frm_Principal.Grava_Demais_Documentos("CN", FormaPagamento, ValorRecibo, False, "", "", FormaPagamento, "")

                    Variaveis.sbImprimir_Direto.Append(sbMensagem.ToString)
                    Variaveis.sbImprimir_Direto.Append(sMensagem.ToString)

                    Imprimir_Direto()

                    frm_Principal.Grava_Demais_Documentos("RG", FormaPagamento, ValorRecibo, False, "", "", "", "")

                ' Same sequence as the serial Pririro model, but the report is opened by a number
                ' looked up by name, and errors are reported with the second argument False.
                Case ModeloImpressora.PririroUsb '========================================================== Pririro - Ok

                    iStringTipoPagamento = ValorRecibo
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_RecebimentoNaoFiscal(IndiceTotalizadorNaoFiscal, iStringTipoPagamento, FormaPagamento)

                    ' This model returns the cupom number in seven characters. CInt followed by
                    ' CStr drops padding and leading zeros, so "0001234" becomes "1234".
                    iStringNumeroCupom = Space(7)
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_NumeroCupom(iStringNumeroCupom)

                    iStringNumeroCupom = CStr(CInt(iStringNumeroCupom))

                    frm_Principal.Grava_Demais_Documentos("CN", FormaPagamento, ValorRecibo, False, "", "", FormaPagamento, "")
                    Dim sNUMERO_RELATORIO As String = "0"
                    ' Resolves the report number registered under "REL. GERENCIAL"; the default
                    ' "0" is overwritten by the lookup.
                    sNUMERO_RELATORIO = Get_Relatorio("REL. GERENCIAL")
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_AbreRelatorioGerencialMFD(sNUMERO_RELATORIO)
                    If Variaveis.iRetorno <> 1 Then Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Recibo Titulo - Pririro_FI_AbreRelatorioGerencialMFD", False)

                    iStringTipoPagamento = sbMensagem.ToString
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_RelatorioGerencial(iStringTipoPagamento)
                    iStringTipoPagamento = sMensagem.ToString
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_RelatorioGerencial(iStringTipoPagamento)
                    If Variaveis.iRetorno <> 1 Then Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Recibo Titulo - Pririro_FI_RelatorioGerencial", False)

                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_FechaRelatorioGerencial
                    If Variaveis.iRetorno <> 1 Then Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Recibo Titulo - Pririro_FI_FechaRelatorioGerencial", False)

                    frm_Principal.Grava_Demais_Documentos("RG", FormaPagamento, ValorRecibo, False, "", "", "", "")

            End Select

        Catch ex As Exception
            ' Reports the exception with the current method's name and does not rethrow, so
            ' callers keep going.
            Trata_Erros($"{ex.Message}{vbCrLf}Natureza do Evento: {System.Reflection.MethodInfo.GetCurrentMethod.Name}", Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Validates the form, then prints one receipt per title. In collective mode that is one per
    ''' marked grid row; otherwise it is one for the single settled title. The form then closes with
    ''' DialogResult.OK.
    ''' </summary>
    Private Sub EmitirComprovantesNaoFiscal()

        Try

            ' Model codes 4 and 8 are refused before any other check.
            If Mivorio.Tools.Funcoes.Contains(Variaveis.Codigo_Modelo_Impressora, {4L, 8L}) Then
                MsgBox("Função não disponível para este modelo de ECF!",
                       MsgBoxStyle.Exclamation,
                       My.Application.Info.Title)
                Exit Sub
            End If

            ' A payment value of zero, or one that cannot be read, blocks emission and returns
            ' focus to the field.
            If ToDouble(txt_VlPagamento.Text, 0) <= 0 Then
                Me.Cursor = Cursors.Default
                MsgBox($"O Valor do Pagamento não foi informado!{vbCrLf}É necessário informar o Valor do Pagamento para emissão do recibo.",
                        MsgBoxStyle.Exclamation,
                        My.Application.Info.Title)
                txt_VlPagamento.Focus()
                Exit Sub
            End If

            ' Receiving less than the payment value is allowed only after an explicit Yes. The
            ' default button is No.
            If ToDouble(txt_VlPagamento.Text, 0) > ToDouble(txt_VlRecebido.Text, 0) Then
                If MsgBox($"O valor recebido é inferior ao valor dos títulos baixados!{vbCrLf}Confirma a emissão do comprovante?",
                        MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2,
                        My.Application.Info.Title) <> MsgBoxResult.Yes Then
                    Exit Sub
                End If
            End If

            ' Builds the totalizer argument. For the Daruma model it is the text from position 5
            ' onward, for example "02 - RECEBIMENTO" gives "RECEBIMENTO". For other models it is
            ' the first two characters, giving "02".
            Dim TipoPagamento As String = IIf(Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.Daruma,
                                              Mid$(cmb_Tipo_Pagamento.Text, 5, Len(cmb_Tipo_Pagamento.Text)),
                                              Mid$(cmb_Tipo_Pagamento.Text, 1, 2))

            ' The payment-type selection is required only for these model codes. Other models may
            ' go on with an empty TipoPagamento.
            If Mivorio.Tools.Funcoes.Contains(Variaveis.Codigo_Modelo_Impressora, {1L, 3L, 4L, 5L, 6L, 7L, 8L, 10L}) Then
                If TipoPagamento.Equals("") Then
                    MsgBox($"O Tipo de Pagamento não foi informado!{vbCrLf}É necessário informar o Tipo de Pagamento para emissão do recibo.",
                            MsgBoxStyle.Exclamation,
                            My.Application.Info.Title)
                    cmb_Tipo_Pagamento.Focus()
                    Exit Sub
                End If
            End If

            If cmb_FormaPagamento.Text.Equals("") Then
                MsgBox($"A Forma de Pagamento não foi informada!{vbCrLf}É necessário informar a Forma de Pagamento para emissão do recibo.",
                        MsgBoxStyle.Exclamation,
                        My.Application.Info.Title)
                cmb_FormaPagamento.Focus()
                Exit Sub
            End If

            ' DoEvents lets the status text repaint before the printer calls block the UI thread.
            frm_Principal.st_Status.Text = "Aguarde... Gerando Comprovante não Fiscal."
            Application.DoEvents()

            ' The collective-settlement group being visible on the parent form decides which
            ' source feeds the receipts.
            If frm_Financeiro_Baixa_Titulos.gb_BaixaColetiva.Visible Then

                ' A row is printed only when X_BAIXAR is non-null and equals 1. Each such row
                ' produces its own printed receipt.
                For i = 0 To frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Rows.Count - 1
                    If Not IsDBNull(frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Rows(i).Cells("X_BAIXAR").Value) Then
                        If frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Rows(i).Cells("X_BAIXAR").Value = 1 Then
                            Dim recibo As New ReciboPagamentoTitulo
                            ' Per-row value is VL_SALDO + VL_JUROS_MENSAL + VL_MULTA_MENSAL. For
                            ' example, a balance of 100, interest of 2 and a fine of 1 prints
                            ' 103.00.
                            Dim JurosMulta As Double = CDbl(frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Rows(i).Cells("VL_JUROS_MENSAL").Value) + CDbl(frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Rows(i).Cells("VL_MULTA_MENSAL").Value)
                            Dim ValorDocumento As Double = frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Rows(i).Cells("VL_SALDO").Value
                            recibo.DataVencimento = frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Rows(i).Cells("DT_VENCIMENTO").Value
                            recibo.NomeEntidade = frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Rows(i).Cells("DS_CLIENTE").Value
                            recibo.NumeroDocumento = frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Rows(i).Cells("NR_DOCUMENTO").Value
                            recibo.NumeroParcela = frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Rows(i).Cells("NR_PARCELA").Value
                            recibo.UF = frm_Principal.st_UF.Text
                            recibo.ValorParcela = Format(ValorDocumento + JurosMulta, "Standard")
                            ImprimirComprovanteNaoFiscal(recibo, TipoPagamento)

                        End If
                    End If
                Next i

            Else

                ' Single-title mode reads its values from the open settlement form, not from the
                ' grid.
                Dim recibo As New ReciboPagamentoTitulo
                Dim Desconto As Double = ToDouble(frm_Financeiro_Baixa_Titulos_Baixa.txt_VlDesconto.Text, 0)
                Dim JurosMulta As Double = ToDouble(frm_Financeiro_Baixa_Titulos_Baixa.txt_VlJuros.Text, 0)
                Dim ValorRecebido As Double = ToDouble(frm_Financeiro_Baixa_Titulos_Baixa.txt_VlRecebido.Text, 0)
                recibo.DataVencimento = frm_Financeiro_Baixa_Titulos_Baixa.ed_DtVencimento.Text
                recibo.NomeEntidade = frm_Financeiro_Baixa_Titulos_Baixa.lbl_Entidade.Text
                recibo.NumeroDocumento = frm_Financeiro_Baixa_Titulos_Baixa.ed_Documento.Text
                recibo.NumeroParcela = frm_Financeiro_Baixa_Titulos_Baixa.ed_NrParcela.Text
                recibo.UF = frm_Principal.st_UF.Text
                ' Receipt value is received + interest − discount. For example, 100 received, 5
                ' interest and 2 discount prints 103.00.
                recibo.ValorParcela = Format(ValorRecebido + JurosMulta - Desconto, "Standard")
                ImprimirComprovanteNaoFiscal(recibo, TipoPagamento)

            End If

            ' The cleanup and the OK result run only when no exception reached this method's
            ' Catch.
            Me.Cursor = Cursors.Default
            Loading_Fim()
            frm_Principal.st_Status.Text = "Pronto."
            Application.DoEvents()
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception
            Trata_Erros($"{ex.Message}{vbCrLf}Natureza do Evento: {System.Reflection.MethodInfo.GetCurrentMethod.Name}", Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Printing runs only from this button. Closing the form any other way issues no receipt.
    ''' </summary>
    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click
        EmitirComprovantesNaoFiscal()
    End Sub

    ''' <summary>
    ''' Fills the totalizer combo for the active printer model, checks that at least one usable
    ''' totalizer exists, shows the title summary and loads the payment forms. Any exception is
    ''' reported and leaves the form partly filled.
    ''' </summary>
    Private Sub frm_Financeiro_Baixa_Titulos_Baixa_Documento_Nao_Fiscal_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            Carrega_Configuracoes_Formulario(Me)

            ' The change label stays hidden until txt_VlRecebido is validated with a value above
            ' the payment.
            lbl_Troco.Visible = False

            ' Each model case adds entries to cmb_Tipo_Pagamento as "NN - description".
            ' EmitirComprovantesNaoFiscal later cuts these by position, so the two-digit prefix
            ' and the " - " separator must be kept.
            Select Case Variaveis.Codigo_Modelo_Impressora

                Case ModeloImpressora.Pririro '========================================================= FS345 - OK

                    ' Creates the printer object that ImprimirComprovanteNaoFiscal uses for this
                    ' model. The totalizers come with their own indexes, which are formatted to
                    ' two digits.
                    ImpressoraECF = Pririro.Fiscal.ECF.ImpressoraFiscal.Construir()
                    Dim TotalizadorNaoSujeitoICMS As Pririro.Fiscal.ECF.Informacoes.TotalizadoresNaoSujeitosICMS = ImpressoraECF.Informacao.TotalizadoresNaoSujeitosICMS
                    Dim Totalizador As Integer
                    For Totalizador = 0 To TotalizadorNaoSujeitoICMS.Count - 1

                        'Só adiciona ao Combo, se não conter a palavra "SUPRIMENTO" ou "SANGRIA"
                        If TotalizadorNaoSujeitoICMS(Totalizador).Descricao.ToUpper.IndexOf("SUPRIMENTO") < 0 And TotalizadorNaoSujeitoICMS(Totalizador).Descricao.ToUpper.IndexOf("SANGRIA") < 0 Then
                            cmb_Tipo_Pagamento.Items.Add(Format(TotalizadorNaoSujeitoICMS(Totalizador).Indice, "00") & " - " & TotalizadorNaoSujeitoICMS(Totalizador).Descricao)
                        End If

                    Next

                Case ModeloImpressora.Daruma '========================================================= Daruma - Ok

                    ' Preallocated 360-character buffer for the non-fiscal totalizer list.
                    Dim sCNF As String = Space(360)
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.rLerCNF_ECF_Daruma(sCNF)
                    ' On a read failure the error is shown and Load returns early. That also skips
                    ' the empty-combo check and the summary below.
                    If Variaveis.iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno) : Exit Sub
                    Dim TotalizadoresNaoFiscais() As String = Split(sCNF, ",")
                    ' The list is split on ";", which replaces the result of the "," split on the
                    ' line before. Each entry's position plus one becomes its two-digit index, so
                    ' the first entry is "01".
                    TotalizadoresNaoFiscais = Split(sCNF, ";")
                    For TotalizadorNaoFiscal As Integer = 0 To TotalizadoresNaoFiscais.Count - 1

                        'Só adiciona ao Combo, se não conter a palavra "SUPRIMENTO" ou "SANGRIA"
                        If TotalizadoresNaoFiscais(TotalizadorNaoFiscal).ToString.ToUpper.IndexOf("SUPRIMENTO") < 0 And TotalizadoresNaoFiscais(TotalizadorNaoFiscal).ToString.ToUpper.IndexOf("SANGRIA") < 0 Then
                            cmb_Tipo_Pagamento.Items.Add(Format(TotalizadorNaoFiscal + 1, "00") & " - " & Trim(TotalizadoresNaoFiscais(TotalizadorNaoFiscal).ToString))
                        End If

                    Next

                ' Queries the printer one code at a time, from 0 through 14, 15 queries in all.
                ' Each query clears the parameters before reading.
                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet '========================================================= B2000 / FS2000 - Ok

                    Dim sNUMERO_CUPOM As String = "", nCodNaoFiscal As Long = 0
                    Do
                        Urano_ECF.FiscNet_Limpa_Parametros()
                        Urano_ECF.FiscNet_Obtem_Retornos(sNUMERO_CUPOM,
                                                   "Recibo Titulo",
                                                   "LeNaoFiscal",
                                                   "CodNaoFiscal",
                                                   nCodNaoFiscal,
                                                   4,
                                                   True)
                        ' A blank reply means no totalizer at that code, and it is skipped.
                        If Trim(sNUMERO_CUPOM).Equals("") = False Then
                            ' The reply is split on "=". Element 1, with " DescricaoNaoFiscal"
                            ' removed, is the index and is formatted to two digits. Element 2,
                            ' with " NomeNaoFiscal" removed, is the displayed name.
                            Dim nomeNaoFiscal As String() = Split(sNUMERO_CUPOM, "=")
                            'Só adiciona ao Combo, se não conter a palavra "SUPRIMENTO" ou "SANGRIA"
                            If Replace(nomeNaoFiscal(2).ToString, " NomeNaoFiscal", "").ToUpper.IndexOf("SUPRIMENTO") < 0 And nomeNaoFiscal(2).ToString.ToUpper.IndexOf("SANGRIA") < 0 Then
                                cmb_Tipo_Pagamento.Items.Add(Format(CDbl(Replace(nomeNaoFiscal(1).ToString, " DescricaoNaoFiscal", "")), "00") & " - " & Replace(nomeNaoFiscal(2).ToString, " NomeNaoFiscal", ""))
                            End If
                        End If
                        '14 - Não fiscais.
                        nCodNaoFiscal += 1
                    Loop While nCodNaoFiscal <= 14

                ' The table is read as fixed-width records. At each step the method takes 17
                ' characters, where the first two are the index and the rest is the description,
                ' then moves the pointer 34 characters forward.
                Case ModeloImpressora.Epson '========================================================= EPSON - Ok

                    Dim sSCRO_Epson As String = Space(681)
                    Variaveis.iRetorno = EPSON_Obter_Tabela_NaoFiscais(sSCRO_Epson)
                    If Variaveis.iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Recibo Titulo - EPSON_Obter_Tabela_NaoFiscais") : Exit Sub

                    Dim iPointer As Long = 1
                    Dim sDescricaoNaoFiscal As String = String.Empty
                    ' The loop runs once per buffer character. Once the pointer passes the end of
                    ' the buffer, Mid$ yields an empty string and the description check skips it.
                    For i As Long = 1 To Len(sSCRO_Epson)

                        sDescricaoNaoFiscal = Trim(Mid$(sSCRO_Epson, iPointer, 17))
                        iPointer += 34

                        'Só adiciona ao Combo, se não conter a palavra "SUPRIMENTO" ou "SANGRIA"
                        If Mid$(sDescricaoNaoFiscal.ToString, 3, Len(sDescricaoNaoFiscal)) <> "" Then
                            ' This model also excludes "FUNDO DE TROCO" entries, in addition to
                            ' supply and withdrawal.
                            If Mid$(sDescricaoNaoFiscal.ToString, 3, Len(sDescricaoNaoFiscal)).ToUpper.IndexOf("SUPRIMENTO") < 0 And Mid$(sDescricaoNaoFiscal.ToString, 3, Len(sDescricaoNaoFiscal)).ToUpper.IndexOf("SANGRIA") < 0 And Mid$(sDescricaoNaoFiscal.ToString, 3, Len(sDescricaoNaoFiscal)).ToUpper.IndexOf("FUNDO DE TROCO") < 0 Then
                                cmb_Tipo_Pagamento.Items.Add(Format(CDbl(Mid$(sDescricaoNaoFiscal.ToString, 1, 2)), "00") & " - " & Mid$(sDescricaoNaoFiscal.ToString, 3, Len(sDescricaoNaoFiscal)))
                            End If
                        End If

                    Next

                ' The three remaining models return a comma-separated list of totalizers. Each
                ' entry's position plus one becomes its two-digit index.
                Case ModeloImpressora.ElginX5 '========================================================= Elgin - Ok

                    Dim sRetorno As String = Space(179)
                    ' Preallocated 179-character buffer for the totalizer list. A failure is
                    ' reported and Load returns early.
                    Variaveis.iRetorno = Elgin_ECF.Elgin_VerificaTotalizadoresNaoFiscais(sRetorno)
                    If Variaveis.iRetorno <> 1 Then Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Recibo Titulo - Elgin_VerificaTotalizadoresNaoFiscais") : Exit Sub
                    Dim TotalizadoresNaoFiscais() As String = Split(sRetorno, ",")
                    For TotalizadorNaoFiscal As Integer = 0 To TotalizadoresNaoFiscais.Count - 1

                        'Só adiciona ao Combo, se não conter a palavra "SUPRIMENTO" ou "SANGRIA"
                        If TotalizadoresNaoFiscais(TotalizadorNaoFiscal).ToString.ToUpper.IndexOf("SUPRIMENTO") < 0 And TotalizadoresNaoFiscais(TotalizadorNaoFiscal).ToString.ToUpper.IndexOf("SANGRIA") < 0 Then
                            cmb_Tipo_Pagamento.Items.Add(Format(TotalizadorNaoFiscal + 1, "00") & " - " & TotalizadoresNaoFiscais(TotalizadorNaoFiscal).ToString)
                        End If

                    Next

                ' Same comma-list parsing through the ECF_ECF wrapper.
                Case ModeloImpressora.Sweda '========================================================= ECF - Ok

                    Dim sRetorno As String = Space(179)
                    Variaveis.iRetorno = ECF_ECF.ECF_VerificaTotalizadoresNaoFiscais(sRetorno)
                    If Variaveis.iRetorno <> 1 Then ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Recibo Titulo - ECF_VerificaTotalizadoresNaoFiscais") : Exit Sub
                    Dim TotalizadoresNaoFiscais() As String = Split(sRetorno, ",")
                    For TotalizadorNaoFiscal As Integer = 0 To TotalizadoresNaoFiscais.Count - 1

                        'Só adiciona ao Combo, se não conter a palavra "SUPRIMENTO" ou "SANGRIA"
                        If TotalizadoresNaoFiscais(TotalizadorNaoFiscal).ToString.ToUpper.IndexOf("SUPRIMENTO") < 0 And TotalizadoresNaoFiscais(TotalizadorNaoFiscal).ToString.ToUpper.IndexOf("SANGRIA") < 0 Then
                            cmb_Tipo_Pagamento.Items.Add(Format(TotalizadorNaoFiscal + 1, "00") & " - " & TotalizadoresNaoFiscais(TotalizadorNaoFiscal).ToString)
                        End If

                    Next

                ' Same comma-list parsing through the Pririro library, with errors reported using
                ' False as the second argument.
                Case ModeloImpressora.PririroUsb '========================================================= Pririro - Ok

                    Dim sRetorno As String = Space(179)
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_VerificaTotalizadoresNaoFiscais(sRetorno)
                    If Variaveis.iRetorno <> 1 Then Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Recibo Titulo - Elgin_VerificaTotalizadoresNaoFiscais", False) : Exit Sub
                    Dim TotalizadoresNaoFiscais() As String = Split(sRetorno, ",")
                    For TotalizadorNaoFiscal As Integer = 0 To TotalizadoresNaoFiscais.Count - 1

                        'Só adiciona ao Combo, se não conter a palavra "SUPRIMENTO" ou "SANGRIA"
                        If TotalizadoresNaoFiscais(TotalizadorNaoFiscal).ToString.ToUpper.IndexOf("SUPRIMENTO") < 0 And TotalizadoresNaoFiscais(TotalizadorNaoFiscal).ToString.ToUpper.IndexOf("SANGRIA") < 0 Then
                            cmb_Tipo_Pagamento.Items.Add(Format(TotalizadorNaoFiscal + 1, "00") & " - " & TotalizadoresNaoFiscais(TotalizadorNaoFiscal).ToString)
                        End If

                    Next

            End Select

            ' For printer models that need a totalizer, an empty combo means no receipt can be
            ' registered. The user is told, and the form is disposed before it is shown.
            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb
                    If cmb_Tipo_Pagamento.Items.Count <= 0 Then
                        MsgBox($"Nenhum Totalizador Configurado Para Recebimento Não Fiscal!{vbCrLf}{vbCrLf}Verifique Os Totalizadores Não Fiscais Da ECF.",
                                    MsgBoxStyle.Exclamation,
                                    My.Application.Info.Title)
                        MyBase.Dispose()
                        Exit Sub
                    End If
            End Select

            ' The summary comes from the same source that EmitirComprovantesNaoFiscal will use to
            ' print, so the displayed total matches what gets printed.
            If frm_Financeiro_Baixa_Titulos.gb_BaixaColetiva.Visible Then

                Dim VlTotalBaixado As Double = 0
                Dim Cliente As String = ""
                Dim DtVctoMenor As String = ""
                Dim DtVctoMaior As String = ""
                Dim Documento As String = ""

                ' Counts only rows where X_BAIXAR equals 1, the same rule the print loop applies.
                For i = 0 To frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.RowCount - 1
                    If Not IsDBNull(frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Rows(i).Cells("X_BAIXAR").Value) Then
                        If frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Rows(i).Cells("X_BAIXAR").Value = 1 Then
                            'Informações Para Impressão
                            If Cliente.Equals("") Then
                                ' The first marked row sets the customer. Any later row with a
                                ' different name turns it into "MÚLTIPLOS VALORES".
                                Cliente = frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Rows(i).Cells("DS_CLIENTE").Value.ToString
                            ElseIf Not Cliente.Equals(frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Rows(i).Cells("DS_CLIENTE").Value.ToString) Then
                                Cliente = "MÚLTIPLOS VALORES"
                            End If
                            ' Tracks the earliest and latest due dates, comparing them as dates
                            ' but storing them as the cell text.
                            If DtVctoMenor.Equals("") OrElse CDate(frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Rows(i).Cells("DT_VENCIMENTO").Value) < CDate(DtVctoMenor) Then
                                DtVctoMenor = frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Rows(i).Cells("DT_VENCIMENTO").Value
                            End If
                            If DtVctoMaior.Equals("") OrElse CDate(frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Rows(i).Cells("DT_VENCIMENTO").Value) > CDate(DtVctoMaior) Then
                                DtVctoMaior = frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Rows(i).Cells("DT_VENCIMENTO").Value
                            End If
                            ' Rows with a blank document number are ignored when building the
                            ' document summary.
                            If Not frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Rows(i).Cells("NR_DOCUMENTO").Value.ToString.Equals("") Then
                                If Documento.Equals("") Then
                                    Documento = frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Rows(i).Cells("NR_DOCUMENTO").Value.ToString
                                ElseIf Not Documento.Equals(frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Rows(i).Cells("NR_DOCUMENTO").Value.ToString) Then
                                    Documento = "MÚLTIPLOS VALORES"
                                End If
                            End If
                            ' The total sums balance, interest and fine over the marked rows,
                            ' matching the per-row receipt values.
                            VlTotalBaixado += CDbl(frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Rows(i).Cells("VL_JUROS_MENSAL").Value) + CDbl(frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Rows(i).Cells("VL_MULTA_MENSAL").Value) + CDbl(frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.Rows(i).Cells("VL_SALDO").Value)
                        End If
                    End If
                Next i

                lbl_Cliente.Text = Cliente
                ' A single date is shown when the earliest and latest are equal; otherwise
                ' "earliest À latest" is shown.
                lbl_DtVencimento.Text = IIf(DtVctoMenor.Equals(DtVctoMaior), DtVctoMenor, $"{DtVctoMenor} À {DtVctoMaior}")
                lbl_ID.Text = Documento
                txt_VlPagamento.Text = Format(VlTotalBaixado, "Standard")

            Else

                lbl_Cliente.Text = frm_Financeiro_Baixa_Titulos_Baixa.lbl_Entidade.Text
                lbl_DtVencimento.Text = frm_Financeiro_Baixa_Titulos_Baixa.ed_DtVencimento.Text
                lbl_ID.Text = frm_Financeiro_Baixa_Titulos_Baixa.ed_Documento.Text
                ' Single mode shows received + interest − discount. CDbl throws on a blank or
                ' non-numeric field, which sends Load into its Catch.
                txt_VlPagamento.Text = CDbl(frm_Financeiro_Baixa_Titulos_Baixa.txt_VlRecebido.Text) + CDbl(frm_Financeiro_Baixa_Titulos_Baixa.txt_VlJuros.Text) - CDbl(frm_Financeiro_Baixa_Titulos_Baixa.txt_VlDesconto.Text)

            End If

            ' Fills the payment-form combo with "code - name" entries, the format
            ' ImprimirComprovanteNaoFiscal splits on " - ".
            Call frm_Principal.Carrega_Formas_Pagamento(cmb_FormaPagamento, 2)

        Catch ex As Exception
            Trata_Erros($"{ex.Message}{vbCrLf}Natureza do Evento: {System.Reflection.MethodInfo.GetCurrentMethod.Name}", Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        ' The titles are already settled when this form opens. Cancelling skips only the receipt,
        ' and the caller receives DialogResult.Cancel.
        If MsgBox($"Atenção, os títulos já foram baixados, será cancelada somente a emissão do comprovante.{vbCrLf}Caso seja necessário, os comprovantes terão que ser impressos individualmente!{vbCrLf}Confirma o cancelamento da impressão?",
               MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2,
               My.Application.Info.Title) = MsgBoxResult.Yes Then
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' ComFocus and SemFocus show and clear the field hint when focus enters and leaves each
    ''' control.
    ''' </summary>
    Private Sub cmb_Tipo_Pagamento_GotFocus(sender As Object, e As EventArgs) Handles cmb_Tipo_Pagamento.GotFocus
        ComFocus(cmb_Tipo_Pagamento, "Tipo Do Pagamento.", 0)
    End Sub

    Private Sub cmb_Tipo_Pagamento_LostFocus(sender As Object, e As EventArgs) Handles cmb_Tipo_Pagamento.LostFocus
        SemFocus(cmb_Tipo_Pagamento, 1)
    End Sub

    Private Sub cmb_FormaPagamento_GotFocus(sender As Object, e As EventArgs) Handles cmb_FormaPagamento.GotFocus
        ComFocus(cmb_FormaPagamento, "Forma Do Pagamento.", 0)
    End Sub

    Private Sub cmb_FormaPagamento_LostFocus(sender As Object, e As EventArgs) Handles cmb_FormaPagamento.LostFocus
        SemFocus(cmb_FormaPagamento, 1)
    End Sub

    Private Sub txt_VlRecebido_GotFocus(sender As Object, e As EventArgs) Handles txt_VlRecebido.GotFocus
        ComFocus(txt_VlRecebido, "Valor Recebido do Pagamento.", 0)
    End Sub

    Private Sub txt_VlRecebido_LostFocus(sender As Object, e As EventArgs) Handles txt_VlRecebido.LostFocus
        SemFocus(txt_VlRecebido, 1)
    End Sub

    ''' <summary>
    ''' Limits input to digits, backspace and the comma decimal separator. Enter is turned into a
    ''' Tab, so it moves to the next control.
    ''' </summary>
    Private Sub txt_VlRecebido_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlRecebido.KeyPress

        If e.KeyChar = ChrW(Keys.Enter) Then
            SendKeys.Send("{TAB}")
            Exit Sub
        End If

        Select Case e.KeyChar

            Case "0"c To "9"c : e.Handled = False
            Case ChrW(Keys.Back) : e.Handled = False
            Case ","c : e.Handled = False
            Case Else : e.Handled = True

        End Select

    End Sub

    ''' <summary>
    ''' Shows the change when the received amount is above the payment. For example, 100,00 received
    ''' against 85,50 shows 14,50 in currency format. Otherwise the label is hidden.
    ''' </summary>
    Private Sub txt_VlRecebido_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_VlRecebido.Validating

        If ToDecimal(txt_VlRecebido.Text, 0D) > ToDecimal(txt_VlPagamento.Text, 0D) Then
            Dim Troco As Decimal = ToDecimal(txt_VlRecebido.Text, 0D) - ToDecimal(txt_VlPagamento.Text, 0D)
            lbl_Troco.Text = $"Troco :  {Troco.ToString("C")}"
            lbl_Troco.Visible = True
        Else
            lbl_Troco.Visible = False
        End If

        ' A non-numeric entry is reset to 0 before the field is rewritten in "Standard" format.
        If Not IsNumeric(txt_VlRecebido.Text) Then txt_VlRecebido.Text = 0
        txt_VlRecebido.Text = Format(txt_VlRecebido.Text, "Standard")

    End Sub

End Class

' Runs the till operations of a point-of-sale cash window on a fiscal printer: a withdrawal, a
' withdrawal followed by a Z reduction, a float top-up, or an X reading that can also issue a
' top-up. Load reads the printer row's accounting and report flags and creates the finance
' repository. Confirm normalises the amount through Formata_Campos, checks the printer, looks up
' account codes, drives the model-specific printer calls, writes the accounting rows and the
' document record, and may print a report through Imprime_Relatorio_Sangria_Suprimento. The
' Enabled state of both buttons doubles as the lock that FormClosing honours.
Imports System.Text
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.DBO
Imports Pririro.Fiscal.ECF

''' <summary>
''' Cash-register window chosen by Tag: "SANGRIA" is a withdrawal and "FECHAMENTO" is a withdrawal
''' followed by a Z reduction. "SUPRIMENTO" is a float top-up, and any other Tag is the X reading.
''' Tag is only read in this class, so the caller must set it before showing the window.
''' </summary>
Public Class frm_Sangria_Suprimento
    Dim Codigo_Conta_Sangria_CTB As String = String.Empty
    ''' <summary>
    ''' Filled from TBL_PDV_IMPRESSORAS just before a withdrawal is posted. Both codes must be
    ''' numeric or the withdrawal stops before printing.
    ''' </summary>
    Dim Codigo_Conta_Corrente_Sangria As String = String.Empty
    ''' <summary>
    ''' Filled from CD_HISTORICO_SANGRIA of the printer row by the SANGRIA and FECHAMENTO branches,
    ''' then concatenated unquoted into CD_HISTORICO of the withdrawal transfer insert. As a class
    ''' field it lives only as long as this window, and each confirmation with X_Contabiliza_Sangria
    ''' on reads it again before anything is printed.
    ''' </summary>
    Dim Codigo_Hitorico_Sangria As String = String.Empty
    ''' <summary>
    ''' These defaults are replaced in Load from the printer row.
    ''' </summary>
    Dim X_Contabiliza_Sangria As Boolean = True
    ''' <summary>
    ''' Decides three things: whether the SUPRIMENTO branch reads and checks the top-up account
    ''' codes, whether the X-reading branch reads them and writes its daily entry, and whether the
    ''' observation box is shown for SUPRIMENTO and for a Tag of Nothing. Load assigns it from the
    ''' X_CONTABILIZA_SUPRIMENTO column of the printer row.
    ''' </summary>
    Dim X_Contabiliza_Suprimento As Boolean = True
    ''' <summary>
    ''' Read only in the SUPRIMENTO branch, where True prints report type 1 with the typed amount.
    ''' The top-up issued together with an X reading ignores it and follows
    ''' X_Imprime_Relatorio_Sangria, which prints report type 0 instead.
    ''' </summary>
    Dim X_Imprime_Relatorio_Suprimento As Boolean = False
    ''' <summary>
    ''' Controls report type 0 in both withdrawal branches and after an X-reading top-up. In the two
    ''' withdrawal branches it also decides whether the zero-totals question is asked at all, so
    ''' with it False the daily documents are never deleted from this window.
    ''' </summary>
    Dim X_Imprime_Relatorio_Sangria As Boolean = False
    ''' <summary>
    ''' Set only when the operator answers Yes to the zero-totals question, and read at the end of
    ''' report type 0. It is never reset, because every completed path disposes the window.
    ''' </summary>
    Dim X_Zerar_Movimento_Diario As Boolean = False
    ''' <summary>
    ''' Created near the end of Load. btn_Confirmar_Click uses it to read the open till before any
    ''' printer work.
    ''' </summary>
    Private _financeiroRepositorio As Repositorio.Financeiro.FinanceiroRepositorio

    ''' <summary>
    ''' Any text that IsNumeric rejects, including an empty box, becomes 0. The rest is rewritten
    ''' with the "Standard" format: group separators and exactly two decimals in the current
    ''' culture. Under a comma-decimal culture, "1234,5" becomes "1.234,50". Errors are reported
    ''' through Trata_Erros, not thrown.
    ''' </summary>
    Private Sub Formata_Campos()
        Try
            ' The main window's status bar shows this text while formatting. Formata_Campos runs
            ' from Load, from the amount box's Validating event and at the start of Confirm, so
            ' the text can appear briefly at each of those moments.
            frm_Principal.st_Status.Text = "Aguarde... Formatando Campos."
            If Not IsNumeric(txt_Valor.Text) Then
                ' Assigning the Integer 0 to the String Text property stores "0", so the Format
                ' call below always receives numeric text and never raises a conversion error for
                ' a blank or alphabetic box.
                txt_Valor.Text = 0
            End If

            ' The separators in the result follow the current culture, for example "1,234.50"
            ' under a dot-decimal culture. The cents conversions in the printer branches remove
            ' both separators, so they yield "123450" in either culture, as long as exactly two
            ' decimals are present.
            txt_Valor.Text = Format(txt_Valor.Text, "Standard")

            ' Reached only when no exception occurred. After a failure the Catch reports the error
            ' and the waiting text stays in the status bar until another step rewrites it.
            frm_Principal.st_Status.Text = "Pronto."
        Catch Exc As Exception
            ' Each handler in this class builds its error text the same way: the exception
            ' message, a new line and the running method's name taken from reflection, here
            ' Formata_Campos. Trata_Erros also receives the form name, so the report identifies
            ' both the window and the method.
            Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' One confirmation performs the whole operation chosen by Tag: printer pre-checks,
    ''' configuration lookups, the printer command, the accounting insert, the document record and
    ''' the optional report. Failures exit early, and completed paths dispose the window.
    ''' </summary>
    Private Sub btn_Confirmar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Confirmar.Click
        ' Everything from formatting to the final status text runs inside this Try. An exception
        ' at any point lands in the Catch at the end of the method, which reports it, restores the
        ' buttons and disposes the window; prints, inserts or balance updates completed before the
        ' exception stay as they are, because nothing here reverses them.
        Try
            ' Document number that ends up in NR_DOCUMENTO of the accounting rows. It is a String
            ' but is also used as the output buffer of the native number calls, which is why
            ' several branches assign a run of spaces to it just before calling them: the call
            ' writes its digits into that reserved space.
            Dim Cupom As String = String.Empty

            ' Normalises the amount before anything reads it. Non-numeric text becomes zero and
            ' the rest becomes "Standard" text with exactly two decimals. The separator stripping
            ' in the printer branches depends on those two decimals being present.
            Formata_Campos()

            ' Disabling both buttons also locks the window against closing (see FormClosing).
            ' Early exits below re-enable them before Exit Sub, so the operator can retry or
            ' cancel.
            btn_Confirmar.Enabled = False
            btn_Cancelar.Enabled = False

            ' Nullable code of the operator's open till, read once before any printer work. The
            ' transfer inserts write NULL into CD_CAIXA when it has no value.
            Dim caixaEmAberto = _financeiroRepositorio.ObterCodigoCaixaEmAberto(Codigo_Usuario)
            ' Cupom is a String. It holds "0" until a branch below replaces it, and NR_DOCUMENTO
            ' receives "0" for any model whose branches report no number.
            Cupom = 0
            ' Amount with both separators stripped, used only by the models whose native calls
            ' take integer cents. It is assigned inside each such case right before use, so its
            ' empty initial value is never sent to a printer.
            Dim ValorNumerico As String = String.Empty

            ' Pre-checks by printer model, run before anything is printed or posted. An open
            ' fiscal coupon, an out-of-paper state or a failed status read stops the operation
            ' here. Models with no case in this Select skip the checks entirely.
            Select Case Codigo_Modelo_Impressora
                ' This group is driven through the shared ImpressoraECF object rather than numeric
                ' return codes, so its checks read state properties and need no message helper.
                ' VerificarEstado is read afresh for each test, and the open-coupon refusal comes
                ' before the paper test, so a printer with both problems reports the open coupon
                ' first.
                Case Impressora_ECF.Pririro_MP20FI_II, Impressora_ECF.Pririro_MP20FI_II_TH, Impressora_ECF.BemaMP25FIV, Impressora_ECF.BemaMP25FIV_TH
                    If ImpressoraECF.VerificarEstado.CupomFiscalAberto Then
                        MsgBox("Cupom Fiscal Aberto! Procedimento não pode Continuar", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        btn_Confirmar.Enabled = True
                        btn_Cancelar.Enabled = True
                        Exit Sub
                    End If

                    ' FimDePapel is the only status value that refuses here; any other state lets
                    ' the operation continue to the account lookups and the print.
                    If ImpressoraECF.VerificarEstado.Status = Pririro.Fiscal.ECF.PossiveisEstados.FimDePapel Then
                        MsgBox("Impressora sem Papel. Recarregue a Bobina!", MsgBoxStyle.Critical, My.Application.Info.Title)
                        btn_Confirmar.Enabled = True
                        btn_Cancelar.Enabled = True
                        Exit Sub
                    End If
                    ' Number read before the operation. The branch below replaces it once the
                    ' withdrawal or top-up is printed.
                    Cupom = ImpressoraECF.Informacao.NumeroCupom

                ' For this group a native call signals success with 1. Failures go to the
                ' framework message helper, whose Boolean result decides whether the operation
                ' stops where it is tested: False ends the confirmation with the buttons restored,
                ' and True lets it continue despite the failure.
                Case Impressora_ECF.Daruma_ECF_01,
                    Impressora_ECF.Daruma_ECF_02,
                    Impressora_ECF.Daruma_ECF_01,
                    Impressora_ECF.Daruma_ECF_02,
                    Impressora_ECF.Daruma_ECF_01,
                    Impressora_ECF.Daruma_ECF_02

                    ' The status call writes into this two-character buffer. Val reads only
                    ' leading digits, so "1 " still counts as an open coupon.
                    Dim Buffer As String = Space(2)
                    ' The second argument is passed as Nothing and only Buffer is read afterwards.
                    ' The return code of this call is shown to the operator but never stops the
                    ' operation, so the open-coupon test below always runs; if nothing was written
                    ' the buffer is still two spaces, which Val reads as 0, and no refusal
                    ' follows.
                    iRetorno = rCFVerificarStatus_ECF_Daruma(Buffer, Nothing)
                    If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)

                    If CStr(Val(Buffer)) = "1" Then
                        MsgBox("Cupom Fiscal Aberto! Função Administrativa TEF não pode Prosseguir.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        btn_Confirmar.Enabled = True
                        btn_Cancelar.Enabled = True
                        Exit Sub
                    End If

                    ' Checks that the printer answers. Unlike the status call above, a failure
                    ' here can stop the operation: the buttons come back and the handler exits
                    ' when the message helper returns False.
                    iRetorno = rVerificarImpressoraLigada_ECF_Daruma()
                    If iRetorno <> 1 Then
                        If Not DarumaFramework_Mostrar_Retorno_ECF(iRetorno) Then
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Exit Sub
                        End If
                    End If

                    ' Six-character buffer for the coupon number to be written into.
                    Cupom = Space(06)
                    ' Retorno is a String built from the Integer 26 by implicit conversion, so the
                    ' call receives the text "26" as its first argument and writes its answer into
                    ' the six-space Cupom buffer.
                    Dim Retorno As String = 26
                    iRetorno = rRetornarInformacao_ECF_Daruma(Retorno, Cupom)
                    If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)

                    If iRetorno <> 1 Then
                        If Not DarumaFramework_Mostrar_Retorno_ECF(iRetorno) Then
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Exit Sub
                        End If
                    End If

                ' This group talks to the printer through FiscNet_Obtem_Retornos and the DLLG2
                ' command calls. Their check helpers report failure by returning False, so each
                ' step is a single If Not test that restores the buttons and exits; there are no
                ' numeric codes to inspect in this branch.
                Case Impressora_ECF.Urano_ECF_V2_01,
                    Impressora_ECF.Urano_ECF_V2_02,
                    Impressora_ECF.URANO_ECF_V3_01,
                    Impressora_ECF.URANO_ECF_V3_02

                    ' Filled through the first argument of FiscNet_Obtem_Retornos, which reads the
                    ' named indicator with the LeIndicador command.
                    Dim Status As String = String.Empty
                    ' Reads the "DocumentoAberto" indicator, where "1" means a document is open. A
                    ' failed read stops the operation here.
                    If Not FiscNet_Obtem_Retornos(Status, "Suprimento/Sangria", "LeIndicador", "NomeIndicador", "DocumentoAberto", 7, True) Then
                        btn_Confirmar.Enabled = True
                        btn_Cancelar.Enabled = True
                        Exit Sub
                    End If

                    ' Compared as text: any value other than "1", including an empty string, lets
                    ' the operation continue to the account lookups.
                    If Status = "1" Then
                        MsgBox("Cupom Fiscal Aberto!.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        btn_Confirmar.Enabled = True
                        btn_Cancelar.Enabled = True
                        Exit Sub
                    End If

                Case Impressora_ECF.Epson_ECF_01, Impressora_ECF.Epson_ECF_02
                    'Verifica Cupom Fiscal Aberto
                    Dim EstadoCupom As String = Space(56)
                    ' The call fills the 56-character buffer in place. Its return code is only
                    ' reported, so the open-coupon test below runs even after a failed read, on a
                    ' buffer that may still hold only spaces and then does not match "01".
                    iRetorno = EPSON_Obter_Estado_Cupom(EstadoCupom)
                    ' In this branch a return of 0 is success, unlike the other native branches in
                    ' this method, which test for 1.
                    If iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Suprimento/Sangria - EPSON_Obter_Estado_Cupom")
                    ' The first two characters of the 56-character state buffer equal to "01" mean
                    ' an open coupon.
                    If Mid(EstadoCupom, 1, 2) = "01" Then
                        MsgBox("Cupom Fiscal Aberto!.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        btn_Confirmar.Enabled = True
                        btn_Cancelar.Enabled = True
                        Exit Sub
                    End If

                    ' The printer identification is read into a 108-character buffer. Only the
                    ' return code is used: a failure that the helper does not accept stops the
                    ' operation before anything is printed.
                    Dim Fabricante As String = Space(108)
                    iRetorno = EPSON_Obter_Dados_Impressora(Fabricante)
                    ' A non-zero return goes to the helper, and only its False result stops the
                    ' operation; True means the failure was accepted and the withdrawal or top-up
                    ' goes ahead.
                    If iRetorno <> 0 Then
                        If Not Epson_Verifica_iRetorno_Impressora("Suprimento/Sangria - EPSON_Obter_Dados_Impressora") Then
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Exit Sub
                        End If
                    End If

                ' This group and the next fill the shared variables iAck, iSt1, iSt2 and iSt3 by
                ' reference with one state call; only iSt1 is read afterwards.
                Case Impressora_ECF.Elgin_ECF_01, Impressora_ECF.Elgin_ECF_02
                    iRetorno = Elgin_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                    If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("Suprimento/Sangria - Elgin_VerificaEstadoImpressoraMFD")

                    ' A first status value of 2 is treated as an open coupon. The status call's
                    ' own failure is tested only after this check.
                    If iSt1 = 2 Then
                        MsgBox("Cupom Fiscal Aberto!.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        btn_Confirmar.Enabled = True
                        btn_Cancelar.Enabled = True
                        Exit Sub
                    End If

                    If iRetorno <> 1 Then
                        If Not Elgin_Verifica_iRetorno_Impressora("Suprimento/Sangria - Elgin_Verifica_iRetorno_Impressora") Then
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Exit Sub
                        End If
                    End If

                ' Same order as the group above: the helper first reports a failed state call,
                ' iSt1 equal to 2 then refuses, and only after that can the helper's False result
                ' stop the operation. This helper takes only a context text.
                Case Impressora_ECF.Sweda_ECF_01, Impressora_ECF.Sweda_ECF_02
                    iRetorno = ECF_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                    If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("TEF - ECF_VerificaEstadoImpressoraMFD")

                    If iSt1 = 2 Then
                        MsgBox("Cupom Fiscal Aberto! Função Administrativa TEF não pode Prosseguir.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        btn_Confirmar.Enabled = True
                        btn_Cancelar.Enabled = True
                        Exit Sub
                    End If

                    If iRetorno <> 1 Then
                        If Not Sweda_Verifica_iRetorno_Impressora("Suprimento/Sangria - ECF_VerificaEstadoImpressoraMFD") Then
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Exit Sub
                        End If
                    End If

                ' This group checks only the fiscal flags; there is no paper or power test before
                ' printing. iCupomAberto starts at 0, so if the flags call fails without writing
                ' it, the open-coupon refusal does not fire and the stopping check on iRetorno
                ' below decides.
                Case Impressora_ECF.Pririro_ECF_01, Impressora_ECF.Pririro_ECF_02 'PRIRIRO
                    Dim iCupomAberto As Integer
                    ' The flags call fills iCupomAberto, and 1 means a coupon is open.
                    iRetorno = Pririro_FI_FlagsFiscais(iCupomAberto)
                    If iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Suprimento/Sangria - Pririro_FI_FlagsFiscais", False)

                    If iCupomAberto = 1 Then
                        MsgBox("Cupom Fiscal Aberto!.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        btn_Confirmar.Enabled = True
                        btn_Cancelar.Enabled = True
                        Exit Sub
                    End If

                    ' The helper was already called once above for the same failed flags call;
                    ' here its Boolean result decides whether the confirmation stops.
                    If iRetorno <> 1 Then
                        If Not Pririro_Verifica_iRetorno_Impressora("Suprimento/Sangria - Pririro_Verifica_iRetorno_Impressora", False) Then
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Exit Sub
                        End If
                    End If

            End Select

            ' Da Baixa o Valor como Sangria no Estoque Sempre que seu Valor Passar o Conf. da Tela Configuraçoes/Pdv
            If Me.Tag = "SANGRIA" Then
                ' A zero amount skips printing, posting and the report. The window is still
                ' disposed below, so confirming zero only closes it.
                If CDec(txt_Valor.Text) > 0 Then

                    ' The zero-totals question is asked only when the report is printed. The flag
                    ' it sets is consumed at the end of report type 0, where the operator's
                    ' TMP_PDV_DEMAIS_DOCUMENTOS rows are deleted.
                    If X_Imprime_Relatorio_Sangria = True Then
                        ' Only an explicit Yes sets the flag; No leaves it as it is. The answer is
                        ' acted on much later, at the end of report type 0, after the withdrawal
                        ' has been printed, posted and recorded.
                        If MsgBox("ATENÇÃO!" & vbCrLf & vbCrLf & "DESEJA ENCERRAR (ZERAR) OS TOTALIZADORES DO CAIXA DIÁRIO?",
                                  vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                            X_Zerar_Movimento_Diario = True
                        End If
                    End If

                    ' CONTABILIZA SANGRIA
                    If X_Contabiliza_Sangria = True Then
                        '===================================ATUALIZA FINANCEIRO CONTA CORRENTE CONTABIL PARA SANGRIA====================================================================================================================================
                        frm_Principal.lbl_Produto.Text = "Aguarde... Buscando Conta Corrente ECF."
                        ' DoEvents lets the main window repaint the new status text before the
                        ' blocking lookup. It also processes pending input for this window, which
                        ' is why both buttons were disabled first: a second click cannot start a
                        ' second withdrawal while this one runs.
                        Application.DoEvents()

                        ' The operator's own account takes precedence, and the printer's account
                        ' is the fallback when the user row has none.
                        Codigo_Conta_Corrente = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CONTA_CORRENTE", "TBL_USUARIOS", "CD_CODUSUARIO = " & Codigo_Usuario, "", "", False)
                        If String.IsNullOrEmpty(Codigo_Conta_Corrente) Then Codigo_Conta_Corrente = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CONTA_CORRENTE", "TBL_PDV_IMPRESSORAS", "CD_IMPRESSORA = " & Cd_Impressora, "", "", False)

                        '====================================CCC SANGRIA===============================================================================================================================================================
                        frm_Principal.lbl_Produto.Text = "Aguarde... Buscando Conta Corrente Sangria."
                        Application.DoEvents()
                        Codigo_Conta_Corrente_Sangria = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CONTA_CORRENTE_SANGRIA", "TBL_PDV_IMPRESSORAS", "CD_IMPRESSORA = " & Cd_Impressora, "", "", False)

                        '=====================================HISTORICO SANGRIA===========================================================================================================================================
                        frm_Principal.lbl_Produto.Text = "Aguarde... Buscando Histórico Sangria."
                        Application.DoEvents()
                        Codigo_Hitorico_Sangria = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_HISTORICO_SANGRIA", "TBL_PDV_IMPRESSORAS", "CD_IMPRESSORA = " & Cd_Impressora, "", "", False)

                        ' All three codes are checked after the lookups and before anything is
                        ' printed. A printer row without them stops the withdrawal with nothing
                        ' sent to the printer or the database.
                        If Not IsNumeric(Variaveis.Codigo_Conta_Corrente) Then
                            ' Each refusal message names the missing setting and the menu path to
                            ' the printer registration. The buttons come back and the window stays
                            ' open, so the operator can correct the registration and confirm
                            ' again.
                            MsgBox("Código Conta Corrente da Impressora PDV não Configurada!" & vbCrLf & _
                                   "Verifique Cadastro da Impressora [Menu / Faturamento / Cadastros / Impressoras - PDV]", MsgBoxStyle.Exclamation, _
                                   My.Application.Info.Title)
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Me.Cursor = Cursors.Default

                            Exit Sub
                        End If

                        If Not IsNumeric(Codigo_Conta_Corrente_Sangria) Then
                            MsgBox("Código Conta Contábil de Sangria da Impressora PDV não Configurada!" & vbCrLf & _
                                   "Verifique Cadastro da Impressora [Menu / Faturamento / Cadastros / Impressoras - PDV]", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Me.Cursor = Cursors.Default

                            Exit Sub
                        End If

                        If Not IsNumeric(Codigo_Hitorico_Sangria) Then
                            MsgBox("Código do Histórico Contábil de Sangria da Impressora PDV não Configurada!" & vbCrLf & _
                                   "Verifique Cadastro da Impressora [Menu / Faturamento / Cadastros / Impressoras - PDV]", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Me.Cursor = Cursors.Default

                            Exit Sub
                        End If
                    End If

                    ' This day-balance adjustment runs before the printer is driven, and an exit
                    ' after a printer failure below does not undo it. It is done only when
                    ' Vl_Solicitar_Sangria is positive.
                    If CDec(txt_Valor.Text) > 0 Then
                        If Vl_Solicitar_Sangria > 0 Then 'Abate Sangria do Saldo do Dia
                            ' The second argument names the movement; the top-up paths pass
                            ' "SUPRIMENTO" with the same amount instead. CDec parses the Standard
                            ' text back to a number, e.g. "1.234,50" to 1234.5, in the same
                            ' culture it was formatted in.
                            Atualiza_Saldo_Dia_Sangria(CDec(txt_Valor.Text), "SANGRIA")
                        End If
                    End If

                    ' This text stays on the main window while the model-specific Select below
                    ' drives the printer; the DoEvents after it lets it paint first.
                    frm_Principal.lbl_Produto.Text = "Aguarde... Executando Sangria/Saída Caixa."
                    Application.DoEvents()

                    ' Issues the withdrawal on the printer and captures its document number in
                    ' Cupom. Models without a case here print nothing, and Cupom keeps its current
                    ' value, "0" if no pre-check set it.
                    Select Case Codigo_Modelo_Impressora
                        ' ExecutarSangria receives the formatted text, e.g. "1.234,50", whereas
                        ' the SUPRIMENTO branch converts its amount with Convert.ToDecimal before
                        ' the equivalent top-up call.
                        Case Impressora_ECF.Pririro_MP20FI_II, Impressora_ECF.Pririro_MP20FI_II_TH, Impressora_ECF.BemaMP25FIV, Impressora_ECF.BemaMP25FIV_TH
                            Cupom = 0
                            ImpressoraECF.OperacaoNaoFiscal.ExecutarSangria(txt_Valor.Text)
                            ' Read after the print so NR_DOCUMENTO names the withdrawal document
                            ' itself and not the number read during the pre-check.
                            Cupom = ImpressoraECF.Informacao.NumeroCupom

                        Case Impressora_ECF.Daruma_ECF_01,
                            Impressora_ECF.Daruma_ECF_02,
                            Impressora_ECF.Daruma_ECF_01,
                            Impressora_ECF.Daruma_ECF_02,
                            Impressora_ECF.Daruma_ECF_01,
                            Impressora_ECF.Daruma_ECF_02

                            ' Amount and observation both go to the printer as text. The same
                            ' observation is later quoted into DS_OBS of the transfer and passed
                            ' to Grava_Demais_Documentos, so one typed note appears on paper and
                            ' in the records.
                            iRetorno = iSangria_ECF_Daruma(txt_Valor.Text, txt_OBS.Text)
                            If iRetorno <> 1 Then
                                If Not DarumaFramework_Mostrar_Retorno_ECF(iRetorno) Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default
                                    Exit Sub
                                End If
                            End If

                            ' Cupom, filled during the pre-check, is passed again so the
                            ' information call can write the number read after the withdrawal.
                            Dim Retorno As String = 26
                            iRetorno = rRetornarInformacao_ECF_Daruma(Retorno, Cupom)
                            ' A failed number read is only shown to the operator; the transfer and
                            ' the document record still follow with whatever Cupom then holds.
                            If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)

                        Case Impressora_ECF.Urano_ECF_V2_01,
                            Impressora_ECF.Urano_ECF_V2_02,
                            Impressora_ECF.URANO_ECF_V3_01,
                            Impressora_ECF.URANO_ECF_V3_02

                            ' The non-fiscal sequence is define, open, item, close. The "COO"
                            ' counter is then read as the document number.
                            FiscNet_Limpa_Parametros()
                            ' The non-fiscal entry is defined under the name SANGRIA, and the item
                            ' command below passes the same name, so the two texts must match. The
                            ' define step's outcome is not tested; the first tested step is the
                            ' open command.
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeNaoFiscal", "SANGRIA", 7)
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "TipoNaoFiscal", "false", 0)
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "DefineNaoFiscal")

                            'Abre Documento Não Fiscal
                            FiscNet_Limpa_Parametros()
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreCupomNaoFiscal")
                            If Not FiscNet_Verifica_iRetorno_Impressora("Suprimento/Sangria - DLLG2_ExecutaComando: AbreCupomNaoFiscal", True) Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If

                            'Emite Item Não Fiscal
                            FiscNet_Limpa_Parametros()
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeNaoFiscal", "SANGRIA", 7)
                            ' The amount is sent as the formatted text, separators included, e.g.
                            ' "1.234,50"; only the native-call groups strip the separators to
                            ' cents.
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "Valor", txt_Valor.Text, 9)
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "EmiteItemNaoFiscal")
                            If Not FiscNet_Verifica_iRetorno_Impressora("Suprimento/Sangria - DLLG2_ExecutaComando: EmiteItemNaoFiscal", True) Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If

                            'Encerra Documento
                            FiscNet_Limpa_Parametros()
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "EncerraDocumento")
                            If Not FiscNet_Verifica_iRetorno_Impressora("Suprimento/Sangria - DLLG2_ExecutaComando: EncerraDocumento", True) Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If

                            'Número do Cupom
                            If Not FiscNet_Obtem_Retornos(Cupom, "Suprimento/Sangria ", "LeInteiro", "NomeInteiro", "COO", 7, True) Then
                                ' A failed number read exits after the withdrawal has printed: the
                                ' buttons return, but no transfer and no document record are
                                ' written, and the day balance already adjusted above stays
                                ' adjusted.
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default
                                Exit Sub
                            End If

                        Case Impressora_ECF.Epson_ECF_01, Impressora_ECF.Epson_ECF_02
                            ' Removing both separators from the two-decimal "Standard" text leaves
                            ' the amount in integer cents: "1.234,50" becomes "123450". This holds
                            ' only because Formata_Campos always leaves exactly two decimals.
                            ValorNumerico = Replace(txt_Valor.Text, ",", "")
                            ValorNumerico = Replace(ValorNumerico, ".", "")
                            iRetorno = EPSON_NaoFiscal_Sangria(ValorNumerico, 2)
                            ' In this branch a return of 0 is success, unlike the other native
                            ' branches, which test for 1.
                            If iRetorno <> 0 Then
                                If Not Epson_Verifica_iRetorno_Impressora("Suprimento/Sangria - EPSON_NaoFiscal_Sangria") Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                            ' The document number is the first six characters of the 84-character
                            ' counters buffer.
                            Dim cupons_parcial As String = Space(84)
                            iRetorno = EPSON_Obter_Contadores(cupons_parcial)
                            If iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Suprimento/Sangria - EPSON_Obter_Contadores")
                            ' Mid is 1-based, so characters 1 to 6 of the counters buffer are
                            ' taken, e.g. "001234"; those six characters go unquoted into
                            ' NR_DOCUMENTO of the transfer.
                            Cupom = Mid(cupons_parcial, 1, 6)
                            If iRetorno <> 0 Then
                                If Not Epson_Verifica_iRetorno_Impressora("Suprimento/Sangria - EPSON_Obter_Contadores") Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                        ' This group receives the amount as cents text built in two steps:
                        ' separators are removed here, then the digits are zero-padded below.
                        Case Impressora_ECF.Elgin_ECF_01, Impressora_ECF.Elgin_ECF_02
                            ValorNumerico = Replace(txt_Valor.Text, ",", "")
                            ValorNumerico = Replace(ValorNumerico, ".", "")

                            ' Cents are zero-padded to 14 digits: "123450" becomes
                            ' "00000000123450".
                            Dim valor_elgin As String = Format(CDbl(ValorNumerico), "00000000000000")
                            iRetorno = Elgin_Sangria(valor_elgin)
                            If iRetorno <> 1 Then
                                If Not Elgin_Verifica_iRetorno_Impressora("Suprimento/Sangria - Elgin_Sangria") Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                            ' Six spaces reserve the room the number call writes into; after it,
                            ' Cupom holds the printer's digits as text and goes unquoted into the
                            ' transfer insert.
                            Cupom = Space(06)
                            iRetorno = Elgin_NumeroCupom(Cupom)
                            If iRetorno <> 1 Then
                                If Not Elgin_Verifica_iRetorno_Impressora("Suprimento/Sangria - Elgin_NumeroCupom") Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                        ' Same two-step cents conversion and separate number read as the group
                        ' above, each step checked with this group's own helper.
                        Case Impressora_ECF.Sweda_ECF_01, Impressora_ECF.Sweda_ECF_02 'SWEDA
                            ValorNumerico = Replace(txt_Valor.Text, ",", "")
                            ValorNumerico = Replace(ValorNumerico, ".", "")

                            ' Same 14-digit cents text as above, e.g. "00000000123450".
                            Dim valor_sweda As String = Format(CDbl(ValorNumerico), "00000000000000")
                            iRetorno = ECF_Sangria(valor_sweda)
                            If iRetorno <> 1 Then
                                If Not Sweda_Verifica_iRetorno_Impressora("Suprimento/Sangria - ECF_Sangria") Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                            Cupom = Space(06)
                            iRetorno = ECF_NumeroCupom(Cupom)
                            If iRetorno <> 1 Then
                                If Not Sweda_Verifica_iRetorno_Impressora("Suprimento/Sangria - ECF_NumeroCupom") Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                        ' This group's withdrawal also takes cents, but unpadded. For a small
                        ' amount "0,50" the separators go first, leaving "050", and CDbl below
                        ' turns that into 50, so the call receives "50".
                        Case Impressora_ECF.Pririro_ECF_01, Impressora_ECF.Pririro_ECF_02 'PRIRIRO
                            ValorNumerico = Replace(txt_Valor.Text, ",", "")
                            ValorNumerico = Replace(ValorNumerico, ".", "")

                            ' CDbl drops any leading zeros and the result is passed on as text,
                            ' e.g. "123450".
                            Dim ValorSangria As String = CDbl(ValorNumerico)
                            iRetorno = Pririro_FI_Sangria(ValorSangria)
                            If iRetorno <> 1 Then
                                If Not Pririro_Verifica_iRetorno_Impressora("Suprimento/Sangria - Pririro_FI_Sangria", False) Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                            'Numero do Cupom
                            Cupom = Space(07)
                            iRetorno = Pririro_FI_NumeroCupom(Cupom)
                            ' CInt turns the padded number buffer into plain integer text, e.g.
                            ' "0001234" into "1234". A blank buffer becomes "0".
                            Cupom = CInt(Val(Cupom))
                            ' The conversion above runs before the return code is tested, so a
                            ' failed number call that left the buffer blank still leaves Cupom as
                            ' "0"; the helper then decides whether to stop.
                            If iRetorno <> 1 Then
                                If Not Pririro_Verifica_iRetorno_Impressora("Suprimento/Sangria - Pririro_FI_NumeroCupom", False) Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                    End Select

                    ' Pega a Entidade da Filial Caixa da TBL Filiais da Empresa
                    frm_Principal.lbl_Produto.Text = "Aguarde... Buscando Entidade da Filial Sangria PDV."
                    ' The branch entity is looked up by branch and company, both concatenated
                    ' unquoted into the filter.
                    Application.DoEvents()
                    ' A non-numeric entity only shows a message. The withdrawal has already been
                    ' printed at this point, and the transfer insert below still runs with the
                    ' value as returned.
                    Dim CodEntidadeFilial As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_ENTIDADE", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa, "", "", False)
                    If Not IsNumeric(CodEntidadeFilial) Then
                        MsgBox("Entidade da Filial Não Configurada.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, My.Application.Info.Title)
                    End If

                    'MONTAGEM DA TRANSFERENCIA CAIXA (SANGRIA)
                    frm_Principal.lbl_Produto.Text = "Aguarde... Gerando Transferência Sangria PDV."
                    Application.DoEvents()

                    ' The transfer moves the amount out of the till account
                    ' (CD_CONTA_CORRENTE_SAIDA) into the withdrawal account
                    ' (CD_CONTA_CORRENTE_ENTRADA) with CD_OPERACAO 0. Nothing is posted when
                    ' X_Contabiliza_Sangria is off.
                    If X_Contabiliza_Sangria Then
                        ' AppendLine puts the column list and the SELECT on separate lines; the
                        ' database reads them as one INSERT ... SELECT statement, which writes a
                        ' single row because the SELECT has no FROM.
                        Dim _queryTransferencia As StringBuilder = New StringBuilder()
                        _queryTransferencia.AppendLine("INSERT INTO TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS (     CD_EMPRESA,       CD_FILIAL, CD_CONTA_CORRENTE_SAIDA,      CD_CONTA_CORRENTE_ENTRADA,               CD_HISTORICO,  CD_ENTIDADE,       CD_USUARIO,     CD_USUARIOAT, CD_OPERACAO,  DT_TRANSFERENCIA,       DT_CADASTRO,    DT_ATUALIZACAO,        DS_REFERENTE,  NR_DOCUMENTO,                             VL_TRANSFERENCIA,            NR_SERIE_ECF, CD_ORIGEM_DADOS,           DS_OBS,                                                         CD_CAIXA)")
                        ' The amount goes through CDbl, then "," is swapped for ".", so SQL reads
                        ' a decimal point: "1.234,50" becomes 1234.5 and is written as 1234.5.
                        ' Only the serial and the observation are quoted. The observation has each
                        ' single quote doubled. The other values go in unquoted, so they must
                        ' already be numeric. CD_CAIXA falls back to the literal NULL when no till
                        ' is open.
                        _queryTransferencia.AppendLine(String.Format("                                                 SELECT {0}, {1}, {2}, {3}, {4}, {5}, {6}, {7},           0, CURRENT_TIMESTAMP, CURRENT_TIMESTAMP, CURRENT_TIMESTAMP, 'SANGRIA/SAIDA PDV', {8}, {9}, '{10}',              17, '{11}', {12}", _
                                                                     Codigo_Empresa, Codigo_Filial, Codigo_Conta_Corrente, Codigo_Conta_Corrente_Sangria, Codigo_Hitorico_Sangria, CodEntidadeFilial, Codigo_Usuario, Codigo_Usuario, Cupom, Replace(CDbl(txt_Valor.Text), ",", "."), Nr_Fabricacao_ECF, Replace(txt_OBS.Text, "'", "''"), IIf(Not IsNothing(caixaEmAberto), caixaEmAberto, "NULL")))

                        ' Runs before Grava_Demais_Documentos, so if that later call fails, the
                        ' transfer has already been written and the Catch only reports the error.
                        RepositorioBaseEmpresarial.ObterInstancia.Query(_queryTransferencia.ToString)
                    End If

                    ' The withdrawal is recorded as a "CN" document of type SANGRIA before the
                    ' report is printed. The Centra_Relatorio models of the report select by the
                    ' demais-documentos ID, so this order matters.
                    frm_Principal.Grava_Demais_Documentos("CN", "Dinheiro", txt_Valor.Text, False, "SANGRIA", "", "Dinheiro", txt_OBS.Text)

                    ' Set before the optional report, so the success text shows while the report
                    ' prints.
                    frm_Principal.lbl_Produto.Text = "Retirada de Caixa Efetuada Com Sucesso."

                    If X_Imprime_Relatorio_Sangria = True Then
                        ' The report runs last, after the posting and the document record. The
                        ' report method has no handler of its own, so an exception while printing
                        ' reaches the Catch of this handler and leaves both rows in place.
                        Imprime_Relatorio_Sangria_Suprimento(0) ' Imprime Relatório Gerencial da Sangria
                    End If
                End If

                ' Disposed whether or not an amount was entered.
                Me.Dispose()

            ElseIf Me.Tag = "FECHAMENTO" Then
                ' Da Baixa o Valor como Sangria no Estoque Sempre que seu Valor Passar o Conf. da Tela Configuraçoes/Pdv
                If CDec(txt_Valor.Text) > 0 Then

                    ' Same question and flag as in the SANGRIA branch; the flag is consumed only
                    ' if report type 0 runs further down.
                    If X_Imprime_Relatorio_Sangria = True Then
                        If MsgBox("ATENÇÃO!" & vbCrLf & vbCrLf & _
                                  "DESEJA ENCERRAR (ZERAR) OS TOTALIZADORES DO CAIXA DIÁRIO?",
                                  vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                            X_Zerar_Movimento_Diario = True
                        End If
                    End If

                    ' CONTABILIZA SANGRIA
                    If X_Contabiliza_Sangria = True Then
                        '===================================ATUALIZA FINANCEIRO CONTA CORRENTE CONTABIL PARA SANGRIA====================================================================================================================================
                        frm_Principal.lbl_Produto.Text = "Aguarde... Buscando Conta Corrente ECF."
                        Application.DoEvents()

                        ' Here the till account comes only from the printer row, not from the
                        ' operator as in the SANGRIA branch.
                        Codigo_Conta_Corrente = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CONTA_CORRENTE", "TBL_PDV_IMPRESSORAS", "CD_IMPRESSORA = " & Cd_Impressora, "", "", False)

                        '====================================CCC SANGRIA===============================================================================================================================================================
                        frm_Principal.lbl_Produto.Text = "Aguarde... Buscando Conta Corrente Sangria."
                        Application.DoEvents()
                        Codigo_Conta_Corrente_Sangria = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CONTA_CORRENTE_SANGRIA", "TBL_PDV_IMPRESSORAS", "CD_IMPRESSORA = " & Cd_Impressora, "", "", False)

                        '=====================================HISTORICO SANGRIA===========================================================================================================================================
                        frm_Principal.lbl_Produto.Text = "Aguarde... Buscando Histórico Sangria."
                        Application.DoEvents()
                        Codigo_Hitorico_Sangria = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_HISTORICO_SANGRIA", "TBL_PDV_IMPRESSORAS", "CD_IMPRESSORA = " & Cd_Impressora, "", "", False)

                        If Not IsNumeric(Variaveis.Codigo_Conta_Corrente) Then
                            MsgBox("Código Conta Corrente da Impressora PDV não Configurada!" & vbCrLf & _
                                   "Verifique Cadastro da Impressora [Menu / Faturamento / Cadastros / Impressoras - PDV]", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Me.Cursor = Cursors.Default

                            Exit Sub
                        End If

                        If Not IsNumeric(Codigo_Conta_Corrente_Sangria) Then
                            MsgBox("Código Conta Contábil de Sangria da Impressora PDV não Configurada!" & vbCrLf & _
                                   "Verifique Cadastro da Impressora [Menu / Faturamento / Cadastros / Impressoras - PDV]", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Me.Cursor = Cursors.Default

                            Exit Sub
                        End If

                        If Not IsNumeric(Codigo_Hitorico_Sangria) Then
                            MsgBox("Código do Histórico Contábil de Sangria da Impressora PDV não Configurada!" & vbCrLf & _
                                   "Verifique Cadastro da Impressora [Menu / Faturamento / Cadastros / Impressoras - PDV]", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Me.Cursor = Cursors.Default

                            Exit Sub
                        End If
                    End If

                    If CDec(txt_Valor.Text) > 0 Then
                        If Vl_Solicitar_Sangria > 0 Then ' Abate Sangria do Saldo do Dia
                            ' The closing withdrawal is recorded in the day balance as a SANGRIA
                            ' movement before the printer Select, so a refusal from the pending-Z
                            ' test of the DLLG2 group below leaves the balance already reduced.
                            Atualiza_Saldo_Dia_Sangria(CDec(txt_Valor.Text), "SANGRIA")
                        End If
                    End If

                    frm_Principal.lbl_Produto.Text = "Aguarde... Executando Sangria/Saída Caixa."
                    Application.DoEvents()

                    ' Issues the closing withdrawal per model. Several groups pass the amount in a
                    ' different form than in the SANGRIA branch, as noted at each call.
                    Select Case Codigo_Modelo_Impressora
                        Case Impressora_ECF.Pririro_MP20FI_II, Impressora_ECF.Pririro_MP20FI_II_TH, Impressora_ECF.BemaMP25FIV, Impressora_ECF.BemaMP25FIV_TH
                            Cupom = 0
                            ImpressoraECF.OperacaoNaoFiscal.ExecutarSangria(txt_Valor.Text)
                            Cupom = ImpressoraECF.Informacao.NumeroCupom

                        Case Impressora_ECF.Daruma_ECF_01,
                            Impressora_ECF.Daruma_ECF_02,
                            Impressora_ECF.Daruma_ECF_01,
                            Impressora_ECF.Daruma_ECF_02,
                            Impressora_ECF.Daruma_ECF_01,
                            Impressora_ECF.Daruma_ECF_02

                            ' No document number is read after this withdrawal, so Cupom keeps the
                            ' value set before this Select.
                            iRetorno = iSangria_ECF_Daruma(CDec(txt_Valor.Text), txt_OBS.Text)
                            If iRetorno <> 1 Then
                                If Not DarumaFramework_Mostrar_Retorno_ECF(iRetorno) Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default
                                    Exit Sub
                                End If
                            End If

                        Case Impressora_ECF.Urano_ECF_V2_01,
                            Impressora_ECF.Urano_ECF_V2_02,
                            Impressora_ECF.URANO_ECF_V3_01,
                            Impressora_ECF.URANO_ECF_V3_02

                            '==================================================PROCEDIMENTO CASO TENHA REDUÇÃO Z PENDENTE================================================================================================================================================================================================================================
                            Dim Dia_Aberto As String = String.Empty
                            ' A Z reduction is pending when the printer's day is open ("1") and
                            ' its current date differs from the opening date. In that case the
                            ' closing withdrawal is refused before anything is printed.
                            If Not FiscNet_Obtem_Retornos(Dia_Aberto, "Load Sistema", "LeIndicador", "NomeIndicador", "DiaAberto", 7, True) Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If

                            Dim Data As String = String.Empty
                            ' Both dates are read with the same LeData command, so the text
                            ' comparison below compares values of the same format.
                            If Not FiscNet_Obtem_Retornos(Data, "Load Sistema", "LeData", "NomeData", "Data", 7, True) Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If

                            Dim DataAbertura As String = String.Empty
                            If Not FiscNet_Obtem_Retornos(DataAbertura, "Load Sistema", "LeData", "NomeData", "DataAbertura", 7, True) Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default
                                Exit Sub
                            End If
                            'VERIFICA SE TEM REDUÇÃO PENDENTE
                            If Data <> DataAbertura And Dia_Aberto = "1" Then
                                ' The refusal comes after the day balance was adjusted above but
                                ' before any printing or posting; the Z reduction at the end of
                                ' this branch is not reached either.
                                MsgBox("REDUÇÃO Z PENDENTE! IMPOSSÍVEL FAZER SANGRIA CAIXA.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default
                                Exit Sub
                            End If

                            ' With no Z pending, the closing withdrawal follows the same define,
                            ' open, item, close and number sequence as the SANGRIA branch.
                            FiscNet_Limpa_Parametros()
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeNaoFiscal", "SANGRIA", 7)
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "TipoNaoFiscal", "false", 0)
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "DefineNaoFiscal")

                            'Abre Documento Não Fiscal
                            FiscNet_Limpa_Parametros()
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreCupomNaoFiscal")
                            If Not FiscNet_Verifica_iRetorno_Impressora("Suprimento/Sangria - DLLG2_ExecutaComando: AbreCupomNaoFiscal", True) Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If

                            'Emite Item Não Fiscal
                            FiscNet_Limpa_Parametros()
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeNaoFiscal", "SANGRIA", 7)
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "Valor", txt_Valor.Text, 9)
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "EmiteItemNaoFiscal")
                            If Not FiscNet_Verifica_iRetorno_Impressora("Suprimento/Sangria - DLLG2_ExecutaComando: EmiteItemNaoFiscal", True) Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If

                            'Encerra Documento
                            FiscNet_Limpa_Parametros()
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "EncerraDocumento")
                            If Not FiscNet_Verifica_iRetorno_Impressora("Suprimento/Sangria - DLLG2_ExecutaComando: EncerraDocumento", True) Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If

                            'Número do Cupom
                            If Not FiscNet_Obtem_Retornos(Cupom, "Suprimento/Sangria ", "LeInteiro", "NomeInteiro", "COO", 7, True) Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If

                        Case Impressora_ECF.Epson_ECF_01, Impressora_ECF.Epson_ECF_02
                            ValorNumerico = Replace(txt_Valor.Text, ",", "")
                            ValorNumerico = Replace(ValorNumerico, ".", "")
                            ' Cents text as in the SANGRIA branch: "1.234,50" becomes "123450",
                            ' sent with 2 as the second argument.
                            iRetorno = EPSON_NaoFiscal_Sangria(ValorNumerico, 2)
                            If iRetorno <> 0 Then
                                If Not Epson_Verifica_iRetorno_Impressora("Suprimento/Sangria - EPSON_NaoFiscal_Sangria") Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                            Dim cupons_parcial As String = Space(84)
                            iRetorno = EPSON_Obter_Contadores(cupons_parcial)
                            If iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Suprimento/Sangria - EPSON_Obter_Contadores")
                            ' The number comes from characters 1 to 6 of the counters buffer, as
                            ' in the SANGRIA branch.
                            Cupom = Mid(cupons_parcial, 1, 6)
                            If iRetorno <> 0 Then
                                If Not Epson_Verifica_iRetorno_Impressora("Suprimento/Sangria - EPSON_Obter_Contadores") Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                        Case Impressora_ECF.Elgin_ECF_01, Impressora_ECF.Elgin_ECF_02
                            ' This call receives the formatted text, e.g. "1.234,50", while the
                            ' SANGRIA branch sends the same call a 14-digit cents text such as
                            ' "00000000123450".
                            iRetorno = Elgin_Sangria(txt_Valor.Text)
                            If iRetorno <> 1 Then
                                If Not Elgin_Verifica_iRetorno_Impressora("Suprimento/Sangria - Elgin_Sangria") Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                            ' Six-space buffer for the number of the closing withdrawal, which
                            ' becomes NR_DOCUMENTO of the transfer.
                            Cupom = Space(06)
                            iRetorno = Elgin_NumeroCupom(Cupom)
                            If iRetorno <> 1 Then
                                If Not Elgin_Verifica_iRetorno_Impressora("Suprimento/Sangria - Elgin_NumeroCupom") Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                        Case Impressora_ECF.Sweda_ECF_01, Impressora_ECF.Sweda_ECF_02 'SWEDA
                            ValorNumerico = Replace(txt_Valor.Text, ",", "")
                            ValorNumerico = Replace(ValorNumerico, ".", "")

                            ' Same conversion as the SANGRIA branch: "1.234,50" loses its
                            ' separators, becomes 123450 through CDbl and is padded to
                            ' "00000000123450".
                            Dim valor_sweda As String = Format(CDbl(ValorNumerico), "00000000000000")
                            iRetorno = ECF_Sangria(valor_sweda)
                            If iRetorno <> 1 Then
                                If Not Sweda_Verifica_iRetorno_Impressora("Suprimento/Sangria - ECF_Sangria") Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                            Cupom = Space(06)
                            iRetorno = ECF_NumeroCupom(Cupom)
                            If iRetorno <> 1 Then
                                If Not Sweda_Verifica_iRetorno_Impressora("Suprimento/Sangria - ECF_NumeroCupom") Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                        Case Impressora_ECF.Pririro_ECF_01, Impressora_ECF.Pririro_ECF_02 'PRIRIRO
                            ' The formatted text goes straight to the call here, whereas the
                            ' SANGRIA branch first strips the separators and passes the cents
                            ' value, e.g. "123450".
                            iRetorno = Pririro_FI_Sangria(txt_Valor.Text)
                            If iRetorno <> 1 Then
                                If Not Pririro_Verifica_iRetorno_Impressora("Suprimento/Sangria - Pririro_FI_Sangria", False) Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                            'Numero do Cupom
                            Cupom = Space(07)
                            iRetorno = Pririro_FI_NumeroCupom(Cupom)
                            ' CInt converts the buffer directly, e.g. "0001234" to 1234, and the
                            ' assignment back to the String stores "1234". Without the Val step
                            ' used in the SANGRIA branch, a blank or non-numeric buffer raises an
                            ' exception that ends in this handler's Catch.
                            Cupom = CInt(Cupom)
                            If iRetorno <> 1 Then
                                If Not Pririro_Verifica_iRetorno_Impressora("Suprimento/Sangria - Pririro_FI_NumeroCupom", False) Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                    End Select

                    ' Pega a Entidade da Filial Caixa da TBL Filiais da Empresa
                    frm_Principal.lbl_Produto.Text = "Aguarde... Buscando Entidade da Filial Sangria PDV."
                    Application.DoEvents()
                    ' Unlike the SANGRIA branch, the entity is not tested here; the text that
                    ' comes back is concatenated unquoted into CD_ENTIDADE.
                    Dim CodEntidadeFilial As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_ENTIDADE", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa, "", "", False)

                    'MONTAGEM DA TRANSFERENCIA CAIXA (FECHAMENTO)
                    frm_Principal.lbl_Produto.Text = "Aguarde... Gerando Transferência Sangria PDV."
                    Application.DoEvents()

                    ' Same columns and values as the SANGRIA transfer, built by concatenation
                    ' rather than String.Format, with DS_REFERENTE 'FECHAMENTO/SAIDA PDV'.
                    If X_Contabiliza_Sangria Then
                        ' CD_CAIXA takes the open till code when caixaEmAberto has a value and the
                        ' word null otherwise. IIf evaluates both arms before choosing, and
                        ' neither arm has side effects.
                        RepositorioBaseEmpresarial.ObterInstancia.Query("INSERT INTO DBO.TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS (" & _
                                "CD_EMPRESA," & _
                                "             CD_FILIAL," & _
                                "             CD_CONTA_CORRENTE_SAIDA," & _
                                "       CD_CONTA_CORRENTE_ENTRADA," & _
                                "             CD_HISTORICO," & _
                                "                    CD_ENTIDADE," & _
                                "          CD_USUARIO," & _
                                "             CD_USUARIOAT," & _
                                "       CD_OPERACAO," & _
                                " DT_TRANSFERENCIA," & _
                                "  DT_CADASTRO," & _
                                "       DT_ATUALIZACAO," & _
                                "    DS_REFERENTE," & _
                                "             NR_DOCUMENTO," & _
                                "        VL_TRANSFERENCIA," & _
                                "                                    NR_SERIE_ECF," & _
                                "                                     CD_ORIGEM_DADOS," & _
                                " DS_OBS," & _
                                " CD_CAIXA)" & _
                                "SELECT" & _
                                "                                                    " & Codigo_Empresa & ", " & _
                                Codigo_Filial & ", " & _
                                Codigo_Conta_Corrente & ", " & _
                                Codigo_Conta_Corrente_Sangria & ", " & _
                                Codigo_Hitorico_Sangria & ", " & _
                                CodEntidadeFilial & ",  " & _
                                Codigo_Usuario & ", " & _
                                Codigo_Usuario & ", 0,           CURRENT_TIMESTAMP, CURRENT_TIMESTAMP, CURRENT_TIMESTAMP,'FECHAMENTO/SAIDA PDV',   " & _
                                Cupom & ", " & _
                                Replace(CDbl(txt_Valor.Text), ",", ".") & ", '" & _
                                Nr_Fabricacao_ECF & "', 17,         '" & Replace(txt_OBS.Text, "'", "''") & String.Format("',{0}", IIf(caixaEmAberto.HasValue, caixaEmAberto, "null")))
                    End If

                    ' Recorded without the observation text, unlike the SANGRIA and SUPRIMENTO
                    ' records.
                    frm_Principal.Grava_Demais_Documentos("CN", "Dinheiro", txt_Valor.Text, False, "SANGRIA", "", "Dinheiro", "")

                    If X_Imprime_Relatorio_Sangria = True Then
                        Imprime_Relatorio_Sangria_Suprimento(0) ' Imprime Relatório Gerencial da Sangria
                    End If

                    ' Set after the report here, while the SANGRIA branch sets it before printing
                    ' the report.
                    frm_Principal.lbl_Produto.Text = "Retirada de Caixa Efetuada Com Sucesso."

                End If

                ' The Z reduction runs after the withdrawal block even when the amount was zero.
                ' Models missing from this list are closed without a reduction, and Dispose
                ' follows either way.
                Select Case Codigo_Modelo_Impressora
                    Case Impressora_ECF.Pririro_MP20FI_II,
                        Impressora_ECF.Pririro_MP20FI_II_TH,
                        Impressora_ECF.BemaMP25FIV,
                        Impressora_ECF.BemaMP25FIV_TH,
                        Impressora_ECF.Daruma_ECF_01,
                        Impressora_ECF.Daruma_ECF_02,
                        Impressora_ECF.Daruma_ECF_01,
                        Impressora_ECF.Daruma_ECF_02,
                        Impressora_ECF.Daruma_ECF_01,
                        Impressora_ECF.Daruma_ECF_02,
                        Impressora_ECF.Urano_ECF_V2_01,
                        Impressora_ECF.Urano_ECF_V2_02,
                        Impressora_ECF.URANO_ECF_V3_01,
                        Impressora_ECF.URANO_ECF_V3_02,
                        Impressora_ECF.Epson_ECF_01,
                        Impressora_ECF.Epson_ECF_02,
                        Impressora_ECF.Elgin_ECF_01,
                        Impressora_ECF.Elgin_ECF_02,
                        Impressora_ECF.Sweda_ECF_01,
                        Impressora_ECF.Sweda_ECF_02,
                        Impressora_ECF.Pririro_ECF_01,
                        Impressora_ECF.Pririro_ECF_02
                        ' The reduction itself belongs to the main window. Its outcome is not
                        ' checked here, and Dispose follows immediately.
                        frm_Principal.ReducaoZ_Global()
                End Select

                Me.Dispose()

            ElseIf Me.Tag = "SUPRIMENTO" Then
                ' Da Baixa o Valor como Sangria no Estoque Sempre que seu Valor Passar o Conf. da Tela Configuraçoes/Pdv
                If CDec(txt_Valor.Text) > 0 Then
                    ' These lookups and checks only run when X_Contabiliza_Suprimento is on. The
                    ' posting further down happens either way.
                    If X_Contabiliza_Suprimento = True Then
                        '===================================ATUALIZA FINANCEIRO CONTA CORRENTE CONTABIL PARA SUPRIMENTO====================================================================================================================================
                        frm_Principal.lbl_Produto.Text = "Aguarde... Buscando Conta Corrente Suprimento."
                        ' The top-up lookups read three columns of the printer row into shared
                        ' variables: the till account, the top-up accounting account and the
                        ' history.
                        Application.DoEvents()

                        'BUSCA CONTA CORRENTE DA IMPRESSORA PARA SABER SE TEM CCC PARA SANGRIA,SUPRIMENTO E VENDAS (CASO HAJA)
                        Codigo_Conta_Corrente = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CONTA_CORRENTE", "TBL_PDV_IMPRESSORAS", "CD_IMPRESSORA = " & Cd_Impressora, "", "", False)

                        '====================================CCC SUPRIMENTO===============================================================================================================================================================
                        frm_Principal.lbl_Produto.Text = "Aguarde... Buscando Conta Contábil Suprimento."
                        Application.DoEvents()
                        ' Top-up accounts use CD_CONTA_CONTABIL_SUPRIMENTO. The history comes from
                        ' the general CD_HISTORICO column, not a top-up specific one.
                        Codigo_Conta_Suprimento_CTB = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CONTA_CONTABIL_SUPRIMENTO", "TBL_PDV_IMPRESSORAS", "CD_IMPRESSORA = " & Cd_Impressora, "", "", False)

                        '=====================================HISTORICO SUPRIMENTO - CREDITO===========================================================================================================================================
                        frm_Principal.lbl_Produto.Text = "Aguarde... Buscando Histórico Suprimento."
                        Application.DoEvents()
                        ' The history goes into the shared Codigo_Hitorico, which both the
                        ' daily-entry insert below and MontagemEntidadeContaCorrenteTrasferencia
                        ' read, so the transfer path also depends on this lookup having run.
                        Codigo_Hitorico = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_HISTORICO", "TBL_PDV_IMPRESSORAS", "CD_IMPRESSORA = " & Cd_Impressora, "", "", False)

                        ' All three codes are checked before anything is printed, so a printer row
                        ' without them stops the top-up with nothing sent.
                        If Not IsNumeric(Variaveis.Codigo_Conta_Corrente) Then
                            MsgBox("Código Conta Corrente da Impressora PDV não Configurada!" & vbCrLf & _
                                   "Verifique Cadastro da Impressora [Menu / Faturamento / Cadastros / Impressoras - PDV]", MsgBoxStyle.Exclamation, _
                                   My.Application.Info.Title)
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Me.Cursor = Cursors.Default

                            Exit Sub
                        End If

                        If Not IsNumeric(Variaveis.Codigo_Conta_Suprimento_CTB) Then
                            MsgBox("Código Conta Contábil de Suprimento da Impressora PDV não Configurada!" & vbCrLf & _
                                   "Verifique Cadastro da Impressora [Menu / Faturamento / Cadastros / Impressoras - PDV]", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Me.Cursor = Cursors.Default

                            Exit Sub
                        End If

                        If Not IsNumeric(Variaveis.Codigo_Hitorico) Then
                            MsgBox("Código do Histórico Contábil da Impressora PDV não Configurada!" & vbCrLf & _
                                   "Verifique Cadastro da Impressora [Menu / Faturamento / Cadastros / Impressoras - PDV]", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Me.Cursor = Cursors.Default

                            Exit Sub
                        End If
                    End If

                    frm_Principal.lbl_Produto.Text = "Aguarde... Executando Suprimento."
                    Application.DoEvents()

                    ' Issues the top-up per model. The pre-check Select at the top of the handler
                    ' has already refused an open coupon, so each case here goes straight to its
                    ' top-up call.
                    Select Case Codigo_Modelo_Impressora
                        Case Impressora_ECF.Pririro_MP20FI_II, Impressora_ECF.Pririro_MP20FI_II_TH, Impressora_ECF.BemaMP25FIV, Impressora_ECF.BemaMP25FIV_TH
                            Cupom = 0
                            ' Convert.ToDecimal parses with the current culture, the same culture
                            ' Formata_Campos formatted with.
                            ImpressoraECF.OperacaoNaoFiscal.ExecutarSuprimento(Convert.ToDecimal(txt_Valor.Text))
                            Cupom = ImpressoraECF.Informacao.NumeroCupom

                        Case Impressora_ECF.Daruma_ECF_01,
                            Impressora_ECF.Daruma_ECF_02,
                            Impressora_ECF.Daruma_ECF_01,
                            Impressora_ECF.Daruma_ECF_02,
                            Impressora_ECF.Daruma_ECF_01,
                            Impressora_ECF.Daruma_ECF_02
                            ' Here the amount goes as a Decimal and, unlike the FECHAMENTO
                            ' withdrawal of this group, the number is read into Cupom afterwards.
                            iRetorno = iSuprimento_ECF_Daruma(CDec(txt_Valor.Text), txt_OBS.Text)
                            If iRetorno <> 1 Then
                                If Not DarumaFramework_Mostrar_Retorno_ECF(iRetorno) Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                            Dim Retorno As String = 26
                            iRetorno = rRetornarInformacao_ECF_Daruma(Retorno, Cupom)
                            If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)

                        Case Impressora_ECF.Urano_ECF_V2_01,
                            Impressora_ECF.Urano_ECF_V2_02,
                            Impressora_ECF.URANO_ECF_V3_01,
                            Impressora_ECF.URANO_ECF_V3_02

                            ' Defined with TipoNaoFiscal "false" and type argument 1, while the
                            ' X-reading top-up of this group defines SUPRIMENTO with "true". The
                            ' define step itself is not tested; the first test follows the open
                            ' command.
                            FiscNet_Limpa_Parametros()
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeNaoFiscal", "SUPRIMENTO", 7)
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "TipoNaoFiscal", "false", 1)
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "DefineNaoFiscal")

                            'Abre Documento Não Fiscal
                            FiscNet_Limpa_Parametros()
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreCupomNaoFiscal")
                            If Not FiscNet_Verifica_iRetorno_Impressora("Suprimento/Sangria - DLLG2_ExecutaComando: AbreCupomNaoFiscal", True) Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If

                            'Emite Item Não Fiscal
                            FiscNet_Limpa_Parametros()
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeNaoFiscal", "SUPRIMENTO", 7)
                            ' Valor goes as the formatted text both in the item and in the payment
                            ' step below, so the payment covers exactly the item amount.
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "Valor", txt_Valor.Text, 9)
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "EmiteItemNaoFiscal")
                            If Not FiscNet_Verifica_iRetorno_Impressora("Suprimento/Sangria - DLLG2_ExecutaComando: EmiteItemNaoFiscal", True) Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If

                            'Finaliza Não Fiscal Compravante
                            FiscNet_Limpa_Parametros()
                            ' The top-up document is paid before it is closed, in cash
                            ' ("03"/"DINHEIRO") for the full amount. The withdrawal sequence has
                            ' no payment step.
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "CodMeioPagamento", "03", 10)
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeMeioPagamento", "DINHEIRO", 7)
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoAdicional", "", 7)
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "Valor", txt_Valor.Text, 6)
                            ' The payment command's return is not tested here; the next test is
                            ' after EncerraDocumento.
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "PagaCupom")

                            'Encerra Documento
                            FiscNet_Limpa_Parametros()
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "EncerraDocumento")
                            If Not FiscNet_Verifica_iRetorno_Impressora("Suprimento/Sangria - DLLG2_ExecutaComando: EncerraDocumento", True) Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If

                            'Número do Cupom
                            If Not FiscNet_Obtem_Retornos(Cupom, "Suprimento/Sangria ", "LeInteiro", "NomeInteiro", "COO", 7, True) Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If

                        ' Top-up for the group whose calls return 0 on success, with the same
                        ' cents text and the same counters-based number as its withdrawal.
                        Case Impressora_ECF.Epson_ECF_01, Impressora_ECF.Epson_ECF_02
                            ValorNumerico = Replace(txt_Valor.Text, ",", "")
                            ValorNumerico = Replace(ValorNumerico, ".", "")
                            ' Same cents text as the withdrawal: "1.234,50" becomes "123450".
                            iRetorno = EPSON_NaoFiscal_Fundo_Troco(ValorNumerico, 2)
                            If iRetorno <> 0 Then
                                If Not Epson_Verifica_iRetorno_Impressora("Suprimento/Sangria - EPSON_NaoFiscal_Fundo_Troco") Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                            Dim cupons_parcial As String = Space(84)
                            iRetorno = EPSON_Obter_Contadores(cupons_parcial)
                            If iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Suprimento/Sangria - EPSON_Obter_Contadores")
                            Cupom = Mid(cupons_parcial, 1, 6)
                            If iRetorno <> 0 Then
                                If Not Epson_Verifica_iRetorno_Impressora("Suprimento/Sangria - EPSON_Obter_Contadores") Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                        Case Impressora_ECF.Elgin_ECF_01, Impressora_ECF.Elgin_ECF_02
                            ' Amount text and the payment name "Dinheiro" go to the top-up call;
                            ' the number is read separately below into a six-space Cupom.
                            iRetorno = Elgin_Suprimento(txt_Valor.Text, "Dinheiro")
                            If iRetorno <> 1 Then
                                If Not Elgin_Verifica_iRetorno_Impressora("Suprimento/Sangria - Elgin_Suprimento") Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                            Cupom = Space(06)
                            iRetorno = Elgin_NumeroCupom(Cupom)
                            If iRetorno <> 1 Then
                                If Not Elgin_Verifica_iRetorno_Impressora("Suprimento/Sangria - Elgin_NumeroCupom") Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                        Case Impressora_ECF.Sweda_ECF_01, Impressora_ECF.Sweda_ECF_02
                            ValorNumerico = Replace(txt_Valor.Text, ",", "")
                            ValorNumerico = Replace(ValorNumerico, ".", "")
                            ' 14-digit zero-padded cents, e.g. "00000000123450".
                            Dim valor_sweda As String = Format(CDbl(ValorNumerico), "00000000000000")
                            iRetorno = ECF_Suprimento(valor_sweda, "Dinheiro")
                            If iRetorno <> 1 Then
                                If Not Sweda_Verifica_iRetorno_Impressora("Suprimento/Sangria - ECF_Suprimento") Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                            Cupom = Space(06)
                            iRetorno = ECF_NumeroCupom(Cupom)
                            If iRetorno <> 1 Then
                                If Not Sweda_Verifica_iRetorno_Impressora("Suprimento/Sangria - ECF_NumeroCupom") Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                        Case Impressora_ECF.Pririro_ECF_01, ' PRIRIRO
                            Impressora_ECF.Pririro_ECF_02

                            ' Formatted amount and payment name go straight to the call, as in the
                            ' group above, with no cents conversion.
                            iRetorno = Pririro_FI_Suprimento(txt_Valor.Text, "Dinheiro")
                            If iRetorno <> 1 Then
                                If Not Pririro_Verifica_iRetorno_Impressora("Suprimento/Sangria - Pririro_FI_Suprimento", False) Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                            Cupom = Space(07)
                            iRetorno = Pririro_FI_NumeroCupom(Cupom)
                            Cupom = CInt(Cupom)
                            If iRetorno <> 1 Then
                                If Not Pririro_Verifica_iRetorno_Impressora("Suprimento/Sangria - Pririro_FI_NumeroCupom", False) Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If
                    End Select

                    frm_Principal.lbl_Produto.Text = "Aguarde... Gerando Lançamento no Caixa."
                    Application.DoEvents()

                    ' A PDV repository over the shared RepositorioBaseEmpresarial instance,
                    ' created for this top-up only; it supplies the configuration lookup and, on
                    ' the transfer path, the insert.
                    Dim _repositorioPDV As Repositorio.PDV.PdvRepositorio = New Repositorio.PDV.PdvRepositorio(RepositorioBaseEmpresarial.ObterInstancia)
                    ' The configuration is looked up per company, branch, operator and serial, and
                    ' its ContabilizaSuprimento decides the posting below.
                    Dim _configuracao = _repositorioPDV.BuscarConfiguracaoSuprimento(Codigo_Empresa, Codigo_Filial, Codigo_Usuario, Nr_Fabricacao)

                    ' One of two postings always runs for a top-up. If the supply configuration
                    ' asks for accounting and the operator has a till account
                    ' (ObterContaCorrenteCaixa > 0), a transfer from the supply account into that
                    ' till account is registered. Otherwise a daily entry crediting
                    ' CD_CONTA_CORRENTE is inserted. The choice comes from
                    ' BuscarConfiguracaoSuprimento, not from X_Contabiliza_Suprimento.
                    If _configuracao.ContabilizaSuprimento AndAlso ObterContaCorrenteCaixa() > 0 Then
                        ' The entity built by MontagemEntidadeContaCorrenteTrasferencia calls
                        ' ObterContaCorrenteCaixa and ObterCodigoCaixa again, so the till account
                        ' is queried twice on this path: once in the condition and once as the
                        ' incoming account. Its history is the shared Codigo_Hitorico, read by the
                        ' lookup block above when X_Contabiliza_Suprimento is on.
                        _repositorioPDV.CadastrarEntidade(MontagemEntidadeContaCorrenteTrasferencia(_configuracao))
                    Else
                        Dim _queryContaEntradaCaixa As StringBuilder = New StringBuilder()
                        ' The column list and the SELECT values line up one to one: entity 1, the
                        ' top-up account as CD_CONTA_ENTRADA, company, branch, till account, the
                        ' user twice, history, four timestamps, the reference text, Cupom, the
                        ' amount, the serial, the literal 17 and the observation, eighteen values
                        ' in all.
                        _queryContaEntradaCaixa.AppendLine("INSERT INTO TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS (CD_ENTIDADE,              CD_CONTA_ENTRADA,       CD_EMPRESA,       CD_FILIAL,       CD_CONTA_CORRENTE,       CD_USUARIO,     CD_USUARIOAT,      CD_HISTORICO,     DT_LANCAMENTO,       DT_CONTABIL,       DT_CADASTRO,    DT_ATUALIZACAO,     DS_REFERENTE,  NR_DOCUMENTO,                                   VL_ENTRADA,          NR_SERIE_ECF, CD_ORIGEM_DADOS,             DS_OBS)")
                        ' CD_ENTIDADE is written as 1. The entry, accounting, registration and
                        ' update dates all take CURRENT_TIMESTAMP from the database server. The
                        ' amount uses the same CDbl and "," to "." conversion as the withdrawal:
                        ' "1.234,50" is written as 1234.5.
                        _queryContaEntradaCaixa.AppendLine(String.Format("                                                      SELECT            1, {0}, {1}, {2}, {3}, {4}, {5}, {6}, CURRENT_TIMESTAMP, CURRENT_TIMESTAMP, CURRENT_TIMESTAMP, CURRENT_TIMESTAMP, 'SUPRIMENTO PDV', {7}, {8}, '{9}',              17, '{10}'", _
                                                                            Variaveis.Codigo_Conta_Suprimento_CTB, _
                                                                            Variaveis.Codigo_Empresa, _
                                                                            Variaveis.Codigo_Filial, _
                                                                            Codigo_Conta_Corrente, _
                                                                            Variaveis.Codigo_Usuario, _
                                                                            Variaveis.Codigo_Usuario, _
                                                                            Variaveis.Codigo_Hitorico, _
                                                                            Cupom, _
                                                                            Replace(CDbl(txt_Valor.Text), ",", "."), _
                                                                            Variaveis.Nr_Fabricacao_ECF, _
                                                                            Replace(txt_OBS.Text, "'", "''")))

                        ' Written through the shared instance rather than _repositorioPDV. The
                        ' string reaches the database as built, so the codes it holds must be
                        ' numeric text and the observation already has its quotes doubled.
                        RepositorioBaseEmpresarial.ObterInstancia.Query(_queryContaEntradaCaixa.ToString)
                    End If

                    ' For a top-up the day-balance adjustment runs after the printer and the
                    ' posting, with type "SUPRIMENTO". For the withdrawal it runs before printing.
                    If CDec(txt_Valor.Text) > 0 Then
                        If Vl_Solicitar_Sangria > 0 Then 'Abate Sangria do Saldo no Estoque Dia Caixa
                            Atualiza_Saldo_Dia_Sangria(CDec(txt_Valor.Text), "SUPRIMENTO")
                        End If
                    End If

                    ' Recorded after the posting and the balance update and before report type 1,
                    ' with the observation text, as the SANGRIA record is.
                    frm_Principal.Grava_Demais_Documentos("CN", "Dinheiro", txt_Valor.Text, False, "SUPRIMENTO", "", "Dinheiro", txt_OBS.Text)

                    frm_Principal.lbl_Produto.Text = "Suprimento de Caixa Efetuado Com Sucesso."

                    ' Report type 1 prints the float receipt, under the top-up report's flag.
                    If X_Imprime_Relatorio_Suprimento = True Then
                        Imprime_Relatorio_Sangria_Suprimento(1) ' Imprime Relatório Gerencial do Suprimento
                    End If
                End If

                ' Disposed whether or not an amount was entered, as in the SANGRIA branch.
                Me.Dispose()
            Else ' LEITURA X
                ' Any Tag other than the three names reaches this X-reading branch, including
                ' Nothing, which Load also treats as the X-reading case.
                frm_Principal.lbl_Produto.Text = "Aguarde... Imprimindo Leitura X."
                Application.DoEvents()

                ' IMPRIME (X)
                Select Case Codigo_Modelo_Impressora
                    Case Impressora_ECF.Pririro_MP20FI_II,
                        Impressora_ECF.Pririro_MP20FI_II_TH,
                        Impressora_ECF.BemaMP25FIV,
                        Impressora_ECF.BemaMP25FIV_TH
                        ' Pending-Z flag in a one-character buffer. When set, ReducaoZ_Global is
                        ' tried once and the flag is read again. If it is still set, the X reading
                        ' is refused and the window closed.
                        Dim Aux_FECHADO As String = Space(1)
                        ' The one-space buffer is filled by the call. If it still holds only the
                        ' space, CDbl below throws, and the handler's Catch reports it and
                        ' disposes the window.
                        iRetorno = Pririro_FI_VerificaZPendente(Aux_FECHADO)
                        If iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Get Verifica Z Pendente - Pririro_FI_VerificaZPendente", False)

                        If CDbl(Aux_FECHADO) = 1 Then
                            frm_Principal.ReducaoZ_Global()
                        End If

                        ' Read again after the possible reduction, so a reduction that did not
                        ' clear the flag is caught before the X reading prints.
                        iRetorno = Pririro_FI_VerificaZPendente(Aux_FECHADO)
                        If iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Suprimento/Sangria - Pririro_FI_VerificaZPendente", False)

                        If CDbl(Aux_FECHADO) = 1 Then
                            MsgBox("Redução Z Pendente! Impossível Continuar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            frm_Principal.lbl_Produto.Text = "Redução Z Pendente!"
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Me.Cursor = Cursors.Default
                            ' Both buttons are re-enabled just above, so FormClosing lets this
                            ' Close through.
                            Me.Close()

                            Exit Sub
                        End If

                        ImpressoraECF.RelatoriosFiscais.ImprimirLeituraX(100)

                        If iRetorno <> 1 Then
                            If Not Pririro_Verifica_iRetorno_Impressora("Suprimento/Sangria - Pririro_FI_LeituraX", False) Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If
                        End If

                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Demais Documentos - LX."
                        frm_Principal.lbl_Produto.Text = "Aguarde... Atualizando Demais Documentos - LX."
                        ' The "LX" record is written only after the X reading call, with every
                        ' other value empty.
                        frm_Principal.Grava_Demais_Documentos("LX", "", "", False, "", "", "", "")

                    Case Impressora_ECF.Daruma_ECF_01,
                        Impressora_ECF.Daruma_ECF_02,
                        Impressora_ECF.Daruma_ECF_01,
                        Impressora_ECF.Daruma_ECF_02,
                        Impressora_ECF.Daruma_ECF_01,
                        Impressora_ECF.Daruma_ECF_02
                        ' Two-character flag buffer; the same check, reduce and re-check pattern
                        ' follows, with the framework message helper only reporting failed reads.
                        Dim Aux_FECHADO As String = Space(02)
                        iRetorno = rVerificarReducaoZ_ECF_Daruma(Aux_FECHADO)
                        If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)

                        If CDbl(Aux_FECHADO) = 1 Then
                            frm_Principal.ReducaoZ_Global()
                        End If

                        iRetorno = rVerificarReducaoZ_ECF_Daruma(Aux_FECHADO)
                        If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)

                        If CDbl(Aux_FECHADO) = 1 Then
                            MsgBox("Redução Z Pendente! Impossível Continuar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            frm_Principal.lbl_Produto.Text = "Redução Z Pendente!"
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Me.Cursor = Cursors.Default
                            Me.Close()

                            Exit Sub
                        End If

                        ' The native X-reading call runs only after both pending-Z reads; its
                        ' failure is tested with the framework message helper like the other calls
                        ' of this group.
                        iRetorno = iLeituraX_ECF_Daruma()
                        If iRetorno <> 1 Then
                            If Not DarumaFramework_Mostrar_Retorno_ECF(iRetorno) Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If
                        End If

                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Demais Documentos - LX."
                        frm_Principal.lbl_Produto.Text = "Aguarde... Atualizando Demais Documentos - LX."
                        frm_Principal.Grava_Demais_Documentos("LX", "", "", False, "", "", "", "")

                    Case Impressora_ECF.Urano_ECF_V2_01,
                        Impressora_ECF.Urano_ECF_V2_02,
                        Impressora_ECF.URANO_ECF_V3_01,
                        Impressora_ECF.URANO_ECF_V3_02
                        ' The three reads are the same as in the FECHAMENTO pending-Z test:
                        ' open-day indicator, current date and opening date, each ending the
                        ' confirmation on a failed read.
                        Dim Dia_Aberto As String = String.Empty
                        If Not FiscNet_Obtem_Retornos(Dia_Aberto, "Load Sistema", "LeIndicador", "NomeIndicador", "DiaAberto", 7, True) Then
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Me.Cursor = Cursors.Default

                            Exit Sub
                        End If

                        Dim Data As String = String.Empty
                        If Not FiscNet_Obtem_Retornos(Data, "Load Sistema", "LeData", "NomeData", "Data", 7, True) Then
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Me.Cursor = Cursors.Default

                            Exit Sub
                        End If

                        Dim DataAbertura As String = String.Empty
                        If Not FiscNet_Obtem_Retornos(DataAbertura, "Load Sistema", "LeData", "NomeData", "DataAbertura", 7, True) Then
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Me.Cursor = Cursors.Default

                            Exit Sub
                        End If

                        ' For this model a pending Z is reduced and the X reading continues in the
                        ' same confirmation. The other models refuse after their second check.
                        ' After the reduction, a document still open stops the reading.
                        If Data <> DataAbertura And Dia_Aberto = "1" Then
                            MsgBox("REDUÇÃO Z PENDENTE!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            frm_Principal.lbl_Produto.Text = "Redução Z Pendente!"

                            'REDUÇÃO Z PENDENTE - GERA REDUÇÃO E ABRE O CAIXA
                            frm_Principal.ReducaoZ_Global()

                            Dim Status As String = String.Empty
                            If Not FiscNet_Obtem_Retornos(Status, "Suprimento/Sangria", "LeIndicador", "NomeIndicador", "DocumentoAberto", 7, True) Then Exit Sub
                            If Status = "1" Then
                                MsgBox("CUPOM FISCAL ABERTO! TRANSAÇÃO NÃO PODE SER REALIZADA.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Exit Sub
                            End If

                            'Emite Leitura X
                            FiscNet_Limpa_Parametros()
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "EmiteLeituraX")
                            If Not FiscNet_Verifica_iRetorno_Impressora("Leitura X - DLLG2_ExecutaComando: EmiteLeituraX", True) Then Exit Sub

                            ' Current date, opening date and open-day are read again after the X
                            ' reading; a failed read exits before the LX record is written.
                            Data = ""
                            If Not FiscNet_Obtem_Retornos(Data, "Load Sistema", "LeData", "NomeData", "Data", 7, True) Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If

                            DataAbertura = ""
                            If Not FiscNet_Obtem_Retornos(DataAbertura, "Load Sistema", "LeData", "NomeData", "DataAbertura", 7, True) Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If
                            Dia_Aberto = ""
                            If Not FiscNet_Obtem_Retornos(Dia_Aberto, "Load Sistema", "LeIndicador", "NomeIndicador", "DiaAberto", 7, True) Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If
                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Demais Documentos - LX."
                            frm_Principal.lbl_Produto.Text = "Aguarde... Atualizando Demais Documentos - LX."
                            ' The LX record is written only after the X reading and the three
                            ' refreshed reads have all succeeded.
                            frm_Principal.Grava_Demais_Documentos("LX", "", "", False, "", "", "", "")
                        Else
                            'IMPRIME
                            If Data <> DataAbertura And Dia_Aberto = "1" Then
                                MsgBox("REDUÇÃO Z PENDENTE!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                frm_Principal.lbl_Produto.Text = "Redução Z Pendente!"
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default
                                Me.Close()
                                Exit Sub
                            End If

                            'Emite Leitura X
                            FiscNet_Limpa_Parametros()
                            ' Reached when the dates agree or the day is closed: the X reading
                            ' prints straight away, with no reduction, and the LX record follows.
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "EmiteLeituraX")
                            If Not FiscNet_Verifica_iRetorno_Impressora("Suprimento/Sangria - DLLG2_ExecutaComando: EmiteLeituraX", True) Then Exit Sub

                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Demais Documentos - LX."
                            frm_Principal.lbl_Produto.Text = "Aguarde... Atualizando Demais Documentos - LX."
                            frm_Principal.Grava_Demais_Documentos("LX", "", "", False, "", "", "", "")
                        End If

                    Case Impressora_ECF.Epson_ECF_01, Impressora_ECF.Epson_ECF_02
                        Dim Aux_FECHADO As String = Space(70)
                        iRetorno = EPSON_Obter_Dados_Jornada(Aux_FECHADO)
                        ' Character 66 of the 70-character day-data buffer is read as the
                        ' pending-Z flag. The text "1" compares equal to the number 1 under VB's
                        ' conversion rules.
                        If Mid(Aux_FECHADO, 66, 1) = 1 Then
                            frm_Principal.ReducaoZ_Global()
                        End If

                        ' Read again after the possible reduction; CDbl now converts character 66
                        ' before the comparison with 1.
                        iRetorno = EPSON_Obter_Dados_Jornada(Aux_FECHADO)
                        If iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Get Verifica Z Pendente - EPSON_RelatorioFiscal_Abrir_Dia")

                        If CDbl(Mid(Aux_FECHADO, 66, 1)) = 1 Then
                            MsgBox("Redução Z Pendente! Impossível Continuar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            frm_Principal.lbl_Produto.Text = "Redução Z Pendente!"
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Me.Cursor = Cursors.Default
                            Me.Close()

                            Exit Sub
                        End If

                        ' For this group the X reading is this fiscal-report call, whose return is
                        ' 0 on success; a failure the helper does not accept stops before the LX
                        ' record.
                        iRetorno = EPSON_RelatorioFiscal_Abrir_Dia()
                        If iRetorno <> 0 Then
                            If Not Epson_Verifica_iRetorno_Impressora("Suprimento/Sangria - EPSON_RelatorioFiscal_Abrir_Dia") Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If
                        End If

                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Demais Documentos - LX."
                        frm_Principal.lbl_Produto.Text = "Aguarde... Atualizando Demais Documentos - LX."
                        frm_Principal.Grava_Demais_Documentos("LX", "", "", False, "", "", "", "")

                    Case Impressora_ECF.Elgin_ECF_01, Impressora_ECF.Elgin_ECF_02
                        Dim iRetorno_Impressora As Long
                        ' No reduction is attempted for this model, and a pending Z refuses the X
                        ' reading straight away.
                        iRetorno = Elgin_VerificaZPendente(iRetorno_Impressora)
                        ' The flag lands in the Long passed by reference. A failed call is only
                        ' reported, so the flag test still runs on the value the variable holds, 0
                        ' if the call did not write it.
                        If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("Suprimento/Sangria - Elgin_VerificaZPendente")

                        If iRetorno_Impressora = 1 Then
                            MsgBox("Redução Z Pendente! Impossível Continuar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            frm_Principal.lbl_Produto.Text = "Redução Z Pendente!"
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Me.Cursor = Cursors.Default
                            Me.Close()

                            Exit Sub
                        End If
                        ' The native X reading for this group; a failure the helper does not
                        ' accept exits before the LX record.
                        iRetorno = Elgin_LeituraX()
                        If iRetorno <> 1 Then
                            If Not Elgin_Verifica_iRetorno_Impressora("Suprimento/Sangria - Elgin_LeituraX") Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If
                        End If

                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Demais Documentos - LX."
                        frm_Principal.lbl_Produto.Text = "Aguarde... Atualizando Demais Documentos - LX."
                        frm_Principal.Grava_Demais_Documentos("LX", "", "", False, "", "", "", "")

                    Case Impressora_ECF.Sweda_ECF_01, Impressora_ECF.Sweda_ECF_02
                        ' Two-character buffer with the same check, reduce and re-check pattern;
                        ' CDbl needs a digit in it, as with the one-character buffers.
                        Dim Aux_FECHADO As String = Space(02)
                        iRetorno = ECF_VerificaZPendente(Aux_FECHADO)
                        If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("Suprimento/Sangria - ECF_VerificaZPendente")

                        If CDbl(Aux_FECHADO) = 1 Then
                            frm_Principal.ReducaoZ_Global()
                        End If

                        iRetorno = ECF_VerificaZPendente(Aux_FECHADO)
                        If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("Suprimento/Sangria - ECF_VerificaZPendente")

                        If CDbl(Aux_FECHADO) = 1 Then
                            MsgBox("Redução Z Pendente! Impossível Continuar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            frm_Principal.lbl_Produto.Text = "Redução Z Pendente!"
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Me.Cursor = Cursors.Default
                            Me.Close()

                            Exit Sub
                        End If

                        iRetorno = ECF_LeituraX()
                        If iRetorno <> 1 Then
                            If Not Sweda_Verifica_iRetorno_Impressora("Suprimento/Sangria - ECF_LeituraX") Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If
                        End If

                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Demais Documentos - LX."
                        frm_Principal.lbl_Produto.Text = "Aguarde... Atualizando Demais Documentos - LX."
                        frm_Principal.Grava_Demais_Documentos("LX", "", "", False, "", "", "", "")

                    Case Impressora_ECF.Pririro_ECF_01, Impressora_ECF.Pririro_ECF_02 'PRIRIRO
                        ' One-character buffer read by the same pending-Z call as the first group
                        ' of this Select; this group repeats that pattern but prints with the
                        ' native X-reading call.
                        Dim Aux_FECHADO As String = Space(01)
                        iRetorno = Pririro_FI_VerificaZPendente(Aux_FECHADO)
                        If iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Get Verifica Z Pendente - Pririro_FI_VerificaZPendente", False)

                        If CDbl(Aux_FECHADO) = 1 Then
                            frm_Principal.ReducaoZ_Global()
                        End If

                        iRetorno = Pririro_FI_VerificaZPendente(Aux_FECHADO)
                        If iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Suprimento/Sangria - Pririro_FI_VerificaZPendente", False)

                        If CDbl(Aux_FECHADO) = 1 Then
                            MsgBox("Redução Z Pendente! Impossível Continuar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            frm_Principal.lbl_Produto.Text = "Redução Z Pendente!"
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Me.Cursor = Cursors.Default
                            Me.Close()

                            Exit Sub
                        End If

                        iRetorno = Pririro_FI_LeituraX()
                        If iRetorno <> 1 Then
                            If Not Pririro_Verifica_iRetorno_Impressora("Suprimento/Sangria - Pririro_FI_LeituraX", False) Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If
                        End If

                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Demais Documentos - LX."
                        frm_Principal.lbl_Produto.Text = "Aguarde... Atualizando Demais Documentos - LX."
                        ' Every model group in this Select ends with the same LX record, written
                        ' with empty values after a successful reading. Models with no case here
                        ' print no reading and write no LX record.
                        frm_Principal.Grava_Demais_Documentos("LX", "", "", False, "", "", "", "")
                End Select

                ' An amount typed with the X reading is issued as a top-up. Unlike the SUPRIMENTO
                ' branch, the daily entry here is written only when X_Contabiliza_Suprimento is
                ' on.
                If CDec(txt_Valor.Text) > 0 Then
                    If X_Contabiliza_Suprimento = True Then
                        '===================================ATUALIZA FINANCEIRO CONTA CORRENTE CONTABIL PARA SUPRIMENTO====================================================================================================================================
                        frm_Principal.lbl_Produto.Text = "Aguarde... Buscando Conta Contábil Suprimento."
                        Application.DoEvents()

                        'BUSCA CONTA CORRENTE DA IMPRESSORA PARA SABER SE TEM CCC PARA SANGRIA,SUPRIMENTO E VENDAS (CASO HAJA)
                        Codigo_Conta_Suprimento_CTB = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CONTA_CONTABIL_SUPRIMENTO", "TBL_PDV_IMPRESSORAS", "CD_IMPRESSORA = " & Cd_Impressora, "", "", False)

                        '====================================CCC SUPRIMENTO===============================================================================================================================================================
                        frm_Principal.lbl_Produto.Text = "Aguarde... Buscando Conta Corrente Suprimento."
                        Application.DoEvents()
                        ' The three printer columns are the same as in the SUPRIMENTO branch, read
                        ' in a different order; each goes into a shared variable that the insert
                        ' below concatenates.
                        Codigo_Conta_Corrente = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CONTA_CORRENTE", "TBL_PDV_IMPRESSORAS", "CD_IMPRESSORA = " & Cd_Impressora, "", "", False)

                        '=====================================HISTORICO SUPRIMENTO - CREDITO===========================================================================================================================================
                        frm_Principal.lbl_Produto.Text = "Aguarde... Buscando Histórico Suprimento."
                        Application.DoEvents()
                        Codigo_Hitorico = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_HISTORICO", "TBL_PDV_IMPRESSORAS", "CD_IMPRESSORA = " & Cd_Impressora, "", "", False)


                        If Not IsNumeric(Variaveis.Codigo_Conta_Corrente) Then
                            MsgBox("Código Conta Corrente da Impressora PDV não Configurada!" & vbCrLf & _
                                   "Verifique Cadastro da Impressora [Menu / Faturamento / Cadastros / Impressoras - PDV]", MsgBoxStyle.Exclamation, _
                                   My.Application.Info.Title)
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Me.Cursor = Cursors.Default

                            Exit Sub
                        End If

                        If Not IsNumeric(Variaveis.Codigo_Conta_Suprimento_CTB) Then
                            MsgBox("Código Conta Contábil da Impressora PDV não Configurada!" & vbCrLf & _
                                   "Verifique Cadastro da Impressora [Menu / Faturamento / Cadastros / Impressoras - PDV]", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Me.Cursor = Cursors.Default

                            Exit Sub
                        End If

                        If Not IsNumeric(Variaveis.Codigo_Hitorico) Then
                            MsgBox("Código do Histórico Contábil da Impressora PDV não Configurada!" & vbCrLf & _
                                   "Verifique Cadastro da Impressora [Menu / Faturamento / Cadastros / Impressoras - PDV]", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            btn_Confirmar.Enabled = True
                            btn_Cancelar.Enabled = True
                            Me.Cursor = Cursors.Default

                            Exit Sub
                        End If
                    End If

                    frm_Principal.lbl_Produto.Text = "Aguarde... Executando Suprimento."
                    Application.DoEvents()

                    ' Unlike the SUPRIMENTO branch, this Select also has cases that build a plain
                    ' text receipt in sbImprimir_Direto and print it with Imprimir_Direto, with
                    ' Cupom set to "0".
                    Select Case Codigo_Modelo_Impressora
                        ' Here ExecutarSuprimento receives the formatted text, whereas the
                        ' SUPRIMENTO branch converts it with Convert.ToDecimal first.
                        Case Impressora_ECF.Pririro_MP20FI_II,
                            Impressora_ECF.Pririro_MP20FI_II_TH,
                            Impressora_ECF.BemaMP25FIV,
                            Impressora_ECF.BemaMP25FIV_TH
                            Cupom = 0
                            ImpressoraECF.OperacaoNaoFiscal.ExecutarSuprimento(txt_Valor.Text)
                            Cupom = ImpressoraECF.Informacao.NumeroCupom

                        Case Impressora_ECF.Daruma_ECF_01,
                            Impressora_ECF.Daruma_ECF_02,
                            Impressora_ECF.Daruma_ECF_01,
                            Impressora_ECF.Daruma_ECF_02,
                            Impressora_ECF.Daruma_ECF_01,
                            Impressora_ECF.Daruma_ECF_02

                            ' No document number is read after this top-up, so Cupom keeps the
                            ' value set before this Select.
                            iRetorno = iSuprimento_ECF_Daruma(txt_Valor.Text, txt_OBS.Text)
                            ' A failed top-up stops only when the helper returns False; if the
                            ' helper accepts the failure, the posting below still runs with Cupom
                            ' unchanged.
                            If iRetorno <> 1 Then
                                If Not DarumaFramework_Mostrar_Retorno_ECF(iRetorno) Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default
                                    Exit Sub
                                End If
                            End If

                        Case Impressora_ECF.Urano_ECF_V2_01,
                            Impressora_ECF.Urano_ECF_V2_02,
                            Impressora_ECF.URANO_ECF_V3_01,
                            Impressora_ECF.URANO_ECF_V3_02

                            FiscNet_Limpa_Parametros()
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeNaoFiscal", "SUPRIMENTO", 7)
                            ' SUPRIMENTO is defined with TipoNaoFiscal "true" here, against
                            ' "false" in the SUPRIMENTO branch; the rest of the sequence,
                            ' including the cash payment step, is the same.
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "TipoNaoFiscal", "true", 7)
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "DefineNaoFiscal")

                            'Abre Documento Não Fiscal
                            FiscNet_Limpa_Parametros()
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreCupomNaoFiscal")
                            If Not FiscNet_Verifica_iRetorno_Impressora("Suprimento/Sangria - DLLG2_ExecutaComando: AbreCupomNaoFiscal", True) Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If

                            'Emite Item Não Fiscal
                            FiscNet_Limpa_Parametros()
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeNaoFiscal", "SUPRIMENTO", 7)
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "Valor", txt_Valor.Text, 9)
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "EmiteItemNaoFiscal")
                            If Not FiscNet_Verifica_iRetorno_Impressora("Suprimento/Sangria - DLLG2_ExecutaComando: EmiteItemNaoFiscal", True) Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If

                            'Finaliza Não Fiscal Compravante
                            FiscNet_Limpa_Parametros()
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "CodMeioPagamento", "03", 10)
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeMeioPagamento", "DINHEIRO", 7)
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoAdicional", "", 7)
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "Valor", txt_Valor.Text, 6)
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "PagaCupom")

                            'Encerra Documento
                            FiscNet_Limpa_Parametros()
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "EncerraDocumento")
                            If Not FiscNet_Verifica_iRetorno_Impressora("Suprimento/Sangria - DLLG2_ExecutaComando: EncerraDocumento", True) Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If

                            'Número do Cupom
                            If Not FiscNet_Obtem_Retornos(Cupom, "Suprimento/Sangria ", "LeInteiro", "NomeInteiro", "COO", 7, True) Then
                                btn_Confirmar.Enabled = True
                                btn_Cancelar.Enabled = True
                                Me.Cursor = Cursors.Default

                                Exit Sub
                            End If

                        Case Impressora_ECF.Epson_ECF_01, Impressora_ECF.Epson_ECF_02
                            ValorNumerico = Replace(txt_Valor.Text, ",", "")
                            ValorNumerico = Replace(ValorNumerico, ".", "")
                            iRetorno = EPSON_NaoFiscal_Fundo_Troco(ValorNumerico, 2)
                            If iRetorno <> 0 Then
                                If Not Epson_Verifica_iRetorno_Impressora("Suprimento/Sangria - EPSON_NaoFiscal_Fundo_Troco") Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                            Dim cupons_parcial As String = Space(84)
                            iRetorno = EPSON_Obter_Contadores(cupons_parcial)
                            If iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Suprimento/Sangria - EPSON_Obter_Contadores")
                            Cupom = Mid(cupons_parcial, 1, 6)
                            If iRetorno <> 0 Then
                                If Not Epson_Verifica_iRetorno_Impressora("Suprimento/Sangria - EPSON_Obter_Contadores") Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                        Case Impressora_ECF.Elgin_ECF_01, Impressora_ECF.Elgin_ECF_02
                            iRetorno = Elgin_Suprimento(txt_Valor.Text, "Dinheiro")
                            If iRetorno <> 1 Then
                                If Not Elgin_Verifica_iRetorno_Impressora("Suprimento/Sangria - Elgin_Suprimento") Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                            Cupom = Space(06)
                            iRetorno = Elgin_NumeroCupom(Cupom)
                            If iRetorno <> 1 Then
                                If Not Elgin_Verifica_iRetorno_Impressora("Suprimento/Sangria - Elgin_NumeroCupom") Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                        Case Impressora_ECF.Sweda_ECF_01, Impressora_ECF.Sweda_ECF_02
                            ValorNumerico = Replace(txt_Valor.Text, ",", "")
                            ValorNumerico = Replace(ValorNumerico, ".", "")
                            Dim valor_sweda As String = Format(CDbl(ValorNumerico), "00000000000000")
                            iRetorno = ECF_Suprimento(valor_sweda, "Dinheiro")
                            If iRetorno <> 1 Then
                                If Not Sweda_Verifica_iRetorno_Impressora("Suprimento/Sangria - ECF_Suprimento") Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                            Cupom = Space(06)
                            iRetorno = ECF_NumeroCupom(Cupom)
                            If iRetorno <> 1 Then
                                If Not Sweda_Verifica_iRetorno_Impressora("Suprimento/Sangria - ECF_NumeroCupom") Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                        ' This case prints a plain-text receipt instead of a fiscal document.
                        ' Setting Cupom to "0" keeps the unquoted NR_DOCUMENTO of the daily entry
                        ' below a valid number.
                        Case Impressora_ECF.VMC ' V.M.C

                            'ATRIBUI CUPOM COM ZERO P/ DAR CONTINUIDADE SEM PROBLEMA
                            Cupom = "0"
                            ' Date and time on the receipt come from the server through
                            ' Busca_DataHora_Servidor, not from the workstation.
                            Dim AuxHora As String = Busca_DataHora_Servidor(4)


                            frm_Principal.st_Status.Text = "Aguarde... Imprimindo Suprimento."
                            Application.DoEvents()

                            ' The receipt is appended to the shared sbImprimir_Direto, which
                            ' Imprimir_Direto then prints; company and branch codes, till number
                            ' and printer serial head it.
                            sbImprimir_Direto.Append("Empresa:" & Codigo_Empresa & " Filial:" & Codigo_Filial & vbCrLf)
                            sbImprimir_Direto.Append("Caixa:" & Nr_Caixa_ECF &
                                      " Número Série:" & Nr_Fabricacao_ECF & vbCrLf)
                            sbImprimir_Direto.Append("+----------------------------------------------+" & vbCrLf)
                            ' The server date-time text sits between two bars, without padding to
                            ' the border width.
                            sbImprimir_Direto.Append("|" & AuxHora & "|" & vbCrLf)
                            sbImprimir_Direto.Append("+----------------------------------------------+" & vbCrLf)
                            sbImprimir_Direto.Append(vbCrLf)
                            ' Marks the receipt as non-fiscal; no fiscal counter is read for this
                            ' case.
                            sbImprimir_Direto.Append("NÃO É DOCUMENTO FISCAL" & vbCrLf)
                            sbImprimir_Direto.Append(vbCrLf)
                            sbImprimir_Direto.Append("COMPROVANTE NÃO-FISCAL" & vbCrLf)
                            sbImprimir_Direto.Append(vbCrLf)
                            ' The amount is printed as CDec renders it in the current culture,
                            ' without group separators.
                            sbImprimir_Direto.Append("001 Suprimento   CON:0001        " & CDec(txt_Valor.Text) & vbCrLf)
                            sbImprimir_Direto.Append("              -----------------------------------------" & vbCrLf)
                            sbImprimir_Direto.Append("TOTAL         R$" & CDec(txt_Valor.Text) & vbCrLf)
                            sbImprimir_Direto.Append("+----------------------------------------------+" & vbCrLf)
                            sbImprimir_Direto.Append("                 WWW.VENDAS.EXAMPLE             " & vbCrLf)

                            Imprimir_Direto()

                        Case Impressora_ECF.Pririro_ECF_01, ' PRIRIRO
                            Impressora_ECF.Pririro_ECF_02

                            iRetorno = Pririro_FI_Suprimento(txt_Valor.Text, "Dinheiro")
                            If iRetorno <> 1 Then
                                If Not Pririro_Verifica_iRetorno_Impressora("Suprimento/Sangria - Pririro_FI_Suprimento", False) Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If


                            Cupom = Space(07)
                            iRetorno = Pririro_FI_NumeroCupom(Cupom)
                            ' As in the SUPRIMENTO branch, CInt converts the seven-character
                            ' buffer directly, e.g. "0001234" to "1234".
                            Cupom = CInt(Cupom)
                            If iRetorno <> 1 Then
                                If Not Pririro_Verifica_iRetorno_Impressora("Suprimento/Sangria - Pririro_FI_NumeroCupom", False) Then
                                    btn_Confirmar.Enabled = True
                                    btn_Cancelar.Enabled = True
                                    Me.Cursor = Cursors.Default

                                    Exit Sub
                                End If
                            End If

                        ' Same plain-text receipt as the case above, with Cupom "0" and the server
                        ' date-time.
                        Case Impressora_ECF.NFCe_SAT

                            'ATRIBUI CUPOM COM ZERO P/ DAR CONTINUIDADE SEM PROBLEMA
                            Cupom = "0"
                            Dim AuxHora As String = Busca_DataHora_Servidor(4)


                            frm_Principal.st_Status.Text = "Aguarde... Imprimindo Suprimento."
                            Application.DoEvents()

                            sbImprimir_Direto.Append("Empresa:" & Codigo_Empresa & " Filial:" & Codigo_Filial & vbCrLf)
                            sbImprimir_Direto.Append("Caixa:" & Nr_Caixa_ECF &
                                      " Número Série:" & Nr_Fabricacao_ECF & vbCrLf)
                            sbImprimir_Direto.Append("+----------------------------------------------+" & vbCrLf)
                            sbImprimir_Direto.Append("|" & AuxHora & "|" & vbCrLf)
                            sbImprimir_Direto.Append("+----------------------------------------------+" & vbCrLf)
                            sbImprimir_Direto.Append(vbCrLf)
                            sbImprimir_Direto.Append("NÃO É DOCUMENTO FISCAL" & vbCrLf)
                            sbImprimir_Direto.Append(vbCrLf)
                            sbImprimir_Direto.Append("COMPROVANTE NÃO-FISCAL" & vbCrLf)
                            sbImprimir_Direto.Append(vbCrLf)
                            sbImprimir_Direto.Append("001 Suprimento   CON:0001        " & CDec(txt_Valor.Text) & vbCrLf)
                            sbImprimir_Direto.Append("              -----------------------------------------" & vbCrLf)
                            sbImprimir_Direto.Append("TOTAL         R$" & CDec(txt_Valor.Text) & vbCrLf)
                            sbImprimir_Direto.Append("+----------------------------------------------+" & vbCrLf)
                            sbImprimir_Direto.Append("               WWW.VENDAS.EXAMPLE               " & vbCrLf)

                            Imprimir_Direto()

                    End Select

                    frm_Principal.lbl_Produto.Text = "Aguarde... Gerando Lançamento no Caixa."
                    Application.DoEvents()
                    ' Written with the codes that the lookup block above put in the shared
                    ' variables. Unlike the SUPRIMENTO branch, the dates come from
                    ' Busca_DataHora_Servidor rather than CURRENT_TIMESTAMP.
                    If X_Contabiliza_Suprimento = True Then
                        'GRAVA LANCAMENTO NO FINANCEIRO NO CAIXA
                        frm_Principal.lbl_Produto.Text = "Aguarde... Gravando Suprimento Caixa Diário."
                        Application.DoEvents()

                        ' The four dates are written as six-digit yyMMdd text, and
                        ' Busca_DataHora_Servidor(1) is called once per column. Cupom goes in
                        ' unquoted, so it must hold a number.
                        RepositorioBaseEmpresarial.ObterInstancia.Query(
                                        "INSERT INTO DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS (" &
                                        "CD_ENTIDADE," &
                                        "      CD_CONTA_ENTRADA," &
                                        "                     CD_EMPRESA," &
                                        "             CD_FILIAL," &
                                        "             CD_CONTA_CORRENTE," &
                                        "             CD_USUARIO," &
                                        "             CD_USUARIOAT," &
                                        "            CD_HISTORICO," &
                                        "             DT_LANCAMENTO," &
                                        "                                          DT_CONTABIL," &
                                        "                                            DT_CADASTRO," &
                                        "                                            DT_ATUALIZACAO," &
                                        "                                     DS_REFERENTE," &
                                        "          NR_DOCUMENTO," &
                                        "        VL_ENTRADA," &
                                        "                                          NR_SERIE_ECF," &
                                        "                CD_ORIGEM_DADOS," &
                                        " DS_OBS)" &
                                        "SELECT" &
                                        "                                                             1,            " &
                                        Codigo_Conta_Suprimento_CTB & ",  " &
                                        Codigo_Empresa & ", " &
                                        Codigo_Filial & ", " &
                                        Codigo_Conta_Corrente & ", " &
                                        Codigo_Usuario & ", " &
                                        Codigo_Usuario & ",  " &
                                        Codigo_Hitorico & ", " &
                                        "'" & Format(Busca_DataHora_Servidor(1), "yyMMdd") & "', " &
                                        "'" & Format(Busca_DataHora_Servidor(1), "yyMMdd") & "', " &
                                        "'" & Format(Busca_DataHora_Servidor(1), "yyMMdd") & "', " &
                                        "'" & Format(Busca_DataHora_Servidor(1), "yyMMdd") & "', " &
                                        "'SUPRIMENTO PDV',   " &
                                        Cupom & ", " &
                                        Replace(CDbl(txt_Valor.Text), ",", ".") & ", '" &
                                        Nr_Fabricacao_ECF & "', 17,         '" & Replace(txt_OBS.Text, "'", "''") & "'")
                    End If

                    ' Da Baixa o Valor como Sangria no Estoque Sempre que seu Valor Passar o Conf. da Tela Configuraçoes/Pdv
                    If CDec(txt_Valor.Text) > 0 Then
                        ' For the X-reading top-up the day balance is updated after the posting,
                        ' in the same order as the SUPRIMENTO branch.
                        If Vl_Solicitar_Sangria > 0 Then 'Abate Sangria do Saldo no Estoque Dia Caixa
                            Atualiza_Saldo_Dia_Sangria(CDec(txt_Valor.Text), "SUPRIMENTO")
                        End If
                    End If
                    ' Suprimento é Gravado Com TD= CN = CREDITO
                    frm_Principal.Grava_Demais_Documentos("CN", "Dinheiro", txt_Valor.Text, False, "SUPRIMENTO", "", "Dinheiro", "")

                    ' Report type 0 is printed here, the layout with the day's takings and the
                    ' float.
                    If X_Imprime_Relatorio_Sangria = True Then
                        Imprime_Relatorio_Sangria_Suprimento(0) ' Imprime Relatório Gerencial da Sangria
                    End If
                End If

                ' Only the X-reading path calls Montar_Caixa_Aberto_Global.
                frm_Principal.Montar_Caixa_Aberto_Global(False)

                ' This is the only completed path that restores the buttons before Dispose; the
                ' other Tag branches dispose with them still disabled.
                btn_Confirmar.Enabled = True
                btn_Cancelar.Enabled = True

                Me.Dispose()
            End If

            ' Reached after each completed branch, after Me.Dispose. Only the main window's status
            ' fields are touched here.
            Me.Cursor = Cursors.Default
            ' These texts are written to the main window: the status bar returns to "Pronto." and
            ' the product label to "PDV LIVRE".
            frm_Principal.st_Status.Text = "Pronto."
            frm_Principal.lbl_Produto.Text = "PDV LIVRE"
        Catch bscEx As Exception
            ' Every exception from the operation is reported with this handler's name, whichever
            ' branch or printer group raised it.
            Trata_Erros(bscEx.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name,
                        Me.Name, Nothing)
            Me.Cursor = Cursors.Default
            btn_Confirmar.Enabled = True
            btn_Cancelar.Enabled = True
            ' The window is disposed even after a failure, so a retry needs the window to be
            ' opened again.
            Me.Dispose()

        End Try
    End Sub

    ''' <summary>
    ''' Returns the operator's till account. The result is 0 when none is set (COALESCE) and also 0
    ''' when the query fails, because the Catch falls through to the Function's default Integer
    ''' value. A zero sends a top-up to the daily-entry path instead of the transfer.
    ''' </summary>
    Private Function ObterContaCorrenteCaixa() As Integer
        Try
            ' Codigo_Usuario goes into the query unquoted, so it must be numeric text.
            Dim queryContaCaixa As String = String.Format("SELECT COALESCE(CD_CONTA_CORRENTE,0) AS CD_CONTA_CORRENTE FROM TBL_USUARIOS WHERE CD_CODUSUARIO = {0}", Codigo_Usuario)
            Return RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)(queryContaCaixa)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Builds the top-up transfer from the configured supply account into the operator's till
    ''' account, with entity 1 and operation 1. The three dates come from the workstation clock
    ''' (Date.Now), while the SQL inserts in this form take the database server's time.
    ''' </summary>
    Private Function MontagemEntidadeContaCorrenteTrasferencia(configuracaoSuprimento As Entities.PDV.DadosConfiguracaoSuprimento) As Entities.Financeiro.ContaCorrenteTransferencia
        ' CodigoHistorico takes the shared Codigo_Hitorico, which the SUPRIMENTO branch fills only
        ' when X_Contabiliza_Suprimento is on; ObterCodigoCaixa and ObterContaCorrenteCaixa each
        ' query the database again while the entity is built.
        Return New Entities.Financeiro.ContaCorrenteTransferencia With {
            .CodigoEmpresa = Codigo_Empresa,
            .CodigoFilial = Codigo_Filial,
            .CodigoUsuario = Codigo_Usuario,
            .CodigoUsuarioAtualizou = Codigo_Usuario,
            .DataCadastro = Date.Now(),
            .DataAtualizacao = Date.Now(),
            .DataTransferencia = Date.Now(),
            .CodigoEntidade = 1,
            .CodigoOperacao = 1,
            .CodigoHistorico = Codigo_Hitorico,
            .CodigoCaixa = ObterCodigoCaixa(),
            .CodigoContaCorrenteEntrada = ObterContaCorrenteCaixa(),
            .CodigoContaCorrenteSaida = configuracaoSuprimento.CodigoContaCorrenteSuprimento,
            .ValorTransferencia = CDec(txt_Valor.Text),
            .Observacao = txt_OBS.Text
            }
    End Function
    ''' <summary>
    ''' Returns the open till code, turning 0 into Nothing, so the transfer gets no till rather than
    ''' till 0. A null code also stays Nothing: Caixa = 0 then yields Nothing, which If treats as
    ''' False. On an exception the Function returns Nothing.
    ''' </summary>
    Private Function ObterCodigoCaixa() As Integer?
        Try
            ' The repository is queried again rather than reusing the value read at the start of
            ' Confirm, so the till code reflects the moment the entity is built.
            Dim Caixa As Integer? = _financeiroRepositorio.ObterCodigoCaixaEmAberto(Codigo_Usuario)
            Return If(Caixa = 0, Nothing, Caixa)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' FormClosing is cancelled while either button is disabled, so neither the operator nor
    ''' Me.Close can close the window during an operation. Any path that calls Me.Close must
    ''' re-enable both buttons first, or the close is silently refused.
    ''' </summary>
    Private Sub frm_Sangria_Suprimento_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If btn_Confirmar.Enabled = False Or btn_Cancelar.Enabled = False Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Every key press that reaches the form's KeyPress goes to Enter_Tab with this form; errors
    ''' are reported through Trata_Erros.
    ''' </summary>
    Private Sub frm_Sangria_Suprimento_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            Enter_Tab(Me, e)
        Catch Exc As Exception
            Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Load reads the printer's accounting and report flags before the window is used, then formats
    ''' the amount. The repository used by Confirm is created near the end.
    ''' </summary>
    Private Sub frm_Sangria_Suprimento_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The designer's label is the top-up text, so both withdrawal modes relabel it here.
            If Me.Tag = "SANGRIA" Or Me.Tag = "FECHAMENTO" Then lbl_Valor.Text = "VALOR SANGRIA CAIXA "

            ' Each flag read shows its own status text on the main window, painted by the DoEvents
            ' that follows, before the blocking lookup.
            frm_Principal.lbl_Produto.Text = "Aguarde... Verificando se Contabiliza Suprimento."
            Application.DoEvents()

            ' The column text is converted to Boolean implicitly, so it must hold a value VB reads
            ' as Boolean, such as True, False or a number.
            X_Contabiliza_Suprimento = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_CONTABILIZA_SUPRIMENTO", "TBL_PDV_IMPRESSORAS", "CD_IMPRESSORA = " & Cd_Impressora, "", "", False)

            frm_Principal.lbl_Produto.Text = "Aguarde... Verificando se Contabiliza Sangria."
            Application.DoEvents()

            ' Same implicit Boolean conversion. If any of these conversions throws, the Catch
            ' reports it, the remaining fields keep their declared defaults and the later steps of
            ' Load are skipped.
            X_Contabiliza_Sangria = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_CONTABILIZA_SANGRIA", "TBL_PDV_IMPRESSORAS", "CD_IMPRESSORA = " & Cd_Impressora, "", "", False)

            '=================================VERIFICA SE GERA RELATÓRIO GERENCIAL DE SANGRIA E SUPRIMENTO=========================================================
            frm_Principal.lbl_Produto.Text = "Aguarde... Verificando se Imprime Relatório Gerencial Sangria."
            Application.DoEvents()

            X_Imprime_Relatorio_Sangria = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_EMITIR_RELATORIO_SANGRIA_FUNDO_DE_CAIXA", "TBL_PDV_IMPRESSORAS", "CD_IMPRESSORA = " & Cd_Impressora, "", "", False)

            frm_Principal.lbl_Produto.Text = "Aguarde... Verificando se Imprime Relatório Gerencial Suprimento."
            Application.DoEvents()

            X_Imprime_Relatorio_Suprimento = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_EMITIR_RELATORIO_SUPRIMENTO_FUNDO_DE_CAIXA", "TBL_PDV_IMPRESSORAS", "CD_IMPRESSORA = " & Cd_Impressora, "", "", False)


            frm_Principal.lbl_Produto.Text = "Aguarde... Verificando Status da ECF."
            Application.DoEvents()

            ' The observation box is shown only when the current operation is posted to the
            ' accounts. The X reading (Tag Nothing) follows the top-up flag because it can issue a
            ' top-up.
            If Me.Tag = "SANGRIA" Or Me.Tag = "FECHAMENTO" Then
                If X_Contabiliza_Sangria = True Then
                    txt_OBS.Visible = True
                    lbl_OBS.Visible = True
                Else
                    txt_OBS.Visible = False
                    lbl_OBS.Visible = False
                End If

            ElseIf Me.Tag = "SUPRIMENTO" Then
                If X_Contabiliza_Suprimento = True Then
                    txt_OBS.Visible = True
                    lbl_OBS.Visible = True
                Else
                    txt_OBS.Visible = False
                    lbl_OBS.Visible = False
                End If

            ElseIf Me.Tag Is Nothing Then
                If X_Contabiliza_Suprimento = True Then
                    txt_OBS.Visible = True
                    lbl_OBS.Visible = True
                Else
                    txt_OBS.Visible = False
                    lbl_OBS.Visible = False
                End If
            End If

            '=========================VERIFICA SE PERMITE SUPRIMENTO NO PDV===========================================================================================
            If retornarValorConsulta(Of Boolean)(String.Format("SELECT X_PERMITE_SUPRIMENTO FROM TBL_USUARIOS WHERE CD_CODUSUARIO = {0}", Codigo_Usuario), False, False) Then
                txt_Valor.Enabled = True
            Else
                txt_Valor.Enabled = False
            End If

            ' Shows the empty box as zero in "Standard" form, e.g. "0,00" under a comma-decimal
            ' culture.
            Formata_Campos()
            _financeiroRepositorio = New Repositorio.Financeiro.FinanceiroRepositorio(RepositorioBaseEmpresarial.ObterInstancia)

            ' The main window's message is appended to the caption in parentheses, e.g. "Caption
            ' (message)"; an empty or null message leaves the caption unchanged.
            If Not String.IsNullOrEmpty(frm_Principal.mensagemPadraoPafNFCe) Then
                Me.Text = $"{Me.Text} ({frm_Principal.mensagemPadraoPafNFCe})"
            End If
        Catch Exc As Exception
            Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Cancel disposes the window without printing or posting anything.
    ''' </summary>
    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        Me.Dispose()
    End Sub

    Private Sub txt_Valor_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Valor.KeyPress
        ' Enter moves focus on like Tab, which raises Validating and reformats the amount.
        If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Enter) Then
            ' SendKeys queues a Tab for the active window; Exit Sub keeps Enter out of the filter
            ' below, where it would be dropped as an unlisted key.
            SendKeys.Send("{TAB}")
            Exit Sub
        End If

        ' Only digits, backspace and the comma get through, so a decimal must be typed with a
        ' comma. Pasted text is not filtered here; Formata_Campos turns anything non-numeric into
        ' zero.
        Select Case e.KeyChar
            Case "0"c To "9"c
                ' Handled is a Boolean, so 0 converts to False and lets the key through; 1 in the
                ' Case Else converts to True and drops it.
                e.Handled = 0
            Case Microsoft.VisualBasic.ChrW(Keys.Back)
                e.Handled = 0
            Case ","c
                e.Handled = 0
            Case Else
                e.Handled = 1
        End Select
    End Sub

    ''' <summary>
    ''' Reformats on leaving the box so the amount always shows two decimals, e.g. "12,5" becomes
    ''' "12,50".
    ''' </summary>
    Private Sub txt_Valor_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Valor.Validating
        Formata_Campos()
    End Sub

    ''' <summary>
    ''' Prints the managerial report. Type 0 is the withdrawal receipt: today's net takings per
    ''' payment form, the float and their total. If the operator chose to zero the totals, the
    ''' operator's pending documents are then deleted. Type 1 is the float receipt with the typed
    ''' amount only. Any other value prints nothing.
    ''' </summary>
    Private Sub Imprime_Relatorio_Sangria_Suprimento(ByVal Cod_Relatorio As Integer)
        Dim Vendedor As String = String.Empty
        ' DataServidor feeds the printed date and, reformatted as yyyy-MM-dd, the day filter of
        ' both Case 0 queries; HoraServidor only feeds the printed time.
        Dim DataServidor As String = Busca_DataHora_Servidor(4)
        Dim HoraServidor As String = Busca_DataHora_Servidor(3)
        ' These totals are Strings used as numbers: each step converts with CDbl, computes, and
        ' assigns the result back as text in the current culture, e.g. "130" or "130,5".
        Dim Subtotal_Registradora As String = "0"
        Dim Valor_Suprimento As String = "0"
        Dim Supervisor As String = String.Empty
        Dim Total_Cupom_Por_Forma_Pagamento As String = "0"
        Dim String_Financeiro As String = String.Empty
        Dim String_Demais_Documentos As String = String.Empty
        Dim String_Parcial_X As String = String.Empty
        Dim cmd_string As String = ""

        '====================VERIFICA OPERADOR==============================================
        Vendedor = Mid(Codigo_Usuario, 1, 9)
        ' The first nine characters of the user code are zero-padded, e.g. "42" becomes
        ' "000000042"; an empty code prints "000000001". CDbl requires the code to be numeric.
        If Trim(Vendedor) <> "" Then
            Vendedor = Format(CDbl(Vendedor), "000000000")
        Else
            ' Fallback for an empty user code; the supervisor below uses the same fallback.
            Vendedor = "000000001"
        End If

        '======PEGA CODIGO DO SUPERVISOR P/ AUTORIZAÇÃO=============================
        Supervisor = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_SUPERVISOR", "TBL_USUARIOS", "CD_CODUSUARIO = " & Codigo_Usuario, "", "", False)
        ' Same nine-digit padding for the supervisor. A user row without a supervisor prints
        ' "000000001".
        If Trim(Supervisor) <> "" Then
            Supervisor = Format(CDbl(Supervisor), "000000000")
        Else
            Supervisor = "000000001"
        End If

        Subtotal_Registradora = "0"
        Valor_Suprimento = "0"
        Total_Cupom_Por_Forma_Pagamento = "0"

        '==================================================================================
        'IMPRIME
        '==================================================================================
        Select Case Cod_Relatorio
            ' Case 0 is the withdrawal report; it is also printed after an X-reading top-up.
            Case 0
                ' Cria Texto para Impressão do Cabeçalho
                String_Financeiro &= "+----------------------------------------------+" & vbCrLf
                String_Financeiro &= "|            COMPROVANTE DE SANGRIA            |" & vbCrLf
                String_Financeiro &= "+ ----------------------------------------------+" & vbCrLf
                ' Mid truncates the value to 28 characters and {0,-28} left-aligns and pads it, so
                ' with the 19-character label and the closing bar the line is 48 characters wide,
                ' e.g. "|OPERADOR(A).....: 000000042" followed by spaces and "|".
                String_Financeiro &= "|OPERADOR(A).....: " & String.Format("{0,-28}", Mid(Vendedor, 1, 28)) & "|" & vbCrLf
                String_Financeiro &= "|NOME OPERADOR(A): " & String.Format("{0,-28}", Mid(frm_Principal.st_Usuario.Text, 1, 28)) & "|" & vbCrLf
                ' CDate parses the server date text and Format rewrites it as dd/MM/yyyy for
                ' print; the time line does the same with HH:mm:ss.
                String_Financeiro &= "|DATA............: " & String.Format("{0,-28}", Mid(Format(CDate(DataServidor), "dd/MM/yyyy"), 1, 28)) & "|" & vbCrLf
                String_Financeiro &= "|HORARIO.........: " & String.Format("{0,-28}", Mid(Format(CDate(HoraServidor), "HH:mm:ss"), 1, 28)) & "|" & vbCrLf
                String_Financeiro &= "|SUPERVISOR(A)...: " & String.Format("{0,-29}", Mid(Supervisor, 1, 29)) & "|" & vbCrLf
                String_Financeiro &= "+ ----------------------------------------------+" & vbCrLf

                '=============PEGA DO T-SQL ONLINE - COM VALORES DE PDV BUSCANDO VENDAS POR CUPOM==========================

                cmd_string = "SELECT  " & _
                                "SUM(VL_LANCAMENTO) AS VL_TOTAL_CUPOM, " & _
                                "DS_FORMA_PAGAMENTO AS DS_FORMA_PAGAMENTO_ECF, " & _
                                "SUM(VL_CANCELAMENTO) AS VL_CANCELAMENTO " & _
                                "FROM dbo.SRE_TMP_PDV_MEIOS_DE_PAGAMENTO  " & _
                                "WHERE (DT_LANCAMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(DataServidor), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(DataServidor), "yyyy-MM-dd") & "', 102)) " & _
                                "AND (DS_ORIGEM = 'RV') " & _
                                "AND (CD_IMPRESSORA = " & Cd_Impressora & ") " & _
                                "GROUP BY DS_FORMA_PAGAMENTO"

                ' Each row is read late-bound as Object. The aliases VL_TOTAL_CUPOM,
                ' DS_FORMA_PAGAMENTO_ECF and VL_CANCELAMENTO in the query must therefore match the
                ' member names used in the loop.
                Dim qtdCupons = CType(RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(cmd_string), List(Of Object))

                ' With no payment rows today, String_Demais_Documentos stays empty and the float
                ' query is skipped, so both the float and the total lines print 0,00 under a
                ' comma-decimal culture.
                If qtdCupons.Any Then
                    ' The late-bound member reads on Object need Option Strict Off in this file; a
                    ' missing alias raises a MissingMemberException at run time, caught by the
                    ' Confirm handler that called this method.
                    For Each item As Object In qtdCupons
                        ' Net for each payment form is total minus cancellations, e.g. 150.00 -
                        ' 20.00 = 130.00. Subtotal_Registradora is a String, and += with a Double
                        ' adds numerically: "0" + 130 gives "130".
                        Total_Cupom_Por_Forma_Pagamento = CDbl(item.VL_TOTAL_CUPOM) - CDbl(item.VL_CANCELAMENTO)

                        'Cria Texto para Impressão de Meios de Pagamento
                        String_Demais_Documentos &= "|" & String.Format("{0,-21}", Mid(CStr(item.DS_FORMA_PAGAMENTO_ECF), 1, 21)) & _
                        ": " & String.Format("{0,-23}", Mid(Format(CDbl(Total_Cupom_Por_Forma_Pagamento), "#,##0.00"), 1, 23)) & _
                        "|" & vbCrLf
                        'Totaliza a Forma de Pagamento
                        Subtotal_Registradora += CDbl(Total_Cupom_Por_Forma_Pagamento)
                        Total_Cupom_Por_Forma_Pagamento = "0"
                    Next

                    ' The float is read only when there are sales rows, so with no sales today the
                    ' float line prints zero. It is filtered by operator, while the takings above
                    ' cover every operator on this printer.
                    cmd_string = "SELECT COALESCE(SUM(VL_TOTAL),0) AS VL_TOTAL_SUPRIMENTO  " & _
                        " FROM TMP_PDV_DEMAIS_DOCUMENTOS " & _
                        "WHERE (DT_FINAL BETWEEN CONVERT(DATETIME, '" & Format(CDate(DataServidor), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(DataServidor), "yyyy-MM-dd") & "', 102)) " & _
                        "AND (DS_ORIGEM = 'CN') AND (DS_TIPO_DOCUMENTO = 'SUPRIMENTO') " & _
                        "AND (CD_USUARIO = " & Codigo_Usuario & ") " & _
                        "AND (CD_IMPRESSORA = " & Cd_Impressora & ")"

                    ' COALESCE makes the sum 0 when the operator has no top-ups today.
                    Valor_Suprimento = CDbl(Valor_Suprimento) + retornarValorConsulta(Of Double)(cmd_string, 0, False)
                End If

                ' Drawer total is net takings plus float, e.g. 130 + 100 = 230.
                Subtotal_Registradora = CDbl(Subtotal_Registradora) + CDbl(Valor_Suprimento)

                '===============================================
                ' Cria  Texto Para Impressão do Total da Gaveta
                '===============================================
                String_Parcial_X &= "+----------------------------------------------+" & vbCrLf
                String_Parcial_X &= "+----------------------------------------------+" & vbCrLf
                ' The float and total lines use the "#,##0.00" pattern, so 1234.5 prints as
                ' "1.234,50" under a comma-decimal culture before being padded to 31 characters.
                String_Parcial_X &= "|FUNDO DE CAIXA:" & String.Format("{0,-31}", Mid(Format(CDbl(Valor_Suprimento), "#,##0.00"), 1, 31)) & "|" & vbCrLf
                String_Parcial_X &= "+----------------------------------------------+" & vbCrLf
                ' The total is Subtotal_Registradora after the float was added, e.g. 230 prints as
                ' "230,00".
                String_Parcial_X &= "|TOTAL R$......:" & String.Format("{0,-31}", Mid(Format(CDbl(Subtotal_Registradora), "#,##0.00"), 1, 31)) & "|" & vbCrLf
                String_Parcial_X &= "+----------------------------------------------+" & vbCrLf

                '==============IMPRIME==========================================
                Select Case Codigo_Modelo_Impressora
                    Case Impressora_ECF.Pririro_MP20FI_II,
                        Impressora_ECF.Pririro_MP20FI_II_TH,
                        Impressora_ECF.BemaMP25FIV,
                        Impressora_ECF.BemaMP25FIV_TH
                        ' Any managerial report left open is closed first, so AbrirGerencial
                        ' starts a new one.
                        Dim ECF = ImpressoraFiscal.Construir()
                        ' GerencialAberto is checked on a new object from
                        ' ImpressoraFiscal.Construir, not on the ImpressoraECF object used by
                        ' Confirm.
                        If ECF.OperacaoNaoFiscal.Status.GerencialAberto Then
                            ECF.OperacaoNaoFiscal.Relatorio.Fechar()
                        End If

                        ECF.OperacaoNaoFiscal.AbrirGerencial()

                        ' The three blocks print in order: header, one line per payment form, then
                        ' the float and drawer total.
                        ECF.OperacaoNaoFiscal.Relatorio.Imprimir(String_Financeiro)
                        ECF.OperacaoNaoFiscal.Relatorio.Imprimir(String_Demais_Documentos)
                        ECF.OperacaoNaoFiscal.Relatorio.Imprimir(String_Parcial_X)
                        ECF.OperacaoNaoFiscal.Relatorio.Fechar()


                    Case Impressora_ECF.Daruma_ECF_01,
                        Impressora_ECF.Daruma_ECF_02,
                        Impressora_ECF.Daruma_ECF_01,
                        Impressora_ECF.Daruma_ECF_02,
                        Impressora_ECF.Daruma_ECF_01,
                        Impressora_ECF.Daruma_ECF_02

                        ' The code tested below is the one left by the drawer-totals text, the
                        ' last of the three print calls.
                        iRetorno = iRGAbrir_ECF_Daruma("REL. GERENCIAL")
                        iRetorno = iRGImprimirTexto_ECF_Daruma(String_Financeiro)
                        iRetorno = iRGImprimirTexto_ECF_Daruma(String_Demais_Documentos)
                        iRetorno = iRGImprimirTexto_ECF_Daruma(String_Parcial_X)

                        If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)

                        ' The close is attempted even after a failed text call.
                        iRetorno = iRGFechar_ECF_Daruma()
                        If iRetorno <> 1 Then
                            DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                        End If

                    Case Impressora_ECF.Urano_ECF_V2_01,
                        Impressora_ECF.Urano_ECF_V2_02,
                        Impressora_ECF.URANO_ECF_V3_01,
                        Impressora_ECF.URANO_ECF_V3_02

                        'Abre Documento Gerencial
                        FiscNet_Limpa_Parametros()
                        ' NomeGerencial names the report "REL. GERENCIAL"; both report types open
                        ' it under this name.
                        DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeGerencial", "REL. GERENCIAL", 7)
                        DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreGerencial")
                        ' In this method failures are only shown: the helper's Boolean result is
                        ' not tested, so printing goes on with the next command.
                        FiscNet_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - DLLG2_IniciaDriver: AbreGerencial", True)

                        'Imprime Texto Não Fiscal
                        DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", String_Financeiro, 7)
                        DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                        FiscNet_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - DLLG2_IniciaDriver: ImprimeTexto", True)

                        DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", String_Demais_Documentos, 7)
                        DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                        FiscNet_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - DLLG2_IniciaDriver: ImprimeTexto", True)

                        DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", String_Parcial_X, 7)
                        DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                        FiscNet_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - DLLG2_IniciaDriver: ImprimeTexto", True)

                        'Encerra Documento
                        DLLG2_ExecutaComando(iRetorno_FiscNet, "EncerraDocumento")
                        FiscNet_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - DLLG2_IniciaDriver: EncerraDocumento", True)

                    Case Impressora_ECF.Epson_ECF_01, Impressora_ECF.Epson_ECF_02
                        Dim Competencia As String = "1"

                        ' The open call gets "1" as its text argument; a failure is only reported.
                        iRetorno = EPSON_NaoFiscal_Abrir_Relatorio_Gerencial(Competencia)
                        If iRetorno <> 0 Then
                            Epson_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - EPSON_NaoFiscal_Abrir_Relatorio_Gerencial")
                        End If

                        iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(String_Financeiro)
                        iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(String_Demais_Documentos)
                        iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(String_Parcial_X)
                        If iRetorno <> 0 Then
                            Epson_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - EPSON_NaoFiscal_Imprimir_LinhaEX")
                        End If

                        iRetorno = EPSON_NaoFiscal_Fechar_Relatorio_Gerencial(True)
                        If iRetorno <> 0 Then
                            Epson_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - EPSON_NAOFISCAL_FECHAR_RELATORIO_GERENCIAL")
                        End If

                    Case Impressora_ECF.Elgin_ECF_01, Impressora_ECF.Elgin_ECF_02
                        iRetorno = Elgin_AbreRelatorioGerencial()
                        If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - Elgin_AbreRelatorioGerencial")

                        iRetorno = Elgin_RelatorioGerencial(String_Financeiro)
                        iRetorno = Elgin_RelatorioGerencial(String_Demais_Documentos)
                        iRetorno = Elgin_RelatorioGerencial(String_Parcial_X)
                        If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - Elgin_RelatorioGerencial")

                        iRetorno = Elgin_FechaRelatorioGerencial()
                        If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - Elgin_FechaRelatorioGerencial")

                    Case Impressora_ECF.Sweda_ECF_01, Impressora_ECF.Sweda_ECF_02 'SWEDA
                        iRetorno = ECF_AbreRelatorioGerencial()
                        If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - ECF_AbreRelatorioGerencial")

                        iRetorno = ECF_UsaRelatorioGerencialMFDTEF(String_Financeiro)
                        iRetorno = ECF_UsaRelatorioGerencialMFDTEF(String_Demais_Documentos)
                        iRetorno = ECF_UsaRelatorioGerencialMFDTEF(String_Parcial_X)
                        If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - ECF_UsaRelatorioGerencialMFDTEF")

                        iRetorno = ECF_FechaRelatorioGerencial()
                        If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - ECF_FechaRelatorioGerencial")

                    Case Impressora_ECF.VMC, Impressora_ECF.NFCe_SAT
                        frm_Principal.st_Status.Text = "Aguarde... Imprimindo Sangria."
                        Application.DoEvents()
                        ' These models print through Centra_Relatorio, filtered by
                        ' frm_Principal.getIdPdvDemaisDocumentos(). Every caller records the
                        ' operation with Grava_Demais_Documentos before calling this method.
                        Ds_Formula_Relatorio = "{SRE_SANGRIA_SUPRIMENTO_NFCESAT.ID_TBL_DEMAIS_DOCUMENTOS} = " & frm_Principal.getIdPdvDemaisDocumentos()
                        ' Imp_Estilo and frm_Chamou are assigned just before Centra_Relatorio
                        ' runs, together with the formula above.
                        Imp_Estilo = 1
                        frm_Chamou = "frmRelatorioSangriaNFCESAT"
                        ' Centra_Relatorio runs the layout file named here with the "Relatório
                        ' Sangria" titles; the type 1 case uses the same layout with the
                        ' Suprimento titles.
                        Centra_Relatorio("rel_Sangria_Suprimento_NFCESAT.lay", "Relatório Sangria", "Relatório Sangria", False, 0)

                    Case Impressora_ECF.Pririro_ECF_01, Impressora_ECF.Pririro_ECF_02 'PRIRIRO
                        Dim Competencia As Integer = 0
                        Competencia = Get_Relatorio("REL. GERENCIAL")
                        If Not IsNumeric(Competencia) Then Competencia = 1
                        ' The report index is passed as text, e.g. 3 becomes "3".
                        iRetorno = Pririro_FI_AbreRelatorioGerencialMFD(CStr(Competencia))
                        If iRetorno <> 1 Then
                            Pririro_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - Pririro_FI_AbreRelatorioGerencialMFD", False)
                        End If

                        iRetorno = Pririro_FI_RelatorioGerencial(String_Financeiro)
                        iRetorno = Pririro_FI_RelatorioGerencial(String_Demais_Documentos)
                        iRetorno = Pririro_FI_RelatorioGerencial(String_Parcial_X)
                        If iRetorno <> 1 Then
                            Pririro_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - Pririro_FI_RelatorioGerencial", False)
                        End If

                        iRetorno = Pririro_FI_FechaRelatorioGerencial()
                        If iRetorno <> 1 Then
                            Pririro_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - Pririro_FI_FechaRelatorioGerencial", False)
                        End If
                End Select

                frm_Principal.st_Status.Text = "Aguarde... Atualizando Registros Demais Documentos."
                Application.DoEvents()
                ' Deletes all of the operator's rows for this printer, including the CN/SUPRIMENTO
                ' rows the float total above reads. After zeroing, the next report's float
                ' therefore starts from zero. It runs after printing, so this report still shows
                ' the amounts being cleared.
                If X_Zerar_Movimento_Diario = True Then
                    RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM DBO.TMP_PDV_DEMAIS_DOCUMENTOS WHERE (CD_USUARIO = " & Codigo_Usuario & ") AND (CD_IMPRESSORA = " & Cd_Impressora & ")")
                End If

            ' Type 1 prints only the header and the typed amount: no query runs, nothing is
            ' deleted, and X_Zerar_Movimento_Diario is not read.
            Case 1
                ' Cria Texto Para Impressão do Suprimento
                String_Financeiro = String.Empty
                String_Financeiro &= "+----------------------------------------------+" & vbCrLf
                String_Financeiro &= "|                FUNDO DE CAIXA                |" & vbCrLf
                String_Financeiro &= "+----------------------------------------------+" & vbCrLf
                ' The label with its opening bar is 17 characters here, the value column 30 and
                ' the closing bar 1, so the operator line stays 48 characters wide like its Case 0
                ' counterpart.
                String_Financeiro &= "|OPERADOR(A)...: " & String.Format("{0,-30}", Mid(Vendedor, 1, 30)) & "|" & vbCrLf
                String_Financeiro &= "|NOME..........: " & String.Format("{0,-30}", Mid(frm_Principal.st_Usuario.Text, 1, 30)) & "|" & vbCrLf
                String_Financeiro &= "|DATA..........: " & String.Format("{0,-30}", Mid(Format(CDate(DataServidor), "dd/MM/yyyy"), 1, 30)) & "|" & vbCrLf
                String_Financeiro &= "|HORARIO.......: " & String.Format("{0,-30}", Mid(Format(CDate(HoraServidor), "HH:mm:ss"), 1, 30)) & "|" & vbCrLf
                String_Financeiro &= "|SUPERVISOR(A).: " & String.Format("{0,-29}", Mid(Supervisor, 1, 29)) & "|" & vbCrLf
                String_Financeiro &= "+----------------------------------------------+" & vbCrLf
                String_Financeiro &= "+----------------------------------------------+" & vbCrLf

                ' The typed amount is printed as CDec renders it in the current culture, without
                ' group separators.
                String_Financeiro &= "|FUNDO DE CAIXA: " & String.Format("{0,-30}", Mid(CDec(txt_Valor.Text), 1, 30)) & "|" & vbCrLf
                String_Financeiro &= "+----------------------------------------------+" & vbCrLf


                '==============IMPRIME==========================================
                Select Case Codigo_Modelo_Impressora
                    ' Type 1 opens the report on a freshly built object, after closing any report
                    ' left open, and prints the single block.
                    Case Impressora_ECF.Pririro_MP20FI_II,
                        Impressora_ECF.Pririro_MP20FI_II_TH,
                        Impressora_ECF.BemaMP25FIV,
                        Impressora_ECF.BemaMP25FIV_TH
                        Dim ECF = ImpressoraFiscal.Construir()
                        If ECF.OperacaoNaoFiscal.Status.GerencialAberto Then
                            ECF.OperacaoNaoFiscal.Relatorio.Fechar()
                        End If

                        ECF.OperacaoNaoFiscal.AbrirGerencial()
                        ECF.OperacaoNaoFiscal.Relatorio.Imprimir(String_Financeiro)
                        ECF.OperacaoNaoFiscal.Relatorio.Fechar()
                        ECF.OperacaoNaoFiscal.Relatorio.Fechar()

                    Case Impressora_ECF.Daruma_ECF_01,
                        Impressora_ECF.Daruma_ECF_02,
                        Impressora_ECF.Daruma_ECF_01,
                        Impressora_ECF.Daruma_ECF_02,
                        Impressora_ECF.Daruma_ECF_01,
                        Impressora_ECF.Daruma_ECF_02

                        iRetorno = iRGAbrir_ECF_Daruma("REL. GERENCIAL")
                        iRetorno = iRGImprimirTexto_ECF_Daruma(String_Financeiro)
                        If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                        iRetorno = iRGFechar_ECF_Daruma()

                        If iRetorno <> 1 Then
                            DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                        End If

                    Case Impressora_ECF.Urano_ECF_V2_01,
                        Impressora_ECF.Urano_ECF_V2_02,
                        Impressora_ECF.URANO_ECF_V3_01,
                        Impressora_ECF.URANO_ECF_V3_02

                        'Abre Documento Gerencial
                        FiscNet_Limpa_Parametros()
                        DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeGerencial", "REL. GERENCIAL", 7)
                        DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreGerencial")
                        FiscNet_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - DLLG2_IniciaDriver: AbreGerencial", True)

                        'Imprime Texto Não Fiscal
                        DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", String_Financeiro, 7)
                        DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                        FiscNet_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - DLLG2_IniciaDriver: ImprimeTexto", True)

                        'Encerra Documento
                        DLLG2_ExecutaComando(iRetorno_FiscNet, "EncerraDocumento")
                        FiscNet_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - DLLG2_IniciaDriver: EncerraDocumento", True)

                    Case Impressora_ECF.Epson_ECF_01, Impressora_ECF.Epson_ECF_02

                        Dim Competencia As String = "1"

                        iRetorno = EPSON_NaoFiscal_Abrir_Relatorio_Gerencial(Competencia)
                        If iRetorno <> 0 Then
                            Epson_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - EPSON_NaoFiscal_Abrir_Relatorio_Gerencial")
                        End If

                        iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(String_Financeiro)
                        If iRetorno <> 0 Then
                            Epson_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - EPSON_NAOFISCAL_IMPRIMIR_LINHA")
                        End If

                        iRetorno = EPSON_NaoFiscal_Fechar_Relatorio_Gerencial(True)
                        If iRetorno <> 0 Then
                            Epson_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - EPSON_NAOFISCAL_FECHAR_RELATORIO_GERENCIAL")
                        End If

                    Case Impressora_ECF.Elgin_ECF_01, Impressora_ECF.Elgin_ECF_02
                        iRetorno = Elgin_AbreRelatorioGerencial()
                        If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - Elgin_AbreRelatorioGerencial")

                        iRetorno = Elgin_RelatorioGerencial(String_Financeiro)
                        If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - Elgin_RelatorioGerencial")

                        iRetorno = Elgin_FechaRelatorioGerencial()
                        If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - Elgin_FechaRelatorioGerencial")

                    Case Impressora_ECF.Sweda_ECF_01, Impressora_ECF.Sweda_ECF_02 'SWEDA
                        iRetorno = ECF_AbreRelatorioGerencial()
                        If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - ECF_AbreRelatorioGerencial")

                        iRetorno = ECF_UsaRelatorioGerencialMFDTEF(String_Financeiro)
                        If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - ECF_UsaRelatorioGerencialMFDTEF")

                        iRetorno = ECF_FechaRelatorioGerencial()
                        If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - ECF_FechaRelatorioGerencial")

                    ' Same report layout and document filter as in Case 0; only the titles passed
                    ' to Centra_Relatorio differ.
                    Case Impressora_ECF.VMC, Impressora_ECF.NFCe_SAT
                        frm_Principal.st_Status.Text = "Aguarde... Imprimindo Suprimento."
                        Application.DoEvents()
                        Ds_Formula_Relatorio = "{SRE_SANGRIA_SUPRIMENTO_NFCESAT.ID_TBL_DEMAIS_DOCUMENTOS} = " & frm_Principal.getIdPdvDemaisDocumentos()
                        Imp_Estilo = 1
                        frm_Chamou = "frmRelatorioSangriaNFCESAT"
                        Centra_Relatorio("rel_Sangria_Suprimento_NFCESAT.lay", "Relatório Suprimento", "Relatório Suprimento", False, 0)

                    Case Impressora_ECF.Pririro_ECF_01, Impressora_ECF.Pririro_ECF_02 'PRIRIRO
                        Dim Competencia As Integer = 0
                        Competencia = Get_Relatorio("REL. GERENCIAL")
                        If Not IsNumeric(Competencia) Then Competencia = 1
                        iRetorno = Pririro_FI_AbreRelatorioGerencialMFD(CStr(Competencia))
                        If iRetorno <> 1 Then
                            Pririro_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - Pririro_FI_AbreRelatorioGerencialMFD", False)
                        End If

                        iRetorno = Pririro_FI_RelatorioGerencial(String_Financeiro)
                        If iRetorno <> 1 Then
                            Pririro_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - Pririro_FI_RelatorioGerencial", False)
                        End If

                        iRetorno = Pririro_FI_FechaRelatorioGerencial()
                        If iRetorno <> 1 Then
                            Pririro_Verifica_iRetorno_Impressora("Imprime Relatorio Sangria - Pririro_FI_FechaRelatorioGerencial", False)
                        End If
                End Select

        End Select

    End Sub


End Class

Partial Class frm_ECF_Teste
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks for confirmation, then checks per printer model whether a receipt is open and refuses
    ''' the X reading if so. Model codes with no branch body print nothing, and the status still
    ''' ends as "Pronto.".
    ''' </summary>
    Private Sub mnu_Relatorios_LX_Click(sender As System.Object,
                                        e As System.EventArgs) Handles mnu_Relatorios_LX.Click

        Dim st_Status_Documento As Integer

        If MsgBox("CONFIRMA EMITIR A LEITURA X?",
                  32 + MsgBoxStyle.YesNo,
                  My.Application.Info.Title) =
            MsgBoxResult.No Then Exit Sub

        st_Status.Text = "Aguarde... Imprimindo Leitura X."
        ' Lets the status label repaint before the printer calls block the UI thread.
        Call Application.DoEvents()

        Try

            Select Case Codigo_Modelo_Impressora

                Case 1               'Pririro MP-20 FI II
                '---------------------------------------------------------------------------------------------
                    If ImpressoraECF.Cupom.Status.Aberto Or ImpressoraECF.Cupom.Status.EmPagamento Then
                        ' 32 + 16 adds up to 48, the value of MsgBoxStyle.Exclamation, so this box
                        ' shows the exclamation icon. It is reached when the receipt is open or
                        ' already in payment, and both states refuse the X reading.
                        MsgBox("CUPOM FISCAL ABERTO! TRANSAÇÃO NÃO PODE SER REALIZADA.",
                                32 + 16,
                                My.Application.Info.Title)
                        Exit Sub
                    End If
                    ImpressoraECF.RelatoriosFiscais.ImprimirLeituraX()

                Case 2               'Pririro MP-20 TH
                '---------------------------------------------------------------------------------------------

                Case 3               'Daruma DR 700
                    Dim st_Indicador_Documento_Aberto As String
                    st_Indicador_Documento_Aberto = Space(2)
                    iRetorno = rCFVerificarStatus_ECF_Daruma(st_Indicador_Documento_Aberto, st_Status_Documento)
                    ' A return other than 1 only shows the message. The open-receipt check and the
                    ' reading still run.
                    If iRetorno <> 1 Then Call DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                    ' Val skips spaces and leading zeros, so " 1" or "01" is stored back as "1". A
                    ' result left as two spaces becomes "0", and the reading goes ahead.
                    st_Indicador_Documento_Aberto = Val(st_Indicador_Documento_Aberto)
                    If st_Indicador_Documento_Aberto = "1" Then
                        MsgBox("CUPOM FISCAL ABERTO! TRANSAÇÃO NÃO PODE SER REALIZADA.",
                                32 + 16,
                                My.Application.Info.Title)
                        Exit Sub
                    End If
                    'Imprime Leitura X
                    iRetorno = iLeituraX_ECF_Daruma()
                    If iRetorno <> 1 Then Call DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                '-----------------------------------------------------------------------------------------------------------'

                Case 4, 8   'Urano
                    Dim sRetornoImpressoraNaoFiscal As String = ""

                    'Aguardar o Termino do comando anterior. 
                    If FiscNet_Obtem_Retornos(sRetornoImpressoraNaoFiscal, "Suprimento/Sangria", "LeIndicador",
                                          "NomeIndicador", "DocumentoAberto",
                                          7, True) = False Then
                        ' The indicator read failed, so nothing is printed. Like every early exit
                        ' here, this leaves the waiting text on the status bar.
                        Exit Sub
                    End If

                    ' "1" in the DocumentoAberto indicator means a receipt is open. Any other text
                    ' lets the reading go ahead.
                    If sRetornoImpressoraNaoFiscal = "1" Then
                        MsgBox("CUPOM FISCAL ABERTO! TRANSAÇÃO NÃO PODE SER REALIZADA.",
                                32 + 16,
                                My.Application.Info.Title)
                        Exit Sub
                    End If

                    ' Runs after the open-receipt indicator has been read and before the X reading
                    ' command.
                    Call FiscNet_Limpa_Parametros()
                    Call DLLG2_ExecutaComando(CInt(iRetorno_FiscNet), "EmiteLeituraX")
                    ' A False result stops here, so "Pronto." is not shown.
                    If FiscNet_Verifica_iRetorno_Impressora("Leitura X - DLLG2_ExecutaComando: EmiteLeituraX", True) = False Then Exit Sub

                '-----------------------------------------------------------------------------------------------------------'

                Case 5                 'Epson Fiscal
                    Dim st_Estado_Cupom As String
                    st_Estado_Cupom = Space(56)
                    iRetorno = EPSON_Obter_Estado_Cupom(st_Estado_Cupom)
                    ' Epson calls here report success as 0. The Daruma, Elgin, Sweda and Pririro
                    ' calls in this method report it as 1.
                    If iRetorno <> 0 Then Call Epson_Verifica_iRetorno_Impressora("Leitura X - EPSON_Obter_Estado_Cupom")
                    ' Only the first two characters of the 56-character state are compared. "01"
                    ' means a receipt is open.
                    If Mid(st_Estado_Cupom, 1, 2) = "01" Then
                        MsgBox("CUPOM FISCAL ABERTO! TRANSAÇÃO NÃO PODE SER REALIZADA.",
                                32 + 16,
                                My.Application.Info.Title)
                        Exit Sub
                    End If
                    'Imprimir a Leitura X
                    iRetorno = EPSON_RelatorioFiscal_LeituraX()
                    If iRetorno <> 0 Then Call Epson_Verifica_iRetorno_Impressora("Leitura X - EPSON_RelatorioFiscal_LeituraX")

                '-----------------------------------------------------------------------------------------------------------'

                Case 6    'Impressora Cbc - ELGIN
                    iRetorno = Elgin_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                    If iRetorno <> 1 Then Call Elgin_Verifica_iRetorno_Impressora("Leitura X - Elgin_VerificaEstadoImpressoraMFD")
                    ' Only an iSt1 of exactly 2 blocks the reading here. The Sweda branch blocks
                    ' on any value of 2 or more.
                    If iSt1 = 2 Then
                        MsgBox("CUPOM FISCAL ABERTO! TRANSAÇÃO NÃO PODE SER REALIZADA.",
                               32 + 16,
                               My.Application.Info.Title)
                        Exit Sub
                    End If
                    'EMITE UMA LEITURA X
                    iRetorno = Elgin_LeituraX()
                    If iRetorno <> 1 Then Call Elgin_Verifica_iRetorno_Impressora("Leitura X - Elgin_LeituraX")

                '-----------------------------------------------------------------------------------------------------------'

                Case 7             'Sweda
                    iRetorno = ECF_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                    If iRetorno <> 1 Then Call Sweda_Verifica_iRetorno_Impressora("Leitura X - ECF_VerificaEstadoImpressoraMFD")
                    ' Any iSt1 of 2 or more counts as an open receipt, unlike the Elgin check,
                    ' which needs exactly 2.
                    If iSt1 >= 2 Then
                        MsgBox("CUPOM FISCAL ABERTO! TRANSAÇÃO NÃO PODE SER REALIZADA.",
                               32 + 16,
                               My.Application.Info.Title)
                        Exit Sub
                    End If

                    'EMITE UMA LEITURA X
                    iRetorno = ECF_LeituraX()
                    If iRetorno <> 1 Then Call Sweda_Verifica_iRetorno_Impressora("Leitura X - ECF_LeituraX")

                '-----------------------------------------------------------------------------------------------------------'

                Case 10    'Pririro_MP_4200_TH_FI
                    iRetorno = Pririro_FI_FlagsFiscais(st_Status_Documento)
                    If iRetorno <> 1 Then Call Pririro_Verifica_iRetorno_Impressora("Fechando Sistema - Pririro_FI_FlagsFiscais")
                    If st_Status_Documento = 1 Then
                        MsgBox("CUPOM FISCAL ABERTO! TRANSAÇÃO NÃO PODE SER REALIZADA.",
                               32 + 16,
                               My.Application.Info.Title)
                        Exit Sub
                    End If

                    'EMITE UMA LEITURA X
                    iRetorno = Pririro_FI_LeituraX()
                    If iRetorno <> 1 Then Call Pririro_Verifica_iRetorno_Impressora("Leitura X - Pririro_FI_LeituraX")

                '-----------------------------------------------------------------------------------------------------------'

                Case Else

            End Select

            ' Every Exit Sub above and any exception caught below skip this line, so the waiting
            ' text stays visible in those cases.
            st_Status.Text = "Pronto."

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Sends the Z reduction to the selected model after a confirmation. No open-receipt check runs
    ''' first, and the status text is never set back to "Pronto.".
    ''' </summary>
    Private Sub mnu_Relatorios_RZ_Click(sender As System.Object,
                                        e As System.EventArgs) Handles mnu_Relatorios_RZ.Click
        Dim st_Status_Documento As Pririro.Fiscal.ECF.StatusImpressora
        Dim st_Data_Movimento As String
        Dim st_Numero_Reducao_Z As String

        ' 36 + 256 is YesNo (4), Question (32) and DefaultButton2 (256), so No is the default
        ' button and pressing Enter cancels the Z reduction.
        If MsgBox("CONFIRMA EMITIR A REDUÇÃO Z?",
                  36 + 256,
                  My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

        ' Codes 2 and any unlisted value send nothing to the printer.
        Select Case Codigo_Modelo_Impressora

            Case 1               'Pririro MP-20 FI II
            '---------------------------------------------------------------------------------------------
                st_Status_Documento = ImpressoraECF.VerificarEstado()
                ImpressoraECF.RelatoriosFiscais.ImprimirReducaoZ(100)

            Case 2               'Pririro MP-20 TH
            '---------------------------------------------------------------------------------------------

            Case 3               'Daruma DR 700-
                st_Data_Movimento = ""
                st_Numero_Reducao_Z = ""
                iRetorno = iReducaoZ_ECF_Daruma(st_Data_Movimento, st_Numero_Reducao_Z)
                If iRetorno <> 1 Then Call DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
            '-----------------------------------------------------------------------------------------------------------'

            Case 4, 8   'Urano
            '-----------------------------------------------------------------------------------------------------------'
                Call FiscNet_Limpa_Parametros()
                Call DLLG2_ExecutaComando(CInt(iRetorno_FiscNet), "EmiteReducaoZ")
                ' Waits 2.5 seconds before the result is read. The string "2500" is converted
                ' implicitly to 2500 milliseconds.
                Call System.Threading.Thread.Sleep("2500")
                ' Among the Z reduction branches, only Urano updates the status bar, and this text
                ' remains after the method returns.
                st_Status.Text = "Aguarde... Verificando Retorno ECF."
                ' Repaints the label before the blocking result check.
                Call Application.DoEvents()
                If FiscNet_Verifica_iRetorno_Impressora("Redução Z - DLLG2_ExecutaComando: EmiteReducaoZ", True) = False Then Exit Sub

            '-----------------------------------------------------------------------------------------------------------'

            Case 5   '/ Epson Fiscal

                Dim st_Contador_Reducao_Z As String
                ' A four-character counter is passed along with empty number and date strings.
                st_Contador_Reducao_Z = Space(4)
                st_Numero_Reducao_Z = ""
                st_Data_Movimento = ""
                iRetorno = EPSON_RelatorioFiscal_RZ(
                                   st_Numero_Reducao_Z,
                                   st_Data_Movimento,
                                   2,
                                   st_Contador_Reducao_Z)
                ' As in the X reading, an Epson return of 0 means success.
                If iRetorno <> 0 Then Call Epson_Verifica_iRetorno_Impressora("Redução Z - EPSON_RelatorioFiscal_RZ")

            '-----------------------------------------------------------------------------------------------------------'

            Case 6         '/ Elgin

                st_Data_Movimento = ""
                st_Numero_Reducao_Z = ""
                iRetorno = Elgin_ReducaoZ(st_Data_Movimento, st_Numero_Reducao_Z)
                If iRetorno <> 1 Then Call Elgin_Verifica_iRetorno_Impressora("Redução Z - Elgin_ReducaoZ")

            '-----------------------------------------------------------------------------------------------------------'

            Case 7         '/ Sweda

                st_Numero_Reducao_Z = ""
                st_Data_Movimento = ""
                iRetorno = ECF_ReducaoZ(st_Numero_Reducao_Z, st_Data_Movimento)
                If iRetorno <> 1 Then Call Sweda_Verifica_iRetorno_Impressora("Redução Z - ECF_ReducaoZ")

                '-----------------------------------------------------------------------------------------------------------'

            Case 10        '/ PririroNT
                st_Data_Movimento = ""
                st_Numero_Reducao_Z = ""
                iRetorno = Pririro_FI_ReducaoZ(st_Data_Movimento, st_Numero_Reducao_Z)
                If iRetorno <> 1 Then Call Pririro_Verifica_iRetorno_Impressora("Redução Z - Pririro_FI_ReducaoZ")

            Case Else


        End Select

    End Sub


    Private Sub mnu_Utilitarios_Programa_Aliquota_Click(sender As System.Object,
                                                        e As System.EventArgs) Handles mnu_Utilitarios_Programa_Aliquota.Click
        Call Centra_Pesquisa_Sem_Maximizar(frm_Programa_Aliquotas_ICMS)
    End Sub

    Private Sub mnu_Utilitarios_Programa_Forma_Pagto_Click(sender As System.Object,
                                                           e As System.EventArgs) Handles mnu_Utilitarios_Programa_Forma_Pagto.Click

        Call Centra_Pesquisa_Sem_Maximizar(frm_Programa_Forma_Pagamento)

    End Sub


    Private Sub mnu_Utilitarios_Programa_Relatorio_Gerencial_Click(sender As System.Object, e As System.EventArgs) Handles mnu_Utilitarios_Programa_Relatorio_Gerencial.Click
        Call Centra_Pesquisa_Sem_Maximizar(frm_Programa_Relatorio_Gerencial)
    End Sub
End Class

' Drives a fiscal printer from a test form's menu. Each Click handler branches on the shared
' Codigo_Modelo_Impressora: code 1 goes through the ImpressoraECF object, and every other
' supported code goes through its own family of functions (Daruma, FiscNet/DLLG2, EPSON_, Elgin_,
' ECF_, Pririro_FI_). Native calls put their result in the shared iRetorno, and some also fill the
' shared iAck/iSt1/iSt2/iSt3 status fields. A failing result is passed to that family's checking
' routine together with a context string. Most handlers catch exceptions and send them to
' Trata_Erros with the handler's name. The X reading first confirms no receipt is open;
' information queries read into space-padded buffers and trim them; utility items open
' configuration forms.
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_ECF_Teste
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents is what lets the Handles clauses of the Subs below attach to these items' Click
    ''' events. Friend scope exposes each item to other code in the same assembly.
    ''' </summary>
    Friend WithEvents menu As System.Windows.Forms.MenuStrip
    Friend WithEvents mnu_Principal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Principal_Ativar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Principal_Desativar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Principal_Testar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Principal_Sair As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Variaveis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Variaveis_Equipamento As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Variaveis_Flags As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Variaveis_Mapa_Resumo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Relatorios As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Relatorios_LX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Relatorios_RZ As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Relatorios_CupomVinculadoCCD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Relatorios_Relatorio_Gerencial As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Relatorios_Pular_Linhas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Relatorios_Cortar_Papel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Relatorios_Fecha_Relatorio_Vinculado As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Relatorios_Leitura_Memoria_Fiscal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Cupom_Fiscal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Cupom_Fiscal_Testa_Abertura_Cupom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Nao_Fiscal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Nao_Fiscal_Nao_Fiscal_Completo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Nao_Fiscal_Sangria As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Separators only group related menu entries; no handler below attaches to any of them.
    ''' </summary>
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Nao_Fiscal_Suprimento As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Nao_Fiscal_Abre_Nao_Fiscal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Nao_Fiscal_Registra_Item_Nao_Fiscal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Nao_Fiscal_SubTotaliza_Nao_Fiscal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Ajuda As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Ajuda_SuporteOnLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Ajuda_Suporte As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Ajuda_Ajuda As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Ajuda_Novidades As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Dispositivos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Utilitarios As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Variaveis_Aliquotas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Variaveis_Formas_Pagto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Variaveis_Comprovantes_NaoFiscais As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Variaveis_Relatorios_Gerenciais As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Variaveis_Carrega_UN_Medida As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Variaveis_Ler_Todas_Variaveis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Relatorios_LX_Serial As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Relatorios_Leitura_MFD_Serial As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Relatorios_Espelho_MFD_DLL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Relatorios_Arquivo_MFD_DLL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Relatorios_DAV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Relatorios_DAV_OS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Cupom_Fiscal_Identifica_Consumidor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Cupom_Fiscal_Abre_Cupom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Cupom_Fiscal_Vende_Item As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TesteDeVinculadoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EstornaCCDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RelatorioGerencialCompletoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AbreRelatorioGerencialToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImprimeLinhaRelatorioToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CapturaPorNúmeroReduçãoZToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CapturaPorPeríodoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImprimePorNúmeroReduçãoZToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImprimePorPeríodoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PorCOOToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PorPeríodoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PorCOOToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PorPeríodoToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PorCOOToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PorPeríodoToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumeroCupomToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubTotalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TotalPagoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumeroUltimoItemToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CarregaAlíquotasICMSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LerTotaisAlíquotasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AcaharAlíquotaPorIndiceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AcharAlíquotaPorValorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CarregaFormasPagamentoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LerTotaisFormaDePagamentoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AcharFormaDePagamentoPorIndiceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AcharFormaDePagamentoPorDescriçãoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LerTrocoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CarregaComprovantesNãoFiscaisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LerTotaisComprovantesNãoFiscalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AcharCNFPorIndiceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AcharCNFPorDescriçãoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CarregaRelatóriosGerenciaisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LerTotaisRelatóriosGerenciaisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AcharRelatórioGerencialPorIndiceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AcharReltatórioPorDescriçãoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
#End Region


    ''' <summary>
    ''' Asks for confirmation and shows a wait status. For the selected model it then asks the
    ''' printer whether a fiscal receipt is open; if one is, it shows a refusal and stops, otherwise
    ''' it prints the X reading. Code 2 and any code without a Case (for example 9) print nothing
    ''' but still set the status to "Pronto.". Every early Exit Sub leaves the "Aguarde..." text on
    ''' the status label, because the reset at the end is skipped.
    ''' </summary>
    Private Sub mnu_Relatorios_LX_Click(sender As System.Object,
                                        e As System.EventArgs) Handles mnu_Relatorios_LX.Click

        ' Declared as Integer so it can take the status output of the model-3 call and the flags
        ' output of Pririro_FI_FlagsFiscais. Only the code-10 branch tests its value.
        Dim st_Status_Documento As Integer

        If MsgBox("CONFIRMA EMITIR A LEITURA X?",
                  MsgBoxStyle.Question + MsgBoxStyle.YesNo,
                  My.Application.Info.Title) =
            MsgBoxResult.No Then Exit Sub

        st_Status.Text = "Aguarde... Imprimindo Leitura X."
        ' Lets the form process pending messages, so the new status text can paint before the
        ' printer call blocks the UI thread.
        Call Application.DoEvents()

        Try

            Select Case Codigo_Modelo_Impressora

                Case 1               'Pririro MP-20 FI II
                '---------------------------------------------------------------------------------------------
                    If ImpressoraECF.Cupom.Status.Aberto Or ImpressoraECF.Cupom.Status.EmPagamento Then
                        ' Question (32) + Critical (16) adds up to 48, the value of
                        ' MsgBoxStyle.Exclamation, so this box shows the exclamation icon. It is
                        ' reached when the receipt is open or already in payment, and both states
                        ' refuse the X reading.
                        MsgBox("CUPOM FISCAL ABERTO! TRANSAÇÃO NÃO PODE SER REALIZADA.",
                                MsgBoxStyle.Question + MsgBoxStyle.Critical,
                                My.Application.Info.Title)
                        Exit Sub
                    End If
                    ' Reached only when both flags are False. Or is the non-short-circuit
                    ' operator, so both properties are read every time.
                    ImpressoraECF.RelatoriosFiscais.ImprimirLeituraX()

                Case 2               'Pririro MP-20 TH
                '---------------------------------------------------------------------------------------------

                Case 3               'Daruma DR 700
                    ' Declared inside the Case, so it exists only in this branch; the other
                    ' branches declare their own buffers the same way.
                    Dim st_Indicador_Documento_Aberto As String
                    ' Passed as a two-space string so the status call has room to write the
                    ' open-document indicator into it.
                    st_Indicador_Documento_Aberto = Space(2)
                    iRetorno = rCFVerificarStatus_ECF_Daruma(st_Indicador_Documento_Aberto, st_Status_Documento)
                    ' A result other than 1 only displays the printer's error. Execution then goes
                    ' on to the indicator test, which sees whatever the buffer holds.
                    If iRetorno <> 1 Then Call DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                    ' Val reads the leading digits and skips spaces, and the number is stored back
                    ' as text. For example, "1 " becomes 1 and then "1", and "01" also becomes
                    ' "1". An untouched two-space buffer gives 0, then "0", which does not block.
                    st_Indicador_Documento_Aberto = Val(st_Indicador_Documento_Aberto)
                    If st_Indicador_Documento_Aberto = "1" Then
                        MsgBox("CUPOM FISCAL ABERTO! TRANSAÇÃO NÃO PODE SER REALIZADA.",
                                MsgBoxStyle.Question + MsgBoxStyle.Critical,
                                My.Application.Info.Title)
                        Exit Sub
                    End If
                    'Imprime Leitura X
                    iRetorno = iLeituraX_ECF_Daruma()
                    If iRetorno <> 1 Then Call DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                '-----------------------------------------------------------------------------------------------------------'

                Case 4, 8   'Urano
                    ' Starts empty and is filled by FiscNet_Obtem_Retornos with the value of the
                    ' DocumentoAberto indicator; the text "1" means a receipt is open.
                    Dim sRetornoImpressoraNaoFiscal As String = ""

                    'Aguardar o Termino do comando anterior. 
                    If FiscNet_Obtem_Retornos(sRetornoImpressoraNaoFiscal, "Suprimento/Sangria", "LeIndicador",
                                          "NomeIndicador", "DocumentoAberto",
                                          TIPO_PARAMETRO.ACBrStr, True) = False Then
                        ' A False result leaves without printing and without resetting the status
                        ' label.
                        Exit Sub
                    End If

                    If sRetornoImpressoraNaoFiscal = "1" Then
                        MsgBox("CUPOM FISCAL ABERTO! TRANSAÇÃO NÃO PODE SER REALIZADA.",
                                MsgBoxStyle.Question + MsgBoxStyle.Critical,
                                My.Application.Info.Title)
                        Exit Sub
                    End If

                    ' Clears the FiscNet parameter set before the command is issued, so values
                    ' left over from the indicator read are not carried into EmiteLeituraX.
                    Call FiscNet_Limpa_Parametros()
                    ' The return value of DLLG2_ExecutaComando is discarded. Success is judged
                    ' only by the FiscNet_Verifica_iRetorno_Impressora call on the next line,
                    ' which aborts the handler when it returns False.
                    Call DLLG2_ExecutaComando(CInt(iRetorno_FiscNet), "EmiteLeituraX")
                    If FiscNet_Verifica_iRetorno_Impressora("Leitura X - DLLG2_ExecutaComando: EmiteLeituraX", True) = False Then Exit Sub

                '-----------------------------------------------------------------------------------------------------------'

                Case 5                 'Epson Fiscal
                    Dim st_Estado_Cupom As String
                    ' Sized to 56 characters for the state call to fill. Only the first two
                    ' characters are inspected below.
                    st_Estado_Cupom = Space(56)
                    iRetorno = EPSON_Obter_Estado_Cupom(st_Estado_Cupom)
                    ' Epson calls here report success as 0. The Daruma, Elgin, Sweda and Pririro
                    ' calls in this method report it as 1.
                    If iRetorno <> 0 Then Call Epson_Verifica_iRetorno_Impressora("Leitura X - EPSON_Obter_Estado_Cupom")
                    ' Mid is 1-based, so this takes characters 1 and 2. The state code "01" is the
                    ' open-receipt value that blocks the reading.
                    If Mid(st_Estado_Cupom, 1, 2) = "01" Then
                        MsgBox("CUPOM FISCAL ABERTO! TRANSAÇÃO NÃO PODE SER REALIZADA.",
                                MsgBoxStyle.Question + MsgBoxStyle.Critical,
                                My.Application.Info.Title)
                        Exit Sub
                    End If
                    'Imprimir a Leitura X
                    iRetorno = EPSON_RelatorioFiscal_LeituraX()
                    If iRetorno <> 0 Then Call Epson_Verifica_iRetorno_Impressora("Leitura X - EPSON_RelatorioFiscal_LeituraX")

                '-----------------------------------------------------------------------------------------------------------'

                Case 6    'Impressora Cbc - ELGIN
                    ' Fills the shared iAck and iSt1 to iSt3 fields. For this model only an iSt1
                    ' value of exactly 2 counts as an open receipt.
                    iRetorno = Elgin_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                    If iRetorno <> 1 Then Call Elgin_Verifica_iRetorno_Impressora("Leitura X - Elgin_VerificaEstadoImpressoraMFD")
                    ' Because the test is for equality, an iSt1 of 3 would let the X reading go
                    ' ahead on this model.
                    If iSt1 = 2 Then
                        MsgBox("CUPOM FISCAL ABERTO! TRANSAÇÃO NÃO PODE SER REALIZADA.",
                               MsgBoxStyle.Question + MsgBoxStyle.Critical,
                               My.Application.Info.Title)
                        Exit Sub
                    End If
                    'EMITE UMA LEITURA X
                    iRetorno = Elgin_LeituraX()
                    If iRetorno <> 1 Then Call Elgin_Verifica_iRetorno_Impressora("Leitura X - Elgin_LeituraX")

                '-----------------------------------------------------------------------------------------------------------'

                Case 7             'Sweda
                    ' Uses the same four shared status fields as the model-6 branch, but the test
                    ' that follows on iSt1 is a range rather than a single value.
                    iRetorno = ECF_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                    If iRetorno <> 1 Then Call Sweda_Verifica_iRetorno_Impressora("Leitura X - ECF_VerificaEstadoImpressoraMFD")
                    ' Any value from 2 up blocks here. An iSt1 of 3, for example, is refused on
                    ' this model, while model 6 would accept it.
                    If iSt1 >= 2 Then
                        MsgBox("CUPOM FISCAL ABERTO! TRANSAÇÃO NÃO PODE SER REALIZADA.",
                               MsgBoxStyle.Question + MsgBoxStyle.Critical,
                               My.Application.Info.Title)
                        Exit Sub
                    End If

                    'EMITE UMA LEITURA X
                    iRetorno = ECF_LeituraX()
                    If iRetorno <> 1 Then Call Sweda_Verifica_iRetorno_Impressora("Leitura X - ECF_LeituraX")

                '-----------------------------------------------------------------------------------------------------------'

                Case 10    'Pririro_MP_4200_TH_FI
                    ' Reads the fiscal flags into st_Status_Documento before printing.
                    iRetorno = Pririro_FI_FlagsFiscais(st_Status_Documento)
                    If iRetorno <> 1 Then Call Pririro_Verifica_iRetorno_Impressora("Fechando Sistema - Pririro_FI_FlagsFiscais")
                    ' Only a flags value of exactly 1 is treated as an open receipt; any other
                    ' value lets the reading print.
                    If st_Status_Documento = 1 Then
                        MsgBox("CUPOM FISCAL ABERTO! TRANSAÇÃO NÃO PODE SER REALIZADA.",
                               MsgBoxStyle.Question + MsgBoxStyle.Critical,
                               My.Application.Info.Title)
                        Exit Sub
                    End If

                    'EMITE UMA LEITURA X
                    iRetorno = Pririro_FI_LeituraX()
                    If iRetorno <> 1 Then Call Pririro_Verifica_iRetorno_Impressora("Leitura X - Pririro_FI_LeituraX")

                '-----------------------------------------------------------------------------------------------------------'

                Case Else

            End Select

            ' Reached only when no branch left early, so the wait message stays on screen after
            ' any refusal or aborted check.
            st_Status.Text = "Pronto."

        Catch ex As Exception
            ' GetCurrentMethod.Name gives this handler's own name, "mnu_Relatorios_LX_Click",
            ' which is added so the error message shows which menu action failed.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Runs the Z reduction for the selected model after confirmation. Unlike the X reading, it
    ''' does not check for an open receipt, has no Try block, and never sets the status back to
    ''' "Pronto.". The data passed to the model-specific calls is not used after they return.
    ''' </summary>
    Private Sub mnu_Relatorios_RZ_Click(sender As System.Object,
                                        e As System.EventArgs) Handles mnu_Relatorios_RZ.Click
        ' Typed as the Pririro.Fiscal.ECF status type, so it can hold the value that
        ' ImpressoraECF.VerificarEstado returns in the code-1 branch.
        Dim st_Status_Documento As Pririro.Fiscal.ECF.StatusImpressora
        Dim st_Data_Movimento As String
        Dim st_Numero_Reducao_Z As String

        ' YesNo (4), Question (32) and DefaultButton2 (256) add up to 292, so No is the default
        ' button and pressing Enter cancels the Z reduction.
        If MsgBox("CONFIRMA EMITIR A REDUÇÃO Z?",
                  MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2,
                  My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

        Select Case Codigo_Modelo_Impressora

            Case 1               'Pririro MP-20 FI II
            '---------------------------------------------------------------------------------------------
                st_Status_Documento = ImpressoraECF.VerificarEstado()
                ' Runs straight after the state read; the state held in st_Status_Documento does
                ' not decide whether the reduction is issued.
                ImpressoraECF.RelatoriosFiscais.ImprimirReducaoZ(100)

            Case 2               'Pririro MP-20 TH
            '---------------------------------------------------------------------------------------------

            Case 3               'Daruma DR 700-
                ' Both strings start empty before being passed to the Daruma reduction call;
                ' neither is read after it.
                st_Data_Movimento = ""
                st_Numero_Reducao_Z = ""
                iRetorno = iReducaoZ_ECF_Daruma(st_Data_Movimento, st_Numero_Reducao_Z)
                If iRetorno <> 1 Then Call DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
            '-----------------------------------------------------------------------------------------------------------'

            Case 4, 8   'Urano
            '-----------------------------------------------------------------------------------------------------------'
                Call FiscNet_Limpa_Parametros()
                ' As in the X reading, the command's return value is discarded and success is
                ' judged by the check a few lines below.
                Call DLLG2_ExecutaComando(CInt(iRetorno_FiscNet), "EmiteReducaoZ")
                ' Blocks the UI thread for 2500 milliseconds before the result is checked. The
                ' string "2500" is converted to the Integer the Sleep overload expects.
                Call System.Threading.Thread.Sleep("2500")
                ' This text stays on the label after the check, because this handler has no final
                ' status reset.
                st_Status.Text = "Aguarde... Verificando Retorno ECF."
                Call Application.DoEvents()
                If FiscNet_Verifica_iRetorno_Impressora("Redução Z - DLLG2_ExecutaComando: EmiteReducaoZ", True) = False Then Exit Sub

            '-----------------------------------------------------------------------------------------------------------'

            Case 5   '/ Epson Fiscal

                Dim st_Contador_Reducao_Z As String
                ' A four-character buffer for the reduction counter that EPSON_RelatorioFiscal_RZ
                ' writes. It and the two empty strings before it are not read after the call.
                st_Contador_Reducao_Z = Space(4)
                st_Numero_Reducao_Z = ""
                st_Data_Movimento = ""
                iRetorno = EPSON_RelatorioFiscal_RZ(
                                   st_Numero_Reducao_Z,
                                   st_Data_Movimento,
                                   2,
                                   st_Contador_Reducao_Z)
                ' As in the X reading, Epson calls report success as 0, so only a nonzero result
                ' is sent to the checking routine.
                If iRetorno <> 0 Then Call Epson_Verifica_iRetorno_Impressora("Redução Z - EPSON_RelatorioFiscal_RZ")

            '-----------------------------------------------------------------------------------------------------------'

            Case 6         '/ Elgin

                st_Data_Movimento = ""
                st_Numero_Reducao_Z = ""
                ' The date and reduction-number strings are passed in empty and are not read after
                ' the call.
                iRetorno = Elgin_ReducaoZ(st_Data_Movimento, st_Numero_Reducao_Z)
                If iRetorno <> 1 Then Call Elgin_Verifica_iRetorno_Impressora("Redução Z - Elgin_ReducaoZ")

            '-----------------------------------------------------------------------------------------------------------'

            Case 7         '/ Sweda

                st_Numero_Reducao_Z = ""
                st_Data_Movimento = ""
                ' The Sweda reduction takes the number before the date, the reverse of the Elgin
                ' and Pririro_FI calls, which take the date first.
                iRetorno = ECF_ReducaoZ(st_Numero_Reducao_Z, st_Data_Movimento)
                If iRetorno <> 1 Then Call Sweda_Verifica_iRetorno_Impressora("Redução Z - ECF_ReducaoZ")

                '-----------------------------------------------------------------------------------------------------------'

            Case 10        '/ PririroNT
                st_Data_Movimento = ""
                st_Numero_Reducao_Z = ""
                iRetorno = Pririro_FI_ReducaoZ(st_Data_Movimento, st_Numero_Reducao_Z)
                If iRetorno <> 1 Then Call Pririro_Verifica_iRetorno_Impressora("Redução Z - Pririro_FI_ReducaoZ")

            ' Codes without a Case, such as 2 and 9, fall here and issue no reduction after the
            ' user has confirmed.
            Case Else


        End Select

    End Sub


    ''' <summary>
    ''' Opens the ICMS rate programming form through Centra_Pesquisa_Sem_Maximizar. The form is
    ''' passed by its class name, which Visual Basic resolves to the form's default instance.
    ''' </summary>
    Private Sub mnu_Utilitarios_Programa_Aliquota_Click(sender As System.Object,
                                                        e As System.EventArgs) Handles mnu_Utilitarios_Programa_Aliquota.Click
        ' No Try wraps this call, so an exception while opening the form is not routed through
        ' Trata_Erros.
        Call Centra_Pesquisa_Sem_Maximizar(frm_Programa_Aliquotas_ICMS)
    End Sub

    Private Sub mnu_Utilitarios_Programa_Forma_Pagto_Click(sender As System.Object,
                                                           e As System.EventArgs) Handles mnu_Utilitarios_Programa_Forma_Pagto.Click

        Call Centra_Pesquisa_Sem_Maximizar(frm_Programa_Forma_Pagamento)

    End Sub


    Private Sub mnu_Utilitarios_Programa_Relatorio_Gerencial_Click(sender As System.Object, e As System.EventArgs) Handles mnu_Utilitarios_Programa_Relatorio_Gerencial.Click
        Call Centra_Pesquisa_Sem_Maximizar(frm_Programa_Relatorio_Gerencial)
    End Sub

    ''' <summary>
    ''' Opens the cash drawer of the selected model.
    ''' </summary>
    Private Sub AbreGavetaToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AbreGavetaToolStripMenuItem.Click
        ' Only codes 1 and 7 have a Case; any other code leaves the drawer shut with no message.
        Try
            Select Case Codigo_Modelo_Impressora
                Case 1               'Pririro MP-20 FI II
                    ImpressoraECF.AbrirGavetaDinheiro()
                Case 7               'Sweda
                    iRetorno = ECF_AcionaGaveta()
                    If iRetorno <> 1 Then Call Sweda_Verifica_iRetorno_Impressora("Abre Gaveta - ECF_AcionaGaveta")
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Shows whether the cash drawer is open.
    ''' </summary>
    Private Sub GavetaAbertaToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles GavetaAbertaToolStripMenuItem.Click
        Try
            Select Case Codigo_Modelo_Impressora
                Case 1
                    ' PririroFiscal reads no drawer state from this printer: its answer for what the model does not support.
                    MsgBox("Gaveta Aberta: " & Pririro.PririroException.CodigoErro.NaoSuportado.ToString(), MsgBoxStyle.Information, My.Application.Info.Title)
                Case 7               'Sweda
                    ' A one-character buffer that ECF_VerificaEstadoGaveta fills. "1" is read as
                    ' open; any other character is shown as "Não".
                    Dim st_Estado_Gaveta As String = Space(1)
                    iRetorno = ECF_VerificaEstadoGaveta(st_Estado_Gaveta)
                    ' On a single-line If, the colon joins both statements to the condition, so
                    ' Exit Sub runs only when the call fails and skips the message box.
                    If iRetorno <> 1 Then Call Sweda_Verifica_iRetorno_Impressora("Gaveta Aberta - ECF_VerificaEstadoGaveta") : Exit Sub
                    ' IIf evaluates both branches and returns an Object, which is then
                    ' concatenated into the message text.
                    MsgBox("Gaveta Aberta: " & IIf(st_Estado_Gaveta = "1", "Sim", "Não"), MsgBoxStyle.Information, My.Application.Info.Title)
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub CNPJToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CNPJToolStripMenuItem.Click
        Try
            Select Case Codigo_Modelo_Impressora
                Case 1
                    ' Code 1 reads the CNPJ from ImpressoraECF.Informacao; code 7 reads it into a
                    ' buffer. Other codes show nothing.
                    MsgBox("CNPJ: " & ImpressoraECF.Informacao.CNPJ, MsgBoxStyle.Information, My.Application.Info.Title)
                Case 7
                    ' Pre-filled with 20 spaces for ECF_CNPJMFD to write into. Trim then strips
                    ' the unused padding before display.
                    Dim Nr_CNPJ As String = Space(20)
                    iRetorno = ECF_CNPJMFD(Nr_CNPJ)
                    If iRetorno <> 1 Then Call Sweda_Verifica_iRetorno_Impressora("CNPJ - ECF_CNPJMFD") : Exit Sub
                    MsgBox("CNPJ: " & Trim(Nr_CNPJ), MsgBoxStyle.Information, My.Application.Info.Title)
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub IEToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles IEToolStripMenuItem.Click
        Try
            Select Case Codigo_Modelo_Impressora
                Case 1
                    MsgBox("IE: " & ImpressoraECF.Informacao.InscricaoEstadual, MsgBoxStyle.Information, My.Application.Info.Title)
                Case 7
                    ' Same pattern as the CNPJ query: a 20-space buffer is filled by the call,
                    ' then trimmed for display.
                    Dim Nr_IE As String = Space(20)
                    iRetorno = ECF_InscricaoEstadualMFD(Nr_IE)
                    If iRetorno <> 1 Then Call Sweda_Verifica_iRetorno_Impressora("IE - ECF_InscricaoEstadualMFD") : Exit Sub
                    MsgBox("IE: " & Trim(Nr_IE), MsgBoxStyle.Information, My.Application.Info.Title)
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub ModeloStrToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ModeloStrToolStripMenuItem.Click
        Try
            Select Case Codigo_Modelo_Impressora
                Case 1
                    ' ToString on ModeloImpressora gives its text form for the message.
                    MsgBox("Modelo: " & ImpressoraECF.Informacao.ModeloImpressora.ToString, MsgBoxStyle.Information, My.Application.Info.Title)
                Case 7
                    ' Three buffers of 15, 20 and 7 characters receive brand, model and type. Each
                    ' is trimmed, then the three are joined with single spaces.
                    Dim Ds_Marca As String = Space(15)
                    Dim Ds_Modelo As String = Space(20)
                    Dim Ds_Tipo As String = Space(7)
                    iRetorno = ECF_MarcaModeloTipoImpressoraMFD(Ds_Marca, Ds_Modelo, Ds_Tipo)
                    If iRetorno <> 1 Then Call Sweda_Verifica_iRetorno_Impressora("Modelo - ECF_MarcaModeloTipoImpressoraMFD") : Exit Sub
                    MsgBox("Modelo: " & Trim(Ds_Marca) & " " & Trim(Ds_Modelo) & " " & Trim(Ds_Tipo), MsgBoxStyle.Information, My.Application.Info.Title)
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub NumeroSerieToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles NumeroSerieToolStripMenuItem.Click
        Try
            Select Case Codigo_Modelo_Impressora
                Case 1
                    MsgBox("Número de Série: " & ImpressoraECF.Informacao.NumeroSerie, MsgBoxStyle.Information, My.Application.Info.Title)
                Case 7
                    ' Filled by ECF_NumeroSerieMFD; on failure the checking routine runs and the
                    ' handler exits before any message box.
                    Dim Nr_Serie As String = Space(20)
                    iRetorno = ECF_NumeroSerieMFD(Nr_Serie)
                    If iRetorno <> 1 Then Call Sweda_Verifica_iRetorno_Impressora("Número de Série - ECF_NumeroSerieMFD") : Exit Sub
                    MsgBox("Número de Série: " & Trim(Nr_Serie), MsgBoxStyle.Information, My.Application.Info.Title)
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a fiscal receipt with no consumer identified.
    ''' </summary>
    Private Sub mnu_Cupom_Fiscal_Abre_Cupom_Click(sender As System.Object, e As System.EventArgs) Handles mnu_Cupom_Fiscal_Abre_Cupom.Click
        Try
            ' The label is changed without DoEvents, so it may not repaint before the printer call
            ' blocks.
            st_Status.Text = "Aguarde... Abrindo Cupom Fiscal."
            Select Case Codigo_Modelo_Impressora
                Case 1
                    ImpressoraECF.Cupom.Abrir()
                Case 7
                    ' All three arguments are empty strings, which is how this call opens the
                    ' receipt with no consumer identified.
                    iRetorno = ECF_AbreCupomMFD("", "", "")
                    ' A failed open exits here, leaving "Aguarde... Abrindo Cupom Fiscal." on the
                    ' status label.
                    If iRetorno <> 1 Then Call Sweda_Verifica_iRetorno_Impressora("Abre Cupom - ECF_AbreCupomMFD") : Exit Sub
            End Select
            ' Reached only after a successful open, or when the code has no Case and nothing was
            ' sent to the printer.
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub mnu_Utilitarios_Programa_Comprovante_Nao_Fiscal_Click(sender As System.Object, e As System.EventArgs) Handles mnu_Utilitarios_Programa_Comprovante_Nao_Fiscal.Click
        ' Opens the non-fiscal totalizer programming form through the same helper as the other
        ' utility items, again without a Try block.
        Call Centra_Pesquisa_Sem_Maximizar(frm_Programa_Totalizador_Nao_Fiscal)
    End Sub
End Class

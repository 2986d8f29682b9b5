' Reads the fiscal printer's startup state and turns it into the form's cashier state, with one
' routine for each driver family (Daruma, Urano/Elgin through FiscNet, Epson and Elgin X5). Each
' routine reads the serial number into Nr_Fabricacao and checks it with Busca_Impressora. Unless
' the serial is EMULADOR, it then reads the grand total into Vl_GT. If Verifica_Configuracao_ECF
' fails, it sets X_Somente_Consulta and cancels any open receipt. It then uses the Z-reduction
' data to call Montar_Caixa_Fechado_Global or Montar_Caixa_Aberto_Global, rebuilds an open
' receipt's header, sale and lost items, and finally fills cmb_FormaPagamento.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports nMivorio.TabOrder
Imports System.IO.Ports
Imports System.ComponentModel.DataAnnotations
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Security.Cryptography.Pkcs
Imports System.Runtime.InteropServices
Imports DirectShowLib
Imports nMivorio_NFe

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Daruma path: every call is treated as successful when it returns 1. A failure is only shown
    ''' through DarumaFramework_Mostrar_Retorno_ECF and does not stop the flow, except for the
    ''' status read guarded below.
    ''' </summary>
    Private Sub ObterComunicacaoInformacoesDaruma(tentarReconectar As Boolean)

        Dim Lt_Str_Status As String = String.Empty

        Dim It_Int_Status As Integer

        Dim Vetor_Numero_Serie As String = String.Empty
        Dim Vetor_Data_Sistema As String = String.Empty
        Dim Vetor_Data_Ultima_Reducao As String = String.Empty
        Dim Vetor_Data_Ultima_Venda As String = String.Empty
        Dim Vetor_Data_Aberta_Caixa As String = String.Empty
        Dim Vetor_Data_Abertura As String = String.Empty
        Dim Vetor_Cupom_Aberto As String = String.Empty
        Dim Vetor_Dados_Reducao_ECF As String = String.Empty

        Dim Vetor_Data_Hora_Ultima_Reducao As String = String.Empty

        Dim Vetor_Reducao_ECF As String = String.Empty

        ' The buffers are pre-sized with Space so the library call has room to write its result
        ' into each string. A buffer shorter than what the library writes would cut off the value
        ' that Mid later slices.
        Vetor_Numero_Serie = Space(21)
        Lt_Str_Status = Space(2)
        Vetor_Dados_Reducao_ECF = Space(1209)
        Vetor_Data_Ultima_Venda = Space(8)
        Vetor_Data_Sistema = Space(6)
        Vetor_Data_Aberta_Caixa = Space(8)
        Vetor_Data_Ultima_Reducao = Space(8)
        Vetor_Data_Hora_Ultima_Reducao = Space(1209)
        Vetor_Cupom_Aberto = Space(18)
        Vetor_Reducao_ECF = Space(1)

        ' Fills the 21-character buffer with the serial number using info index 78; the result is
        ' trimmed into Nr_Fabricacao below.
        iRetorno = rRetornarInformacao_ECF_Daruma(78, Vetor_Numero_Serie)

        If iRetorno <> 1 Then
            DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
        End If

        Nr_Fabricacao = Trim(Vetor_Numero_Serie)

        ' An unregistered serial (Busca_Impressora returns zero or less) stops the whole routine
        ' after setting X_Somente_Consulta, so no cashier state or payment list is built.
        If (Busca_Impressora(Nr_Fabricacao) <= 0) Then
            X_Somente_Consulta = True
            MsgBox("IMPRESSORA NÃO CADASTRADA. FAVOR VERIFIQUE O CADASTRO!" & vbNewLine & "NÚMERO DE SÉRIE: " & Nr_Fabricacao, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            Exit Sub
        End If

        ' The emulator skips the grand-total read and the 20-character serial check, and its grand
        ' total is forced to zero.
        If Not Trim(Nr_Fabricacao) = "EMULADOR" Then

            ' The value read with index 1 lands in the buffer named Vetor_Cupom_Aberto, but the
            ' code stores it trimmed as the grand total Vl_GT.
            iRetorno = rRetornarInformacao_ECF_Daruma(1, Vetor_Cupom_Aberto)

            If iRetorno <> 1 Then
                DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
            End If

            Vl_GT = Trim(Vetor_Cupom_Aberto)

            ' The length is taken after Trim, so a serial with trailing padding or fewer than 20
            ' real characters fails this check.
            If Not Len(Nr_Fabricacao) = 20 Then

                MsgBox("A IMPRESSORA FISCAL NÃO FOI INICIALIZADA CORRETAMENTE." & Chr(13) & _
                       "A APLICAÇÃO SERÁ FINALIZADA.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                ' Application.Exit only asks the message loop to close, so Exit Sub is still
                ' needed to stop this method from going on with the printer reads.
                System.Windows.Forms.Application.Exit()

                Exit Sub

            End If
        Else

            Vl_GT = 0

        End If

        iRetorno = rCFVerificarStatus_ECF_Daruma(Lt_Str_Status, It_Int_Status)

        ' Because of OrElse, the return is only shown when it is not 1, and the block runs only if
        ' that display call returns True.
        If iRetorno = 1 OrElse DarumaFramework_Mostrar_Retorno_ECF(iRetorno) Then

            ' Val turns the status text into a number that is stored back as text. For example
            ' "00" becomes "0" and "05" becomes "5", so the comparison with "0" further down
            ' matches a zero status however it was padded.
            Lt_Str_Status = Val(Lt_Str_Status)

            If Not Verifica_Configuracao_ECF() Then

                X_Somente_Consulta = True

                ' Any non-zero integer status counts as True here and triggers cancellation of the
                ' document in progress.
                If It_Int_Status Then

                    iRetorno = iCFCancelar_ECF_Daruma()

                    If iRetorno <> 1 Then
                        DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                    End If
                End If

            End If

            ' Z data is read only when Get_Cupom_Aberto reports no open receipt. Otherwise
            ' Vetor_Data_Ultima_Reducao stays 8 spaces, never equals a formatted date, and the
            ' flow takes the Else branch below.
            If Get_Cupom_Aberto(False) = False Then

                iRetorno = rRetornarDadosReducaoZ_ECF_Daruma(Vetor_Dados_Reducao_ECF)

                If iRetorno <> 1 Then
                    DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                End If

                ' The first 8 characters are ddMMyyyy; for example "ddMMyyyy" becomes
                ' "dd/MM/yyyy".
                Vetor_Data_Ultima_Reducao = Mid(Vetor_Dados_Reducao_ECF, 1, 2) & "/" & Mid(Vetor_Dados_Reducao_ECF, 3, 2) & "/" & Mid(Vetor_Dados_Reducao_ECF, 5, 4)

                ' If the text is not a valid date, the slashed raw text is kept as is, so the
                ' equality test below simply fails.
                If IsDate(Vetor_Data_Ultima_Reducao) Then
                    Vetor_Data_Ultima_Reducao = Format(CDate(Vetor_Data_Ultima_Reducao), "dd/MM/yyyy")
                End If

            End If

            Try

                ' Only the 8-character first output is used, as the printer's current day; the
                ' 6-character second output is left unused in this method.
                iRetorno = rDataHoraImpressora_ECF_Daruma(Vetor_Data_Ultima_Venda, Vetor_Data_Sistema)

                If iRetorno <> 1 Then
                    DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                End If

                Vetor_Data_Aberta_Caixa = Mid(Vetor_Data_Ultima_Venda, 1, 2) & "/" & Mid(Vetor_Data_Ultima_Venda, 3, 2) & "/" & Mid(Vetor_Data_Ultima_Venda, 5, 4)

                If IsDate(Vetor_Data_Aberta_Caixa) Then
                    Vetor_Data_Aberta_Caixa = Format(CDate(Vetor_Data_Aberta_Caixa), "dd/MM/yyyy")
                End If

                ' Fills the four form-level decimal fields (string and numeric forms for item
                ' quantity and for value) from the printer.
                iRetorno = rLerDecimais_ECF_Daruma(Qtde_String_Decimal_Item, _
                                                        Qtde_String_Decimal_Valor, Qtde_Decimal_Item, _
                                                        Qtde_Decimal_Valor)

                If iRetorno <> 1 Then
                    DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                End If

                'Caixa pode estar fechado via software e estar aberto via hardware
                'To avaliando somente os que estão fechados via hardware
                If Vetor_Data_Ultima_Reducao = Vetor_Data_Aberta_Caixa Then

                    Montar_Caixa_Fechado_Global(True)

                Else

                    ' Reads the Z data again into a second 1209-character buffer, so this branch
                    ' does not depend on whether the read at the top ran.
                    iRetorno = rRetornarDadosReducaoZ_ECF_Daruma(Vetor_Data_Hora_Ultima_Reducao)

                    If iRetorno <> 1 Then
                        DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                    End If

                    Vetor_Data_Abertura = Mid(Vetor_Data_Hora_Ultima_Reducao, 1, 2) & "/" & Mid(Vetor_Data_Hora_Ultima_Reducao, 3, 2) & "/" & Mid(Vetor_Data_Hora_Ultima_Reducao, 5, 4)

                    ' An unreadable opening date is treated as a closed cashier.
                    If Not IsDate(Vetor_Data_Abertura) Then

                        Montar_Caixa_Fechado_Global(False)
                    Else
                        ' The one-character buffer receives the reduction flag. If it still holds
                        ' its initial space, CDbl below throws, and the Catch reports the error
                        ' and skips the receipt rebuild and the payment list.
                        iRetorno = rVerificarReducaoZ_ECF_Daruma(Vetor_Reducao_ECF)

                        If iRetorno <> 1 Then
                            DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                        End If

                        If CDbl(Vetor_Reducao_ECF) = 1 Then 'retorno 1 (já emitida), 0 não foi emitida.

                            Montar_Caixa_Fechado_Global(False)
                        Else
                            Montar_Caixa_Aberto_Global(False)
                        End If

                    End If

                End If

                ' A non-zero status makes the routine rebuild the receipt in progress: header,
                ' then sale, then lost items, in that order.
                If Not Lt_Str_Status = "0" Then

                    Montar_Cabecalho_Cupom_Global()
                    Montar_Caixa_Venda_Global()
                    Montar_Itens_Perdidos_Global()

                End If

                ' Runs on both the open and closed paths; the Catch is the only way it is skipped.
                Carrega_Formas_Pagamento(cmb_FormaPagamento, 0)

            Catch ex As Exception

                ' Reports the exception text together with the name of the method obtained by
                ' reflection.
                Trata_Erros(ex.Message & vbCrLf & _
                                                 "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

            End Try
        End If
    End Sub

    ''' <summary>
    ''' FiscNet path: each step goes through FiscNet_Obtem_Retornos or
    ''' FiscNet_Verifica_iRetorno_Impressora, and any False result ends the routine silently,
    ''' without building cashier state or loading payments.
    ''' </summary>
    Private Sub ObterComunicacoInformacoesUranoElgin(tentarReconectar As Boolean)

        Dim Ind_Cupom_Aberto As String = ""
        Dim vDadosUltimaReducao As String = ""
        Dim vDataUltimaReducao As String = String.Empty
        Dim vDianaAberto As String = ""
        Dim vDataSistema As String = ""
        Dim vDataAbertura As String = ""

        vDataUltimaReducao = Space(8)
        vDataSistema = Space(10)

        'Carrega as configurações default da impressora        
        Get_Configuracoes_Impressora()
        ' This return is not tested here; the check below validates it only after the grand-total
        ' read.
        iRetorno = DLLG2_IniciaDriver(Nr_Porta)

        ' Nr_Fabricacao is read from the printer only further down, so this test sees whatever the
        ' field held on entry.
        If Not Trim(Nr_Fabricacao) = "EMULADOR" Then

            Vl_GT = ""

            ' Reads the monetary value named GT into Vl_GT; a failed read exits before the driver
            ' result is even validated.
            If Not FiscNet_Obtem_Retornos(Vl_GT, "Load Sistema", _
                                           "LeMoeda", "NomeDadoMonetario", "GT", 7, True) Then

                Exit Sub

            End If
        Else
            Vl_GT = 0
        End If

        'Valida iRetorno da FiscNet 
        If FiscNet_Verifica_iRetorno_Impressora("Load Sistema - DLLG2_IniciaDriver", True) _
           = True Then

            DLLG2_SetaArquivoLog("urano.gii")

            If Not FiscNet_Verifica_iRetorno_Impressora("Load Sistema - DLLG2_SetaArquivoLog", True) Then

                Exit Sub

            End If

            ' Sets a 60-second timeout; the result goes into iRetorno_FiscNet and is checked on
            ' the next line.
            DLLG2_DefineTimeout(iRetorno_FiscNet, 60)

            'Valida iRetorno da FiscNet 
            If Not FiscNet_Verifica_iRetorno_Impressora("Load Sistema - DLLG2_DefineTimeout", True) Then
                Exit Sub
            End If

            ' The serial number is read as text straight into Nr_Fabricacao, with no length check
            ' in this path.
            If FiscNet_Obtem_Retornos(Nr_Fabricacao, "Load Sistema", _
                                       "LeTexto", "NomeTexto", "NumeroSerieECF", 7, True) = True Then

                If (Busca_Impressora(Nr_Fabricacao) <= 0) Then
                    X_Somente_Consulta = True
                    MsgBox("IMPRESSORA NÃO CADASTRADA. FAVOR VERIFIQUE O CADASTRO!" & vbNewLine & "NÚMERO DE SÉRIE: " & Nr_Fabricacao, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    Exit Sub
                End If

                ' The indicator DocumentoAberto is "1" when a document is open, which drives both
                ' the cancellation and the receipt rebuild below.
                If FiscNet_Obtem_Retornos(Ind_Cupom_Aberto, "Load Sistema", _
                                           "LeIndicador", "NomeIndicador", "DocumentoAberto", 7, True) = True Then

                    If Not Verifica_Configuracao_ECF() Then

                        X_Somente_Consulta = True

                        If Ind_Cupom_Aberto = "1" Then

                            ' Parameters are cleared before ExecutaComando so no leftover
                            ' parameter is sent with CancelaCupom.
                            FiscNet_Limpa_Parametros()

                            DLLG2_ExecutaComando(iRetorno_FiscNet, "CancelaCupom")

                            If Not FiscNet_Verifica_iRetorno_Impressora _
                                ("Load Sistema - DLLG2_ExecutaComando: CancelaCupom", True) Then

                                Exit Sub

                            End If
                        End If
                    End If

                    If FiscNet_Obtem_Retornos(vDadosUltimaReducao, "Load Sistema", _
                                           "LeTexto", "NomeTexto", "DadosUltimaReducaoZ", 7, True) Then

                        'Correção GT:

                        'Conforme observação da Urano, a data da última redução encontra-se nessa posição do alfanumérico de retorno.
                        'A partir de 05/02/2021 teremos possíveis problemas no forçar error no PDV, podendo perder o GT, pois ao abrir novamente não será possível pegá-lo, devido a mudança de ano (dois últimos caracteres da data).
                        vDataUltimaReducao = Mid(vDadosUltimaReducao, 583, 2) & "/" & Mid(vDadosUltimaReducao, 585, 2) & "/" & Mid(vDadosUltimaReducao, 587, 2)

                        ' Parsing a dd/MM/yy text and formatting it as dd/MM/yyyy gives a
                        ' four-digit year, so it can be compared with the system date formatted
                        ' the same way.
                        If IsDate(vDataUltimaReducao) Then
                            vDataUltimaReducao = Format(CDate(vDataUltimaReducao), "dd/MM/yyyy")
                        End If

                        Try

                            ' The three reads are nested, so if any of them fails, no cashier
                            ' state is built and payment methods are not loaded.
                            If FiscNet_Obtem_Retornos(vDianaAberto, "Load Sistema", 
                                                       "LeIndicador", "NomeIndicador", "DiaAberto", 7, True) = True Then

                                If FiscNet_Obtem_Retornos(vDataSistema, "Load Sistema", 
                                                           "LeData", "NomeData", "Data", 7, True) = True Then

                                    If IsDate(vDataSistema) Then
                                        vDataSistema = Format(CDate(vDataSistema), "dd/MM/yyyy")
                                    End If

                                    If FiscNet_Obtem_Retornos(vDataAbertura, "Load Sistema", 
                                                               "LeData", "NomeData", "DataAbertura", 7, True) = True Then

                                        If IsDate(vDataAbertura) Then
                                            vDataAbertura = Format(CDate(vDataAbertura), "dd/MM/yyyy")
                                        End If

                                        ' A last reduction on today's date closes the day (True).
                                        ' A system date different from the opening date gives a
                                        ' closed cashier (False). Only matching system and opening
                                        ' dates leave it open.
                                        If vDataUltimaReducao = vDataSistema Then

                                            Montar_Caixa_Fechado_Global(True)

                                        ElseIf Not vDataSistema = vDataAbertura Then

                                            Montar_Caixa_Fechado_Global(False)

                                        Else

                                            Montar_Caixa_Aberto_Global(False)

                                        End If

                                        ' Ind_Cupom_Aberto still holds the value read before any
                                        ' cancellation above, so a cancelled document still leads
                                        ' to the rebuild steps.
                                        If Ind_Cupom_Aberto = "1" Then

                                            Montar_Cabecalho_Cupom_Global()
                                            Montar_Caixa_Venda_Global()
                                            Montar_Itens_Perdidos_Global()

                                        End If

                                        Carrega_Formas_Pagamento(cmb_FormaPagamento, 0)
                                    End If
                                End If
                            End If

                        Catch ex As Exception

                            Trata_Erros(ex.Message & vbCrLf & _
                                      "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

                        End Try
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Epson path: success is a return of 0, unlike the Daruma and Elgin calls. A non-zero return
    ''' is passed to Epson_Verifica_iRetorno_Impressora, and its result is not used to stop the
    ''' flow.
    ''' </summary>
    Private Sub ObterComunicacaoInformacoesEpson(tentarReconectar As Boolean)

        Dim Vetor_Numero_Serie As String = String.Empty
        Dim Ind_Cupom_Aberto As String = String.Empty
        Dim Vetor_Data_Ultima_Reducao As String = String.Empty

        Dim Vetor_Data_Aberta_Caixa As String = String.Empty
        Dim Vetor_Data_Abertura As String = String.Empty

        ' Vl_GT is pre-sized to 18 characters because EPSON_Obter_GT writes the grand total into
        ' it.
        Vl_GT = Space(18)

        Vetor_Numero_Serie = Space(110)

        Ind_Cupom_Aberto = Space(56)

        Vetor_Data_Aberta_Caixa = Space(14)
        Vetor_Data_Abertura = Space(14)

        'Carrega as configurações default da impressora

        Get_Configuracoes_Impressora()

        ' The serial port is opened with Nr_Bits and Nr_Porta, which are taken after
        ' Get_Configuracoes_Impressora has run.
        iRetorno = EPSON_Serial_Abrir_Porta(Nr_Bits, Nr_Porta)

        If CInt(iRetorno) <> 0 Then
            Epson_Verifica_iRetorno_Impressora("Load Sistema - EPSON_Serial_Abrir_Porta")
        End If

        iRetorno = EPSON_Obter_Dados_Impressora(Vetor_Numero_Serie)

        If CInt(iRetorno) <> 0 Then
            Epson_Verifica_iRetorno_Impressora("Load Sistema - EPSON_Obter_Dados_Impressora")
        End If

        ' The serial is the first 20 characters of the 110-character data buffer, untrimmed. As
        ' long as the buffer keeps at least 20 characters, the length check below passes.
        Nr_Fabricacao = Mid(Vetor_Numero_Serie, 1, 20)

        If (Busca_Impressora(Nr_Fabricacao) <= 0) Then
            X_Somente_Consulta = True
            MsgBox("IMPRESSORA NÃO CADASTRADA. FAVOR VERIFIQUE O CADASTRO!" & vbNewLine & "NÚMERO DE SÉRIE: " & Nr_Fabricacao, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            Exit Sub
        End If

        If Not Trim(Nr_Fabricacao) = "EMULADOR" Then

            iRetorno = EPSON_Obter_GT(Vl_GT)

            If CInt(iRetorno) <> 0 Then
                Epson_Verifica_iRetorno_Impressora("Load Sistema - EPSON_Obter_GT")
            End If

            If Not Len(Nr_Fabricacao) = 20 Then

                MsgBox("A IMPRESSORA FISCAL NÃO FOI INICIALIZADA CORRETAMENTE." & Chr(13) & _
                       "A APLICAÇÃO SERÁ FINALIZADA.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                System.Windows.Forms.Application.Exit()

                Exit Sub

            End If
        Else

            Vl_GT = 0

        End If

        ' The return of this call is overwritten by the next call without being checked.
        iRetorno = EPSON_Config_Mensagem_Aplicacao_Auto("WWW.SISTEMA.EXAMPLE", "")

        iRetorno = EPSON_Obter_Estado_Cupom(Ind_Cupom_Aberto)

        If CInt(iRetorno) <> 0 Then
            Epson_Verifica_iRetorno_Impressora("Load Sistema - EPSON_Obter_Estado_Cupom")
        End If

        If Not Verifica_Configuracao_ECF() Then

            X_Somente_Consulta = True

            ' The first two characters "01" of the receipt state mean a receipt is open, both here
            ' and in the rebuild test at the end.
            If Mid(Ind_Cupom_Aberto, 1, 2) = "01" Then

                iRetorno = EPSON_Fiscal_Cancelar_Cupom

                If CInt(iRetorno) <> 0 Then
                    Epson_Verifica_iRetorno_Impressora("Load Sistema - EPSON_Fiscal_Cancelar_Cupom")
                End If
            End If

            ' Resets the form's cursor only on this branch.
            Cursor = Cursors.Default

        End If

        ' Characters 1160 to 1167 of the last Z reduction's data hold its ddMMyyyy date.
        Vetor_Data_Ultima_Reducao = Space(1167)
        iRetorno = EPSON_Obter_Dados_Ultima_RZ(Vetor_Data_Ultima_Reducao)

        If CInt(iRetorno) <> 0 Then
            Epson_Verifica_iRetorno_Impressora("Load Sistema - EPSON_Obter_Dados_Ultima_RZ")
        End If

        ' For example, characters "ddMMyyyy" at positions 1160-1167 become "dd/MM/yyyy".
        Vetor_Data_Ultima_Reducao = Mid(Vetor_Data_Ultima_Reducao, 1160, 2) & "/" & Mid(Vetor_Data_Ultima_Reducao, 1162, 2) & "/" & Mid(Vetor_Data_Ultima_Reducao, 1164, 4)

        If IsDate(Vetor_Data_Ultima_Reducao) Then
            Vetor_Data_Ultima_Reducao = Format(CDate(Vetor_Data_Ultima_Reducao), "dd/MM/yyyy")
        End If

        Try

            iRetorno = EPSON_Obter_Hora_Relogio(Vetor_Data_Aberta_Caixa)

            If iRetorno <> 0 Then
                Epson_Verifica_iRetorno_Impressora("Load Sistema - EPSON_Obter_Hora_Relogio")
            End If

            ' The first 8 characters of the clock reading are ddMMyyyy and give the current day.
            Vetor_Data_Aberta_Caixa = Mid(Vetor_Data_Aberta_Caixa, 1, 2) & "/" & Mid(Vetor_Data_Aberta_Caixa, 3, 2) & "/" & Mid(Vetor_Data_Aberta_Caixa, 5, 4)

            If IsDate(Vetor_Data_Aberta_Caixa) Then
                Vetor_Data_Aberta_Caixa = Format(CDate(Vetor_Data_Aberta_Caixa), "dd/MM/yyyy")
            End If

            If Vetor_Data_Ultima_Reducao = Vetor_Data_Aberta_Caixa Then

                Montar_Caixa_Fechado_Global(True)

            Else

                iRetorno = EPSON_Obter_Data_Hora_Jornada(Vetor_Data_Abertura)

                If iRetorno <> 0 Then
                    Epson_Verifica_iRetorno_Impressora("Load Sistema - EPSON_Obter_Data_Hora_Jornada")
                End If

                Vetor_Data_Abertura = Mid(Vetor_Data_Abertura, 1, 2) & "/" & Mid(Vetor_Data_Abertura, 3, 2) & "/" & Mid(Vetor_Data_Abertura, 5, 4)

                If IsDate(Vetor_Data_Abertura) Then
                    Vetor_Data_Abertura = Format(CDate(Vetor_Data_Abertura), "dd/MM/yyyy")
                End If

                ' CDate throws if either text is not a date, and the Catch then skips the receipt
                ' rebuild and the payment list.
                If CDate(Vetor_Data_Aberta_Caixa) = CDate(Vetor_Data_Abertura) Then

                    Montar_Caixa_Aberto_Global(False)

                Else

                    Montar_Caixa_Fechado_Global(False)

                End If
            End If

            If Mid(Ind_Cupom_Aberto, 1, 2) = "01" Then

                Montar_Cabecalho_Cupom_Global()
                Montar_Caixa_Venda_Global()
                Montar_Itens_Perdidos_Global()

            End If

            Carrega_Formas_Pagamento(cmb_FormaPagamento, 0)

        Catch ex As Exception


            Trata_Erros(ex.Message & vbCrLf & _
                                              "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Elgin X5 path: success is a return of 1. The open or closed decision rests on the pending-Z
    ''' flag and not on the dates.
    ''' </summary>
    Private Sub ObterComunicaoInformacoesElginX5(tentarRecontar As Boolean)

        Dim vDataUltimaReducao As String = String.Empty
        Dim vVerificarZPendente As String = String.Empty
        Dim vZPendente As Long

        'Impressora  UTILIZANDO BIBLIOTECA ELGIN STANDARD ÚLTIMA VERSÃO TESTE 03/08/2018
        vDataUltimaReducao = Space(6)
        vVerificarZPendente = Space(6)

        'iniciando a porta de comunicação .
        iRetorno = Elgin_AbrePortaSerial()

        If Not iRetorno = 1 Then
            Elgin_Verifica_iRetorno_Impressora("Load Sistema - Elgin_AbrePortaSerial")
        End If

        '------------------------------------------
        '--- Verifica se impressora está ligada ---
        '------------------------------------------
        iRetorno = Elgin_VerificaImpressoraLigada()

        ' A printer that is not powered on ends the application when the return check returns
        ' False.
        If Not iRetorno = 1 Then

            If Not Elgin_Verifica_iRetorno_Impressora("Load Sistema - Elgin_VerificaImpressoraLigada") Then

                System.Windows.Forms.Application.Exit()

                Exit Sub

            End If

        End If

        '------------------------------------------
        '--- Leitura do número de série do ECF ----
        '------------------------------------------
        Nr_Fabricacao = Space(20)

        iRetorno = Elgin_NumeroSerie(Nr_Fabricacao)

        If Not iRetorno = 1 Then
            Elgin_Verifica_iRetorno_Impressora("Load Sistema - Elgin_NumeroSerie")
        End If

        If (Busca_Impressora(Nr_Fabricacao) <= 0) Then
            X_Somente_Consulta = True
            MsgBox("IMPRESSORA NÃO CADASTRADA. FAVOR VERIFIQUE O CADASTRO!" & vbNewLine & "NÚMERO DE SÉRIE: " & Nr_Fabricacao, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            Exit Sub
        End If

        '------------------------------------------
        '--- Verifica GT do ECF -----------------
        '------------------------------------------
        If Not Trim(Nr_Fabricacao) = "EMULADOR" Then

            Vl_GT = Space(18)

            iRetorno = Elgin_GrandeTotal(Vl_GT)

            If Not iRetorno = 1 Then
                Elgin_Verifica_iRetorno_Impressora("Load Sistema - Elgin_GrandeTotal")
            End If

            ' Since the buffer was created with 20 characters, this check passes unless the
            ' library returns a string of another length.
            If Not Len(Nr_Fabricacao) = 20 Then

                MsgBox("A IMPRESSORA FISCAL NÃO FOI INICIALIZADA CORRETAMENTE." & Chr(13) & _
                             "A APLICAÇÃO SERÁ FINALIZADA.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                System.Windows.Forms.Application.Exit()

                Exit Sub

            End If

        Else

            Vl_GT = 0

        End If

        '------------------------------------------
        '--- Programa Mensagem da Auto-Conf ------
        '------------------------------------------
        iRetorno = Elgin_ProgramaIdAplicativoMFD("WWW.SISTEMA.EXAMPLE")

        If Not iRetorno = 1 Then
            Elgin_RetornoImpressora(iRetorno, "Load Sistema - Elgin_ProgramaIdAplicativoMFD")
        End If

        '------------------------------------------
        '-- Verifica Estado da Impressora MFD -----
        '------------------------------------------				
        iRetorno = Elgin_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)

        If Not iRetorno = 1 Then
            Elgin_Verifica_iRetorno_Impressora("Load Sistema - Elgin_VerificaEstadoImpressoraMFD")
        End If

        If Not Verifica_Configuracao_ECF() Then

            X_Somente_Consulta = True

            If iSt1 = 2 Or iSt1 = 66 Then

                iRetorno = Elgin_CancelaCupom()

                If Not iRetorno = 1 Then
                    Elgin_Verifica_iRetorno_Impressora("Load Sistema - Elgin_CancelaCupom")
                End If

            End If
        End If

        'IDENTIFICA O DIA DE REDUÇÃO REALIZADA...

        iRetorno = Elgin_DataHoraReducao(vDataUltimaReducao, vVerificarZPendente)

        If iRetorno <> 1 Then
            Elgin_Verifica_iRetorno_Impressora("Load Sistema - Elgin_DataHoraReducao")
        End If

        If IsDate(vDataUltimaReducao) Then
            vDataUltimaReducao = Format(CDate(vDataUltimaReducao), "dd/MM/yyyy")
        End If

        Try

            ' vZPendente receives the pending-Z flag; only the value 1 gives a closed cashier, and
            ' this path never passes True to Montar_Caixa_Fechado_Global.
            iRetorno = Elgin_VerificaZPendente(vZPendente)

            If iRetorno <> 1 Then
                Elgin_Verifica_iRetorno_Impressora("Load Sistema - Elgin_VerificaZPendente")
            End If

            If vZPendente = 1 Then ' Está Z Pendente e não pode executar Z de dia menor ou igual

                Montar_Caixa_Fechado_Global(False)

            Else

                Montar_Caixa_Aberto_Global(False)

            End If

            ' Uses the iSt1 read before any cancellation above, so a cancelled receipt still leads
            ' to the rebuild steps.
            If iSt1 = 2 Or iSt1 = 66 Then

                Montar_Cabecalho_Cupom_Global()
                Montar_Caixa_Venda_Global()
                Montar_Itens_Perdidos_Global()

            End If

            Carrega_Formas_Pagamento(cmb_FormaPagamento, 0)

        Catch ex As Exception

            Trata_Erros(ex.Message & vbCrLf & _
                                      "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

End Class

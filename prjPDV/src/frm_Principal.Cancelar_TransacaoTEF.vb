' Prints a two-copy TEF advance receipt on whichever fiscal printer model is configured, and
' cancels or declines the TEF transactions held in the printer object's transaction list.
' Gerar_Recibo_Adiantamento_TEF reads one transfer row through ADO and builds a fixed-layout text.
' It sends that text through the vendor wrapper chosen by Variaveis.Codigo_Modelo_Impressora, then
' records the document and clears the advance fields it read. Cancelar_TransacaoTEF_Pendente
' declines an unconfirmed transaction first, then calls Cancelar_TransacaoTEF if any transactions
' remain. Cancelar_TransacaoTEF retries each cancellation until the receipt prints, then empties
' the list.
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Empresarial.Negocios
Imports prj_PDV.Parametros
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Entities
Imports ADODB
Imports nMivorio.Tools.Extensions

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Callers set Variaveis.Cd_TRF_Adiantamento, Ds_Tipo_Adiantamento_TEF and
    ''' Ds_FrPato_Adiantamento_TEF before calling. The last two are printed as they are, since the
    ''' query does not return them. Errors end up as text in lbl_Produto rather than being rethrown.
    ''' </summary>
    Private Sub Gerar_Recibo_Adiantamento_TEF()

        Dim RsTRF As New Recordset

        Try

            ' A code of zero or below means no advance is pending. The method then returns at
            ' once, without touching the database, the printer or the saved document.
            If Variaveis.Cd_TRF_Adiantamento <= 0 Then Exit Sub

            st_Status.Text = "Aguarde... Buscando Transferência Adiantamento TEF."

            Dim Sql As String = String.Empty
            Dim Texto As String = String.Empty

            With RsTRF

                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor gives ADO a real RecordCount; a server-side forward-only
                ' cursor would report -1 and the check below would never pass.
                .CursorLocation = CursorLocationEnum.adUseClient

                ' The transfer code is a numeric variable concatenated into the WHERE clause, so
                ' the query returns at most the rows for that one code.
                Sql = "SELECT CD_TRANSFERENCIA, " & _
                      "       DT_TRANSFERENCIA, " & _
                      "       DS_ENTIDADE, " & _
                      "       CD_CONTA_CORRENTE_ENTRADA, " & _
                      "       DS_CONTA_CORRENTE_ENTRADA, " & _
                      "       ISNULL(NR_DOCUMENTO,0) as NR_DOCUMENTO, " & _
                      "       VL_TRANSFERENCIA " & _
                      "FROM DBO.SEL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS " & _
                      "WHERE (CD_TRANSFERENCIA = " & Cd_TRF_Adiantamento & ")"

                ' The method name and the form Name are passed along with the recordset and the
                ' SQL, so Abrir_RecordSet opens RsTRF on the connection set above.
                Procedures.Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Name, RsTRF, Sql)

                Sql = String.Empty

                ' With no matching row, nothing is printed. Execution still falls through to the
                ' document recording and the clearing of the advance fields after the With block.
                If .RecordCount > 0 Then

                    Texto += "----------------------------------------" & vbNewLine
                    Texto += "       RECIBO DE ADIANTAMENTO TEF        " & vbNewLine
                    Texto += "----------------------------------------" & vbNewLine
                    Texto += vbNewLine
                    ' Each value is cut with Mid(...,1,28), keeping at most 28 characters. A
                    ' transfer code of 12345 prints unchanged. CStr on a database null raises an
                    ' exception, caught below, and the advance is then left uncleared.
                    Texto += "CÓD. TRANSFERÊNCIA: " & (Mid(CStr(.Fields("CD_TRANSFERENCIA").Value), 1, 28)) & vbNewLine
                    Texto += "DATA..............: " & (Mid(CStr(.Fields("DT_TRANSFERENCIA").Value), 1, 28)) & vbNewLine
                    Texto += "ENTIDADE..........: " & (Mid(CStr(.Fields("DS_ENTIDADE").Value), 1, 28)) & vbNewLine
                    ' The account code and description are joined as code-description, for example
                    ' 3-CAIXA, and cut to 27 characters instead of 28.
                    Texto += "CONTA CORRENTE....: " & (Mid((CStr(.Fields("CD_CONTA_CORRENTE_ENTRADA").Value & "-" & .Fields("DS_CONTA_CORRENTE_ENTRADA").Value)), 1, 27)) & vbNewLine
                    Texto += "TIPO PAGTO........: " & (Mid(CStr(Variaveis.Ds_Tipo_Adiantamento_TEF), 1, 28)) & vbNewLine
                    Texto += "FORMA PAGTO.......: " & (Mid(CStr(Variaveis.Ds_FrPato_Adiantamento_TEF), 1, 28)) & vbNewLine
                    ' The query wraps NR_DOCUMENTO in ISNULL(...,0), so this field prints 0 rather
                    ' than failing when the row has no document number.
                    Texto += "DOCUMENTO.........: " & (Mid(CStr(.Fields("NR_DOCUMENTO").Value), 1, 28)) & vbNewLine
                    Texto += "VALOR.............: " & (Mid(CStr(.Fields("VL_TRANSFERENCIA").Value), 1, 28)) & vbNewLine
                    Texto += "----------------------------------------" & vbNewLine
                    Texto += vbNewLine
                    Texto += vbNewLine
                    ' The underline and the blank lines after it leave room for a handwritten
                    ' signature and feed paper past the cutter before the copy ends.
                    Texto += "________________________________________" & vbNewLine

                    Texto += "       ASSINATURA" & vbNewLine
                    Texto += vbNewLine
                    Texto += vbNewLine
                    Texto += vbNewLine
                    Texto += vbNewLine
                    Texto += vbNewLine

                    ' Model codes: 1 Pririro object API, 3 Daruma, 4 and 8 FiscNet, 5 Epson, 6
                    ' Elgin, 7 ECF, 10 Pririro DLL. Any other code prints nothing, but the
                    ' document is still recorded and the advance cleared.
                    Select Case Variaveis.Codigo_Modelo_Impressora
                        ' Pririro
                        Case ModeloImpressora.Pririro
                            ' A management report left open from earlier is closed first, so
                            ' AbrirGerencial starts a new one instead of failing on an open
                            ' document.
                            If Variaveis.ImpressoraECF.OperacaoNaoFiscal.Status.GerencialAberto Then
                                Variaveis.ImpressoraECF.OperacaoNaoFiscal.Relatorio.Fechar()
                            End If

                            Variaveis.ImpressoraECF.OperacaoNaoFiscal.AbrirGerencial()

                            ' The loop prints the same text twice inside one report. The cut runs
                            ' only after copy 1, so the two receipts come out as separate slips.
                            For n As Integer = 1 To 2 Step 1

                                Variaveis.ImpressoraECF.OperacaoNaoFiscal.Relatorio.Imprimir(Texto)
                                If n = 1 Then
                                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_AcionaGuilhotinaMFD(0)
                                    ' The return of the cut is checked right away. The print calls
                                    ' in this branch return no code here, so a print failure can
                                    ' surface only as an exception.
                                    Call Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Recibo Adiantamento - Pririro_FI_AcionaGuilhotinaMFD", False)
                                End If

                            Next

                            Variaveis.ImpressoraECF.OperacaoNaoFiscal.Relatorio.Fechar()
                            ' Daruma
                        Case ModeloImpressora.Daruma
                            ' Param is a String, so the later assignment Param = 1 is converted to
                            ' the text "1" before it reaches the cutter call.
                            Dim Param As String
                            Param = "REL. GERENCIAL"
                            Variaveis.iRetorno = Daruma_ECF_FrameWork.iRGAbrir_ECF_Daruma(Param)

                            ' Daruma, Elgin, ECF and the Pririro DLL report success as 1.
                            If Variaveis.iRetorno <> 1 Then
                                Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            End If

                            For n As Integer = 1 To 2 Step 1

                                ' The result of the print on pass 1 is overwritten by the cutter
                                ' result at once. Only the pass-2 print result reaches the check
                                ' after the loop.
                                Variaveis.iRetorno = Daruma_ECF_FrameWork.iRGImprimirTexto_ECF_Daruma(Texto)

                                If n = 1 Then
                                    Param = 1
                                    Variaveis.iRetorno = Daruma_ECF_FrameWork.eAcionarGuilhotina_ECF_Daruma(Param)

                                    If Variaveis.iRetorno <> 1 Then
                                        Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                    End If
                                End If

                            Next

                            If Variaveis.iRetorno <> 1 Then
                                Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            End If

                            ' The report is closed after the text checks, whatever they returned.
                            ' Each failure only shows a message and does not stop the flow.
                            Variaveis.iRetorno = Daruma_ECF_FrameWork.iRGFechar_ECF_Daruma()

                            If Variaveis.iRetorno <> 1 Then
                                Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            End If
                            ' FiscNet
                        Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet

                            ' This branch serves both FiscNet model codes. Parameters are cleared
                            ' before the report is opened, so nothing queued earlier goes with
                            ' AbreGerencial.
                            Urano_ECF.FiscNet_Limpa_Parametros()
                            Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "NomeGerencial", "REL. GERENCIAL", 7)
                            Urano_ECF.DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "AbreGerencial")

                            ' If opening the report fails, the sub exits here. The Finally block
                            ' still closes the recordset, but no document is recorded and the
                            ' advance fields are left set.
                            If Urano_ECF.FiscNet_Verifica_iRetorno_Impressora("GERAR RECIBO ADIANTAMENTO TEF - DLLG2_ExecutaComando: AbreGerencial", True) = False Then
                                Exit Sub
                            End If

                            For n As Integer = 1 To 2 Step 1
                                ' The text parameter is added again before each ImprimeTexto, once
                                ' per copy. No cut runs in this branch, so both copies come out on
                                ' one strip.
                                Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "TextoLivre", Texto, 7)
                                Urano_ECF.DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "ImprimeTexto")

                                Urano_ECF.FiscNet_Verifica_iRetorno_Impressora("GERAR RECIBO ADIANTAMENTO TEF - DLLG2_ExecutaComando: ImprimeTexto", True)
                            Next

                            ' Parameters are cleared again so that EncerraDocumento is executed
                            ' without the last text parameter.
                            Urano_ECF.FiscNet_Limpa_Parametros()
                            Urano_ECF.DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "EncerraDocumento")

                            Urano_ECF.FiscNet_Verifica_iRetorno_Impressora("GERAR RECIBO ADIANTAMENTO TEF - DLLG2_ExecutaComando: EncerraDocumento", True)
                            'Epson
                        Case ModeloImpressora.Epson
                            ' This vendor reports success as 0, unlike the other branches, which
                            ' test for 1.
                            Dim Param As String = "1"
                            Variaveis.iRetorno = Epson_ECF.EPSON_NaoFiscal_Abrir_Relatorio_Gerencial(Param)

                            If Variaveis.iRetorno <> 0 Then
                                Epson_ECF.Epson_Verifica_iRetorno_Impressora("GERAR RECIBO ADIANTAMENTO TEF - EPSON_NaoFiscal_Abrir_Relatorio_Gerencial")
                            End If

                            For n As Integer = 1 To 2 Step 1
                                Variaveis.iRetorno = Epson_ECF.EPSON_NaoFiscal_Imprimir_LinhaEX(Texto)

                                If n = 1 Then
                                    Variaveis.iRetorno = Epson_ECF.EPSON_Impressora_Cortar_Papel()

                                    If Variaveis.iRetorno <> 0 Then
                                        Epson_ECF.Epson_Verifica_iRetorno_Impressora("GERAR RECIBO ADIANTAMENTO TEF - EPSON_Impressora_Cortar_Papel")
                                    End If
                                End If
                            Next

                            ' After the loop, iRetorno holds the pass-2 print result; the pass-1
                            ' print result was overwritten by the cutter call.
                            If Variaveis.iRetorno <> 0 Then
                                Epson_ECF.Epson_Verifica_iRetorno_Impressora("GERAR RECIBO ADIANTAMENTO TEF - EPSON_NaoFiscal_Imprimir_LinhaEX")
                            End If

                            Variaveis.iRetorno = Epson_ECF.EPSON_NaoFiscal_Fechar_Relatorio_Gerencial(True)

                            If Variaveis.iRetorno <> 0 Then
                                Epson_ECF.Epson_Verifica_iRetorno_Impressora("GERAR RECIBO ADIANTAMENTO TEF - EPSON_NaoFiscal_Fechar_Relatorio_Gerencial")
                            End If
                            ' Elgin
                        Case ModeloImpressora.ElginX5
                            ' This branch reports success as 1. The text is sent through the
                            ' linked non-fiscal receipt call, twice, with no cut between the
                            ' copies.
                            Variaveis.iRetorno = Elgin_ECF.Elgin_AbreRelatorioGerencial()

                            If Variaveis.iRetorno <> 1 Then
                                Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("GERAR RECIBO ADIANTAMENTO TEF - Elgin_AbreRelatorioGerencial")
                            End If

                            For n As Integer = 1 To 2 Step 1
                                Variaveis.iRetorno = Elgin_ECF.Elgin_UsaComprovanteNaoFiscalVinculado(Texto)
                            Next

                            ' Only the second send's return is checked; the first is overwritten
                            ' inside the loop.
                            If Variaveis.iRetorno <> 1 Then
                                Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("GERAR RECIBO ADIANTAMENTO TEF - Elgin_UsaComprovanteNaoFiscalVinculado")
                            End If

                            Variaveis.iRetorno = Elgin_ECF.Elgin_FechaComprovanteNaoFiscalVinculado()

                            If Variaveis.iRetorno <> 1 Then
                                Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("GERAR RECIBO ADIANTAMENTO TEF - Elgin_FechaComprovanteNaoFiscalVinculado")
                            End If

                            'ECF
                        Case ModeloImpressora.Sweda
                            ' Any return other than 1 calls Err.Raise, which jumps to the Catch
                            ' below. The report may then stay open, and recording and clearing are
                            ' skipped.
                            Variaveis.iRetorno = ECF_ECF.ECF_AbreRelatorioGerencial()

                            If Variaveis.iRetorno <> 1 Then
                                Err.Raise(1)
                            End If

                            For n As Integer = 1 To 2 Step 1
                                Variaveis.iRetorno = ECF_ECF.ECF_UsaComprovanteNaoFiscalVinculado(Texto)
                            Next

                            If Variaveis.iRetorno <> 1 Then
                                Err.Raise(1)
                            End If

                            Variaveis.iRetorno = ECF_ECF.ECF_FechaRelatorioGerencial()

                            If Variaveis.iRetorno <> 1 Then
                                Err.Raise(1)
                            End If

                        Case ModeloImpressora.PririroUsb
                            Dim Param As String = "0"
                            ' The report parameter comes from Funcoes.Get_Relatorio, which looks
                            ' it up by name; the initial "0" is always replaced.
                            Param = Funcoes.Get_Relatorio("REL. GERENCIAL")
                            Variaveis.iRetorno = Pririro_ECF.Pririro_FI_AbreRelatorioGerencialMFD(Param)

                            If Variaveis.iRetorno <> 1 Then
                                Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("GERAR RECIBO ADIANTAMENTO TEF - Pririro_FI_AbreRelatorioGerencialMFD", False)
                            End If

                            For n As Integer = 1 To 2 Step 1
                                ' Copy 1's print result is overwritten by the cutter result, so
                                ' only copy 2's print result reaches the check after the loop.
                                Variaveis.iRetorno = Pririro_ECF.Pririro_FI_RelatorioGerencial(Texto)
                                If n = 1 Then
                                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_AcionaGuilhotinaMFD(0)
                                    If Variaveis.iRetorno <> 1 Then
                                        Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("GERAR RECIBO ADIANTAMENTO TEF - Pririro_FI_RelatorioGerencial", False)
                                    End If
                                End If

                            Next

                            If Variaveis.iRetorno <> 1 Then
                                Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("GERAR RECIBO ADIANTAMENTO TEF - Pririro_FI_RelatorioGerencial", False)
                            End If

                            Variaveis.iRetorno = Pririro_ECF.Pririro_FI_FechaRelatorioGerencial()

                            If Variaveis.iRetorno <> 1 Then
                                Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("GERAR RECIBO ADIANTAMENTO TEF - Pririro_FI_FechaRelatorioGerencial", False)
                            End If

                            ' Param is reset to Nothing once the report is closed.
                            Param = Nothing

                    End Select

                End If

            End With

            ' The document is recorded after any printing, including when no row was found or no
            ' model case matched.
            Call Grava_Demais_Documentos("RG", "", "", False, "", "", "", "")

            ' Clearing the three advance fields makes the next call exit at the guard, so the same
            ' receipt is not printed twice.
            Variaveis.Ds_FrPato_Adiantamento_TEF = ""
            Variaveis.Ds_Tipo_Adiantamento_TEF = ""
            Variaveis.Cd_TRF_Adiantamento = 0

        Catch ex As Exception
            ' Any exception, including the Err.Raise in the model-7 branch, is shown in
            ' lbl_Produto instead of propagating. The advance fields are then left as they were.
            lbl_Produto.Text = ex.Message
        Finally
            ' The state is checked because the recordset may never have opened. This also runs
            ' after the early Exit Sub in the FiscNet branch.
            If RsTRF.State = ObjectStateEnum.adStateOpen Then RsTRF.Close()
        End Try

    End Sub


    ''' <summary>
    ''' The network of the first transaction picks one of three loops, and that loop handles the
    ''' whole list. Each loop tries every entry and ends by clearing the list.
    ''' </summary>
    Private Sub Cancelar_TransacaoTEF()
        ' With an empty list, Rede stays empty and the last Else branch runs. Its loop runs zero
        ' times, and only ClearTransacoes executes.
        Dim Rede As String = String.Empty

        If Variaveis.ImpressoraECF.TEF.Transacoes.Count > 0 Then
            Rede = Variaveis.ImpressoraECF.TEF.Transacoes.Item(0).Rede
        End If

        st_Status.Text = "Aguarde... Cancelando TEF " & Rede & "."

        lbl_Produto.Text = "Aguarde... Cancelando TEF " & Rede & "."

        ' In this branch the list is walked from last to first. The index Count - 1 - i gives 2,
        ' 1, 0 for three transactions, so the newest is handled first.
        If Rede = "BANRISUL" Then
            ''***************************SOMENTE BANRISUL*********************************
            ''************************* TODA A REDE VAI NO FOR ABAIXO*************************************
            For i As Integer = 0 To Variaveis.ImpressoraECF.TEF.Transacoes.Count - 1 Step 1
                ' Consultation entries (CONSULTA_CDC or CONSULTA_CHEQUE) are not cancelled. They
                ' are passed to Nao_Confirmar_TransacaoTEF, which leaves the transaction
                ' unconfirmed.
                If Variaveis.ImpressoraECF.TEF.Transacoes.Item(Variaveis.ImpressoraECF.TEF.Transacoes.Count - 1 - i).Tipo = CONSULTA_CDC Or _
                   Variaveis.ImpressoraECF.TEF.Transacoes.Item(Variaveis.ImpressoraECF.TEF.Transacoes.Count - 1 - i).Tipo = CONSULTA_CHEQUE Then

                    Call Nao_Confirmar_TransacaoTEF()

                Else

                    ' The flag becomes True only when Imprimir_CancelamentoTEF returns True. A
                    ' non-zero status, an exception or a failed print sends the loop around for
                    ' another attempt on the same entry.
                    Dim Cancelamento_Executado As Boolean = False
                    While Not Cancelamento_Executado

                        Try
                            ' The keyboard is locked while the one-second pause and the manager
                            ' check run, and it is unlocked on every path. The Catch blocks unlock
                            ' it too, so it is never left locked.
                            Variaveis.ImpressoraECF.TEF.TravarTeclado(True)

                            System.Threading.Thread.Sleep(1000)

                            ' An inactive manager only shows a message. The attempt goes on, and
                            ' if CancelarTransacao then raises GerenciadorInativoException, the
                            ' Catch below takes it and the loop tries again.
                            If Not Variaveis.ImpressoraECF.TEF.GerenciadorAtivo Then
                                Variaveis.ImpressoraECF.TEF.TravarTeclado(False)

                                Call Setar_Foco_Aplicacao(False)
                                MsgBox("O GERENCIADOR PADRÃO NÃO ESTÁ ATIVO.", MsgBoxStyle.Critical, My.Application.Info.Title)

                                lbl_Produto.Text = "O Gerenciador Padrão não está ativo."
                                st_Status.Text = "O Gerenciador Padrão não está ativo."
                            End If

                            Variaveis.ImpressoraECF.TEF.TravarTeclado(False)

                            ' The 2.5-second pause comes after the keyboard is unlocked and before
                            ' the cancellation request is built.
                            System.Threading.Thread.Sleep(2500)

                            st_Status.Text = "Aguarde... Cancelando Transação TEF."
                            lbl_Produto.Text = "Aguarde... Cancelando Transação TEF."

                            Dim RedeCancelada = Variaveis.ImpressoraECF.TEF.Transacoes.Item(0).Rede
                            Dim NSUCancelado = Variaveis.ImpressoraECF.TEF.Transacoes.Item(0).NSU
                            Dim ValorCancelado = Variaveis.ImpressoraECF.TEF.Transacoes.Item(0).Valor
                            Dim IdentificacaoCancelado = Variaveis.ImpressoraECF.TEF.Transacoes.Item(0).Identificacao
                            Dim FinalizacaoCancelado = Variaveis.ImpressoraECF.TEF.Transacoes.Item(0).Finalizacao

                            'Cria a solicitação de cancelamento
                            Dim solicitacaoDeCancelamento As Pririro.Fiscal.TEF.SolicitacaoCancelamento
                            ' The request is built from the entry at the reversed index, so it
                            ' matches the entry checked for consultation type above.
                            solicitacaoDeCancelamento = Variaveis.ImpressoraECF.TEF.CriarSolicitacaoCancelamento(Variaveis.ImpressoraECF.TEF.Transacoes.Item(Variaveis.ImpressoraECF.TEF.Transacoes.Count - 1 - i))
                            'Faz o cancelamento
                            Dim transacao As Pririro.Fiscal.TEF.Transacao
                            transacao = Variaveis.ImpressoraECF.TEF.CancelarTransacao(solicitacaoDeCancelamento)
                            'Verifica se há erro
                            If transacao.Status = "0" Then
                                Cancelamento_Executado = Imprimir_CancelamentoTEF(transacao)
                                lbl_Produto.Text = transacao.TextoOperador.ToUpper
                            Else

                                Call Setar_Foco_Aplicacao(False)
                                MsgBox(transacao.TextoOperador.ToUpper, MsgBoxStyle.Exclamation, My.Application.Info.Title)

                                ' After the error message box, focus goes back to the payment
                                ' field when that field is enabled, so the operator can carry on.
                                If txt_VlPagar.Enabled Then txt_VlPagar.Focus()

                                lbl_Produto.Text = transacao.TextoOperador.ToUpper()
                            End If

                            ' Both labels are set to "Pronto." at the end of every attempt. This
                            ' overwrites the operator text shown a few lines above.
                            st_Status.Text = "Pronto."
                            lbl_Produto.Text = "Pronto."
                        Catch ex As Pririro.Fiscal.TEF.GerenciadorInativoException
                            Variaveis.ImpressoraECF.TEF.TravarTeclado(False)
                            lbl_Produto.Text = ex.Message
                        Catch ex As Exception
                            Variaveis.ImpressoraECF.TEF.TravarTeclado(False)
                            lbl_Produto.Text = ex.Message
                        End Try

                    End While

                End If
            Next


        ElseIf Rede = "REDECARD" Then
            ''***************************SOMENTE REDECARD*********************************
            ''************************* TODA A REDE VAI APENAS NO INDICE 0 POIS O ULTIMO ITEM SUBSTITUI O ANTERIOR*************************************
            For i As Integer = 0 To Variaveis.ImpressoraECF.TEF.Transacoes.Count - 1 Step 1
                ' Indice is fixed at 0, so every pass of this loop checks and cancels the first
                ' entry. The loop still runs once per entry in the list.
                Dim Indice As Integer = 0

                If Variaveis.ImpressoraECF.TEF.Transacoes.Item(Indice).Tipo = CONSULTA_CDC Or _
                   Variaveis.ImpressoraECF.TEF.Transacoes.Item(Indice).Tipo = CONSULTA_CHEQUE Then

                    Call Nao_Confirmar_TransacaoTEF()

                Else

                    Dim Cancelamento_Executado As Boolean = False
                    While Not Cancelamento_Executado

                        Try
                            Variaveis.ImpressoraECF.TEF.TravarTeclado(True)

                            System.Threading.Thread.Sleep(1000)

                            If Not Variaveis.ImpressoraECF.TEF.GerenciadorAtivo Then
                                Variaveis.ImpressoraECF.TEF.TravarTeclado(False)

                                Call Setar_Foco_Aplicacao(False)
                                MsgBox("O Gerenciador Padrão não está ativo.", MsgBoxStyle.Critical, My.Application.Info.Title)

                                lbl_Produto.Text = "O Gerenciador Padrão não está ativo."
                            End If

                            Variaveis.ImpressoraECF.TEF.TravarTeclado(False)

                            System.Threading.Thread.Sleep(2500)

                            st_Status.Text = "Aguarde... Cancelando Transação TEF."
                            lbl_Produto.Text = "Aguarde... Cancelando Transação TEF."

                            Dim RedeCancelada = Variaveis.ImpressoraECF.TEF.Transacoes.Item(Indice).Rede
                            Dim NSUCancelado = Variaveis.ImpressoraECF.TEF.Transacoes.Item(Indice).NSU
                            Dim ValorCancelado = Variaveis.ImpressoraECF.TEF.Transacoes.Item(Indice).Valor
                            Dim IdentificacaoCancelado = Variaveis.ImpressoraECF.TEF.Transacoes.Item(Indice).Identificacao
                            Dim FinalizacaoCancelado = Variaveis.ImpressoraECF.TEF.Transacoes.Item(Indice).Finalizacao

                            'Cria a solicitação de cancelamento
                            Dim solicitacaoDeCancelamento As Pririro.Fiscal.TEF.SolicitacaoCancelamento
                            ' The request always uses the entry at Indice 0, the same entry tested
                            ' for consultation type above.
                            solicitacaoDeCancelamento = Variaveis.ImpressoraECF.TEF.CriarSolicitacaoCancelamento(Variaveis.ImpressoraECF.TEF.Transacoes.Item(Indice))

                            'Faz o cancelamento
                            Dim transacao As Pririro.Fiscal.TEF.Transacao
                            transacao = Variaveis.ImpressoraECF.TEF.CancelarTransacao(solicitacaoDeCancelamento)

                            'Verifica se há erro
                            If transacao.Status = "0" Then
                                ' As in the first branch, only a printed cancellation receipt ends
                                ' the retry loop for this pass.
                                Cancelamento_Executado = Imprimir_CancelamentoTEF(transacao)
                                lbl_Produto.Text = transacao.TextoOperador.ToUpper
                            Else

                                Call Setar_Foco_Aplicacao(False)
                                MsgBox(transacao.TextoOperador.ToUpper, MsgBoxStyle.Exclamation, My.Application.Info.Title)

                                ' Focus goes back to the payment field after the rejection message
                                ' box, when that field is enabled.
                                If txt_VlPagar.Enabled Then txt_VlPagar.Focus()

                                lbl_Produto.Text = transacao.TextoOperador.ToUpper()
                            End If

                            st_Status.Text = "Pronto."
                            lbl_Produto.Text = "Pronto."
                        Catch ex As Pririro.Fiscal.TEF.GerenciadorInativoException
                            Variaveis.ImpressoraECF.TEF.TravarTeclado(False)
                            lbl_Produto.Text = ex.Message
                        Catch ex As Exception
                            Variaveis.ImpressoraECF.TEF.TravarTeclado(False)
                            lbl_Produto.Text = ex.Message
                        End Try

                    End While

                End If
            Next
        Else
            ' Any other network, or an empty Rede, comes here. This loop also runs once per entry
            ' and always uses the first entry, Item(0).
            For i As Integer = 0 To Variaveis.ImpressoraECF.TEF.Transacoes.Count - 1 Step 1
                If Variaveis.ImpressoraECF.TEF.Transacoes.Item(0).Tipo = CONSULTA_CDC Or _
                   Variaveis.ImpressoraECF.TEF.Transacoes.Item(0).Tipo = CONSULTA_CHEQUE Then

                    Call Nao_Confirmar_TransacaoTEF()

                Else

                    Dim Cancelamento_Executado As Boolean = False
                    While Not Cancelamento_Executado

                        Try
                            Variaveis.ImpressoraECF.TEF.TravarTeclado(True)

                            System.Threading.Thread.Sleep(1000)

                            If Not Variaveis.ImpressoraECF.TEF.GerenciadorAtivo Then
                                Variaveis.ImpressoraECF.TEF.TravarTeclado(False)

                                Call Setar_Foco_Aplicacao(False)
                                MsgBox("O GERENCIADOR PADRÃO NÃO ESTÁ ATIVO.", MsgBoxStyle.Critical, My.Application.Info.Title)

                                lbl_Produto.Text = "O Gerenciador Padrão não está ativo."
                                st_Status.Text = "O Gerenciador Padrão não está ativo."
                            End If

                            Variaveis.ImpressoraECF.TEF.TravarTeclado(False)

                            System.Threading.Thread.Sleep(2500)

                            st_Status.Text = "Aguarde... Cancelando Transação TEF."
                            lbl_Produto.Text = "Aguarde... Cancelando Transação TEF."

                            Dim RedeCancelada = Variaveis.ImpressoraECF.TEF.Transacoes.Item(0).Rede
                            Dim NSUCancelado = Variaveis.ImpressoraECF.TEF.Transacoes.Item(0).NSU
                            Dim ValorCancelado = Variaveis.ImpressoraECF.TEF.Transacoes.Item(0).Valor
                            Dim IdentificacaoCancelado = Variaveis.ImpressoraECF.TEF.Transacoes.Item(0).Identificacao
                            Dim FinalizacaoCancelado = Variaveis.ImpressoraECF.TEF.Transacoes.Item(0).Finalizacao

                            'Cria a solicitação de cancelamento
                            Dim solicitacaoDeCancelamento As Pririro.Fiscal.TEF.SolicitacaoCancelamento
                            ' The request is built from Item(0), matching the type test above and
                            ' the values read just before.
                            solicitacaoDeCancelamento = Variaveis.ImpressoraECF.TEF.CriarSolicitacaoCancelamento(Variaveis.ImpressoraECF.TEF.Transacoes.Item(0))

                            'Faz o cancelamento
                            Dim transacao As Pririro.Fiscal.TEF.Transacao
                            transacao = Variaveis.ImpressoraECF.TEF.CancelarTransacao(solicitacaoDeCancelamento)
                            'Verifica se há erro
                            If transacao.Status = "0" Then
                                ' A receipt printed after a status of "0" ends the retry loop; a
                                ' failed print sends it around again.
                                Cancelamento_Executado = Imprimir_CancelamentoTEF(transacao)
                                lbl_Produto.Text = transacao.TextoOperador.ToUpper
                            Else

                                Call Setar_Foco_Aplicacao(False)
                                MsgBox(transacao.TextoOperador.ToUpper, MsgBoxStyle.Exclamation, My.Application.Info.Title)

                                If txt_VlPagar.Enabled Then txt_VlPagar.Focus()

                                lbl_Produto.Text = transacao.TextoOperador.ToUpper()
                            End If

                            st_Status.Text = "Pronto."
                            lbl_Produto.Text = "Pronto."
                        Catch ex As Pririro.Fiscal.TEF.GerenciadorInativoException
                            Variaveis.ImpressoraECF.TEF.TravarTeclado(False)
                            lbl_Produto.Text = ex.Message
                        Catch ex As Exception
                            Variaveis.ImpressoraECF.TEF.TravarTeclado(False)
                            lbl_Produto.Text = ex.Message
                        End Try

                    End While

                End If
            Next

        End If

        ' The list is cleared whatever the branches did, so the next sale starts with no held
        ' transactions. This also covers entries that were only declined.
        Variaveis.ImpressoraECF.TEF.ClearTransacoes()
    End Sub

    ''' <summary>
    ''' The order matters: a pending unconfirmed transaction is declined first, then any
    ''' transactions still held are cancelled.
    ''' </summary>
    Private Sub Cancelar_TransacaoTEF_Pendente()

        ' Non-confirmation runs only when the TEF object reports an unconfirmed transaction;
        ' otherwise this step is skipped.
        If Variaveis.ImpressoraECF.TEF.TransacaoNaoConfirmada Then

            Call Nao_Confirmar_TransacaoTEF()

        End If

        ' The count is read after the non-confirmation step, so it reflects the list that step
        ' left behind. Cancelar_TransacaoTEF is called only when at least one entry remains.
        If Variaveis.ImpressoraECF.TEF.Transacoes.Count > 0 Then

            Cancelar_TransacaoTEF()

        End If


    End Sub

End Class

''' <summary>
''' Prints the SiTef card receipts saved as numbered .tef files on an Epson fiscal printer, then
''' settles the pending card transactions through the shared TEF_Dedicado object. Finaliza locks the
''' keyboard, calls Imprimir_Comprovantes_SITEF, passes 1 or 0 to Confirma_Cancela_Transacao_TEF,
''' and loops while the operator chooses to retry a failed print. Each slot is printed either in its
''' own CCD receipt or, once X_Gerencial is set, into one management report, with a paper cut
''' requested between slots. The X_Gravado flags are shared by both methods so that each slot's
''' document is recorded only once per Finaliza call.
''' </summary>
Public Class TEF_Dedicado_Epson
    Private ImpressoraECF As Pririro.Fiscal.ECF.ImpressoraFiscal
    ''' <summary>
    ''' Selects management-report printing instead of CCD receipts. It is set for function 110 or on
    ''' an operator retry, and this class never clears it, so it carries over to later Finaliza
    ''' calls on the same instance.
    ''' </summary>
    Dim X_Gerencial As Boolean = False
    ''' <summary>
    ''' Holds one flag for each slot 0 to 9, marking the slots whose document has already been
    ''' recorded through Grava_Demais_Documentos.
    ''' </summary>
    Dim X_Gravado(9) As Boolean

    Private TEF As prj_PDV.TEF_Dedicado
    Sub New(ByVal _TEF As prj_PDV.TEF_Dedicado, ByVal _ImpressoraECF As Pririro.Fiscal.ECF.ImpressoraFiscal)
        TEF = _TEF
        ImpressoraECF = _ImpressoraECF
    End Sub

    Public Sub Finaliza()
        Dim Ok As Boolean = False
        ' Reset on each call, so retries within one call skip slots already recorded, while the
        ' next call starts with none recorded.
        X_Gravado = New Boolean(9) {}

        TEF.Bloquear_Teclado(True)
        ' Each pass is one attempt. Err.Raise(1) and printer exceptions both fall into the Catch,
        ' which chooses between retrying and stopping.
        Do
            Try

                If TEF.Get_Quantidade_TEF_Pendentes > 0 Then
                    ' Receipts are printed only when no confirmation is pending, and a failed
                    ' print raises an error to reach the retry prompt.
                    If Not TEF.X_Pendente_Confirmacao Then
                        If Imprimir_Comprovantes_SITEF() = False Then
                            Err.Raise(1)
                        End If
                    End If

                    ' Argument 1 is passed when no confirmation is pending. When one is pending, 1
                    ' is passed only if the TEF sum reaches the coupon total and payment was
                    ' started; a sum of 50,00 against 80,00 passes 0.
                    If TEF.X_Pendente_Confirmacao Then
                        If CDbl(TEF.Valor_Somado_TEF) >= CDbl(TEF.Valor_Total_Cupom) Then
                            If TEF.X_Iniciou_Pagamento Then
                                TEF.Confirma_Cancela_Transacao_TEF(1)
                            Else
                                TEF.Confirma_Cancela_Transacao_TEF(0)
                            End If
                        Else
                            TEF.Confirma_Cancela_Transacao_TEF(0)
                        End If
                    Else
                        TEF.Confirma_Cancela_Transacao_TEF(1)
                    End If
                    TEF.Bloquear_Teclado(False)

                    If TEF.X_Pendente_Confirmacao AndAlso CDbl(TEF.Valor_Somado_TEF) >= CDbl(TEF.Valor_Total_Cupom) Then
                        Dim Mensagem As String = "Transação TEF efetuada. Favor re-imprimir último cupom."
                        ' Val keeps only the leading numeric part of each NSU and drops leading
                        ' zeros, so 000123 is listed as 123.
                        For Each Pagamento As TEF_Dedicado.Pagamentos In TEF.Pagamentos_TEF
                            Mensagem = Mensagem & vbNewLine & "NSU: " & CStr(Val(Pagamento.Nr_NSU))
                        Next

                        If TEF.X_Iniciou_Pagamento Then
                            MsgBox(Mensagem, MsgBoxStyle.Information, My.Application.Info.Title)
                        End If
                    End If
                Else
                    ' With no pending TEF, only function 110 with non-blank text is handled: its
                    ' receipts are printed and then 1 is passed. Otherwise the loop ends with
                    ' nothing done.
                    If TEF.Funcao = "110" AndAlso Trim(TEF.Texto_Imprimir) <> "" Then
                        If Imprimir_Comprovantes_SITEF() = False Then
                            Err.Raise(1)
                        Else
                            TEF.Confirma_Cancela_Transacao_TEF(1)
                        End If
                    End If
                End If

                Ok = True
            Catch ex As Exception
                TEF.Bloquear_Teclado(False)

                ' Both answers close the management report and ignore any failure. Yes also
                ' switches to management mode, waits five seconds and runs another pass. No ends
                ' the loop and passes 0.
                If MessageBox.Show(String.Format("Impressora não responde. Tentar imprimir novamente?{0}Erro: {1}{2}Pilha de Chamadas: {3}", Environment.NewLine, ex.Message, Environment.NewLine, ex.StackTrace), My.Application.Info.Title, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    X_Gerencial = True
                    Ok = False
                    TEF.Bloquear_Teclado(True)

                    Threading.Thread.Sleep(5000)
                    Application.DoEvents()
                    Try
                        iRetorno = Epson_ECF.EPSON_NaoFiscal_Fechar_Relatorio_Gerencial(True)
                    Catch
                    End Try
                Else
                    Ok = True
                    Try

                        iRetorno = Epson_ECF.EPSON_NaoFiscal_Fechar_Relatorio_Gerencial(True)
                    Catch
                    End Try

                    TEF.Confirma_Cancela_Transacao_TEF(0)
                End If
            End Try
        Loop While Ok = False
        TEF.Bloquear_Teclado(False)
    End Sub

    ''' <summary>
    ''' Walks slots 0 to 9 and, for each Sitef\&lt;n&gt;.tef file under the application directory,
    ''' opens a document, prints the file, prints an optional second copy, closes the document and
    ''' records it. Returns True when every slot passes. When a printer check raises, it closes the
    ''' readers and returns False. The untyped result is compared with False by callers.
    ''' </summary>
    Private Function Imprimir_Comprovantes_SITEF()
        Dim Sr As System.IO.StreamReader
        Dim Sr2 As System.IO.StreamReader
        Try
            If TEF.Funcao = "110" Then X_Gerencial = True
            Dim Texto As String = ""

            Dim _Valor As Long = 0

            Do
                If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Sitef\" & _Valor.ToString & ".tef") Then
                    If X_Gerencial Then
                        ' The report is opened only at slot 0, and only if 0.tef exists. The
                        ' coupon state is read into a 56-character buffer, and when its first two
                        ' characters are 05 the open report is closed before a new one opens with
                        ' argument "1".
                        If _Valor = 0 Then
                            frm_Principal.lbl_Produto.Text = "Aguarde... Abrindo Gerencial TEF."
                            Application.DoEvents()

                            Dim Estado As String = Space(56)
                            iRetorno = Epson_ECF.EPSON_Obter_Estado_Cupom(Estado)
                            If Mid(Estado, 1, 2) = "05" Then
                                iRetorno = Epson_ECF.EPSON_NaoFiscal_Fechar_Relatorio_Gerencial(True)
                            End If

                            iRetorno = Epson_ECF.EPSON_NaoFiscal_Abrir_Relatorio_Gerencial("1")
                        End If
                    Else
                        frm_Principal.lbl_Produto.Text = "Aguarde... Abrindo Relatório TEF."
                        Application.DoEvents()

                        With TEF.Pagamentos_TEF(_Valor)
                            ' The amount loses its comma after two-decimal formatting; in a
                            ' comma-decimal culture 12.5 becomes 12,50 and then 1250. The value 2
                            ' and the slot's Nr_Parcelas are passed along with it.
                            iRetorno = Epson_ECF.EPSON_NaoFiscal_Abrir_CCD(.Ds_Forma_Pagamento, Replace(Format(CDbl(TEF.Pagamentos_TEF(_Valor).Vl_Pagamento), "#.00"), ",", ""), 2, TEF.Pagamentos_TEF(_Valor).Nr_Parcelas)
                        End With
                    End If

                    If Epson_ECF.Epson_Verifica_iRetorno_Impressora("iRetorno = EPSON_NaoFiscal_Abrir_Relatorio_Gerencial") = False Then
                        Err.Raise(1)
                    End If

                    Sr = New System.IO.StreamReader(My.Application.Info.DirectoryPath & "\Sitef\" & _Valor.ToString & ".tef")
                    ' Within one management report a paper cut is requested before each slot after
                    ' slot 0, so slot 0 is never preceded by a cut.
                    If X_Gerencial AndAlso _Valor > 0 Then
                        iRetorno = Epson_ECF.EPSON_Impressora_Cortar_Papel()
                    End If

                    ' ReadLine returns Nothing at end of file, and that Nothing is still passed to
                    ' the print call before the loop ends.
                    Do
                        frm_Principal.lbl_Produto.Text = "Aguarde... Imprimindo Comprovante TEF."
                        Application.DoEvents()

                        Texto = Sr.ReadLine
                        iRetorno = Epson_ECF.EPSON_NaoFiscal_Imprimir_Linha(Texto)
                        If Epson_ECF.Epson_Verifica_iRetorno_Impressora("iRetorno = EPSON_NaoFiscal_Imprimir_Linha") = False Then
                            Err.Raise(1)
                        End If
                    Loop While Not Texto Is Nothing

                    Sr.Close()
                    Sr = Nothing

                    'Adicionado em 29/10/2015 para ver se resolve o problema do TEF OPC =========================
                    If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Sitef\" & _Valor.ToString & "_Segundo.tef") Then
                        frm_Principal.lbl_Produto.Text = "Aguarde... RETIRE A 1ª VIA DO TEF."
                        Application.DoEvents()
                        Threading.Thread.Sleep(2000)

                        Sr2 = New System.IO.StreamReader(My.Application.Info.DirectoryPath & "\Sitef\" & _Valor.ToString & "_Segundo.tef")
                        frm_Principal.lbl_Produto.Text = "Aguarde... Imprimindo Comprovante TEF."
                        Application.DoEvents()


                        ' A paper cut and a blank line come before the second copy, which stops
                        ' after the line reading (SiTef), followed by two blank lines. Later lines
                        ' are skipped, as is the printer check for that final line.
                        iRetorno = Epson_ECF.EPSON_Impressora_Cortar_Papel()
                        iRetorno = Epson_ECF.EPSON_NaoFiscal_Imprimir_Linha("")
                        Do
                            Texto = Sr2.ReadLine
                            iRetorno = Epson_ECF.EPSON_NaoFiscal_Imprimir_Linha(Texto)
                            If Trim(Texto) = "(SiTef)" Then
                                iRetorno = Epson_ECF.EPSON_NaoFiscal_Imprimir_Linha("")
                                iRetorno = Epson_ECF.EPSON_NaoFiscal_Imprimir_Linha("")
                                Exit Do
                            End If

                            If Epson_ECF.Epson_Verifica_iRetorno_Impressora("iRetorno = EPSON_NaoFiscal_Imprimir_Linha") = False Then
                                Err.Raise(1)
                            End If
                        Loop While Not Texto Is Nothing

                        Sr2.Close()
                        Sr2 = Nothing

                    End If

                    ' In CCD mode each slot's receipt is closed and checked here. In management
                    ' mode the report stays open so the next slot prints into it.
                    If X_Gerencial = False Then
                        frm_Principal.lbl_Produto.Text = "Aguarde... Fechando Relatório TEF."
                        Application.DoEvents()
                        iRetorno = Epson_ECF.EPSON_NaoFiscal_Fechar_CCD(True)
                        If Epson_ECF.Epson_Verifica_iRetorno_Impressora("iRetorno = EPSON_NaoFiscal_Fechar_CCD") = False Then
                            Err.Raise(1)
                        End If
                    End If

                    If Not X_Gravado(_Valor) Then
                        ' One document is recorded per slot printed, once even across retries.
                        ' A cancellation records Vl_Cancelamento, and otherwise the slot's
                        ' payment method and amount are recorded.
                        If TEF.X_Cancelamento Then
                            frm_Principal.Grava_Demais_Documentos("NC", "CARTAO", TEF.Vl_Cancelamento, False, "", "", "CARTAO", "")
                        Else
                            frm_Principal.Grava_Demais_Documentos("CC", TEF.Pagamentos_TEF(_Valor).Ds_Forma_Pagamento, TEF.Pagamentos_TEF(_Valor).Vl_Pagamento, False, "", "", TEF.Pagamentos_TEF(_Valor).Ds_Forma_Pagamento, "")
                        End If
                        X_Gravado(_Valor) = True
                    End If
                End If

                ' The management report is closed and checked only after slot 9, so the text of
                ' every slot lands in one report.
                If X_Gerencial Then
                    If _Valor = 9 Then
                        frm_Principal.lbl_Produto.Text = "Aguarde... Fechando Relatório TEF - Gerencial."
                        Application.DoEvents()
                        iRetorno = Epson_ECF.EPSON_NaoFiscal_Fechar_Relatorio_Gerencial(True)
                        If Epson_ECF.Epson_Verifica_iRetorno_Impressora("iRetorno = EPSON_NaoFiscal_Fechar_Relatorio_Gerencial") = False Then
                            Err.Raise(1)
                        End If
                    End If
                End If

                _Valor = _Valor + 1
            Loop While _Valor <= 9

            Return True
        Catch ex As Exception
            ' Either reader may be Nothing or already closed at this point, so each close is
            ' wrapped and any failure is ignored.
            Try
                Sr.Close()
                Sr = Nothing
            Catch
            End Try

            Try
                Sr2.Close()
                Sr2 = Nothing
            Catch
            End Try

            Return False
        End Try
    End Function

End Class

' Prints the SiTef receipts saved as numbered files in the application's Sitef folder on a Daruma
' fiscal printer, then confirms or cancels the pending TEF transaction. Finaliza runs the whole
' process. It uses the shared TEF object's pending count, confirmation flag and TEF-versus-coupon
' totals to decide whether to print and whether to confirm, and it calls
' Imprimir_Comprovantes_SITEF to do the printing. Printing goes either into one gerencial report
' (X_Gerencial) or into a separate comprovante opened per file. X_Gravado stops a sale document
' from being recorded twice when Finaliza retries after a printer error.
Imports System.IO

Public Class TEF_Dedicado_Daruma
    Dim ImpressoraECF As Pririro.Fiscal.ECF.ImpressoraFiscal
    Private TEF As TEF_Dedicado
    ''' <summary>
    ''' When True, receipts print inside one gerencial report (iRGAbrir/iRGImprimirTexto/iRGFechar)
    ''' instead of per-file comprovantes. Function 110 or an accepted retry sets it, and nothing in
    ''' this class sets it back to False, so it stays set for later calls on the same instance.
    ''' </summary>
    Dim X_Gerencial As Boolean = False
    ''' <summary>
    ''' One flag per receipt file, 0 to 9, marking that the document for that file has been
    ''' recorded. Finaliza replaces the array when it starts, so the flags survive its retries but
    ''' not a new call.
    ''' </summary>
    Dim X_Gravado(9) As Boolean

    Public Sub New(ByVal _TEF As TEF_Dedicado, ByVal _ImpressoraECF As Pririro.Fiscal.ECF.ImpressoraFiscal)
        TEF = _TEF
        ImpressoraECF = _ImpressoraECF
    End Sub

    Public Sub Finaliza()
        Dim bSemErro As Boolean = False
        X_Gravado = New Boolean(9) {}
        TEF.Bloquear_Teclado(True)
        ' Repeats the whole attempt until it succeeds or the operator declines a retry. Any
        ' failure, including Err.Raise(1) after a failed print, lands in the Catch below.
        Do
            Try
                If TEF.Get_Quantidade_TEF_Pendentes > 0 Then 'Somente finaliza o TEF Dedicado se ele foi iniciado
                    ' Receipts print only while the transaction is not yet pending confirmation.
                    ' Once it is pending, printing is skipped and only the confirm/cancel decision
                    ' runs.
                    If TEF.X_Pendente_Confirmacao = False Then
                        If Imprimir_Comprovantes_SITEF() = False Then
                            Err.Raise(1)
                        End If
                    End If
                    '
                    If TEF.X_Pendente_Confirmacao = True Then
                        ' Example: with a coupon total of 100.00 and a TEF sum of 60.00 the
                        ' transaction is cancelled (0) even if payment started. With a sum of
                        ' 100.00 it is confirmed only when X_Iniciou_Pagamento is set.
                        If TEF.Valor_Somado_TEF >= TEF.Valor_Total_Cupom Then
                            If TEF.X_Iniciou_Pagamento Then
                                TEF.Confirma_Cancela_Transacao_TEF(1) 'Confirma a transação TEF pendente somente se a venda foi paga com TEF
                            Else
                                TEF.Confirma_Cancela_Transacao_TEF(0) 'Cancela se a transação ainda não foi paga com TEF
                            End If
                        Else
                            TEF.Confirma_Cancela_Transacao_TEF(0)
                        End If
                    Else
                        ' A transaction that was not pending is confirmed right after its receipts
                        ' printed without error.
                        TEF.Confirma_Cancela_Transacao_TEF(1)
                    End If
                    '
                    TEF.Bloquear_Teclado(False)
                    '
                    If TEF.X_Pendente_Confirmacao = True Then 'Somente mostra mensagem de transação com sucesso, se estiver pendente de confirmação
                        If TEF.Valor_Somado_TEF >= TEF.Valor_Total_Cupom Then
                            Dim S As String = "Transação TEF efetuada. Favor re-imprimir último cupom."
                            ' Val turns each NSU into a number, so leading zeros are dropped:
                            ' "000123" shows as 123.
                            For Each N In TEF.Pagamentos_TEF
                                S += vbNewLine & "NSU: " & Val(N.Nr_NSU)
                            Next
                            If TEF.X_Iniciou_Pagamento Then
                                MsgBox(S, MsgBoxStyle.Information, My.Application.Info.Title)
                            End If
                        End If
                    End If
                ElseIf TEF.Funcao = "110" Then 'Somente imprime se estiver imprimindo Gerencial
                    ' Blank or whitespace-only text prints and confirms nothing, yet still counts
                    ' as success below.
                    If Trim(TEF.Texto_Imprimir) <> "" Then
                        If Imprimir_Comprovantes_SITEF() = False Then
                            Err.Raise(1)
                        Else
                            TEF.Confirma_Cancela_Transacao_TEF(1)
                        End If
                    End If
                End If
                bSemErro = True
            Catch ex As Exception
                TEF.Bloquear_Teclado(False)
                If MessageBox.Show(String.Format("Impressora não responde. Tentar imprimir novamente?{0}Erro: {1}{2}Pilha de Chamadas: {3}",
                                                 Environment.NewLine(), ex.Message, Environment.NewLine(), ex.StackTrace),
                                   My.Application.Info.Title, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation,
                                   MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                    ' Retrying switches to gerencial-report mode, so the next pass prints every
                    ' receipt through the iRG calls. The 5 second pause gives the printer time
                    ' before the open comprovante is closed.
                    X_Gerencial = True
                    bSemErro = False
                    TEF.Bloquear_Teclado(True)
                    Threading.Thread.Sleep(5000)
                    Application.DoEvents()

                    Try
                        ' A failure here is ignored so that the retry still happens.
                        iRetorno = iCCDFechar_ECF_Daruma()
                    Catch
                    End Try
                Else
                    ' Declining ends the loop: the open comprovante is closed and the TEF
                    ' transaction is cancelled (0).
                    bSemErro = True
                    Try
                        iRetorno = iCCDFechar_ECF_Daruma()
                    Catch
                    End Try
                    TEF.Confirma_Cancela_Transacao_TEF(0)
                End If
            End Try
        Loop While bSemErro = False
        TEF.Bloquear_Teclado(False)
    End Sub

    ''' <summary>
    ''' Returns True when every existing receipt file printed and False after any failure, such as
    ''' Err.Raise(1) on a bad printer return or a file error. Finaliza treats False as a printer
    ''' error. With no declared return type, the result is an Object holding the Boolean.
    ''' </summary>
    Private Function Imprimir_Comprovantes_SITEF()
        Dim F, O, P, X, Y, Z, W As String
        Dim SR As StreamReader
        Dim SR1 As StreamReader
        Dim S As String = String.Empty
        ' Six-space buffer passed to iCCDAbrir_ECF_Daruma. It is filled only by the information
        ' query for slot 0, so if 0.tef is absent it stays six spaces for every comprovante.
        S = Space(6)
        Try
            If TEF.Funcao = "110" Then
                X_Gerencial = True
            End If

            Dim Conteudo_Linha_3 As String = String.Empty
            ' Scans slots 0 to 9 and skips any missing file. Outside gerencial mode, file i pairs
            ' with TEF.Pagamentos_TEF(i), so each file found needs a payment at the same index.
            For i As Long = 0 To 9
                If File.Exists(My.Application.Info.DirectoryPath + "\Sitef\" + i.ToString() + ".tef") Then

                    If X_Gerencial = True Then
                        ' The gerencial report opens only on slot 0, so opening it depends on
                        ' 0.tef existing. Later files print into that same report.
                        If i = 0 Then
                            frm_Principal.lbl_Produto.Text = "Aguarde... Abrindo Gerencial TEF."
                            frm_Principal.st_Status.Text = "Aguarde... Abrindo Gerencial TEF."
                            System.Windows.Forms.Application.DoEvents()

                            O = Space(2)
                            ' O is a two-character status buffer. When it reads 1 after Val, an
                            ' existing gerencial report is closed before the new one is opened.
                            iRetorno = rRGVerificarStatus_ECF_Daruma(O)
                            O = Val(O)
                            If O = "1" Then
                                iRetorno = iRGFechar_ECF_Daruma()
                            End If

                            F = ""
                            iRetorno = iRGAbrir_ECF_Daruma(F)
                        End If
                    Else
                        frm_Principal.lbl_Produto.Text = "Aguarde... Abrindo Relatório TEF."
                        frm_Principal.st_Status.Text = "Aguarde... Abrindo Relatório TEF."
                        System.Windows.Forms.Application.DoEvents()

                        P = Space(6)

                        If i = 0 Then
                            ' Query 26 fills the six-character buffer P. The result is kept in S
                            ' and passed to every comprovante opened later in this call.
                            F = 26
                            iRetorno = rRetornarInformacao_ECF_Daruma(F, P)
                            S = P
                        End If

                        With TEF.Pagamentos_TEF(i)
                            F = .Ds_Forma_Pagamento
                            O = "1"
                            X = .Vl_Pagamento
                            Y = ""
                            Z = ""
                            W = ""

                            ' Each file opens its own comprovante with its payment's form and
                            ' value. F and X are assigned back to the payment after the call.
                            iRetorno = iCCDAbrir_ECF_Daruma(F, O, S, X, Y, Z, W)

                            .Vl_Pagamento = X
                            .Ds_Forma_Pagamento = F
                        End With
                    End If

                    If DarumaFramework_Mostrar_Retorno_ECF(iRetorno) = False Then
                        Err.Raise(1)
                    End If

                    SR = New StreamReader(My.Application.Info.DirectoryPath + "\Sitef\" + i.ToString() + ".tef")

                    'Verificar se irá cortar o papel, porque não funciona a 1ª via
                    If X_Gerencial = True And i > 0 Then
                        W = 1
                        iRetorno = eAcionarGuilhotina_ECF_Daruma(W)
                    End If

                    ' The loop prints before it tests for end of file, so the Nothing read after
                    ' the last line also prints as a bare line break: a three-line file gives four
                    ' print calls. Only comprovante mode checks each print's return.
                    Do
                        frm_Principal.lbl_Produto.Text = "Aguarde... Imprimindo Comprovante TEF."
                        frm_Principal.st_Status.Text = "Aguarde... Imprimindo Comprovante TEF."
                        System.Windows.Forms.Application.DoEvents()

                        Conteudo_Linha_3 = SR.ReadLine()
                        If X_Gerencial = True Then
                            W = Conteudo_Linha_3 + vbCrLf
                            iRetorno = iRGImprimirTexto_ECF_Daruma(W)
                        Else
                            W = Conteudo_Linha_3 + vbCrLf
                            iRetorno = iCCDImprimirTexto_ECF_Daruma(W)

                            If DarumaFramework_Mostrar_Retorno_ECF(iRetorno) = False Then
                                Err.Raise(1)
                            End If
                        End If

                    Loop While (Not Conteudo_Linha_3 Is Nothing)
                    SR.Close()
                    SR = Nothing

                    ' An optional second copy follows the first, after a 2 second pause so the
                    ' operator can take the first copy.
                    If File.Exists(My.Application.Info.DirectoryPath + "\Sitef\" + i.ToString() + "_Segundo.tef") Then
                        frm_Principal.lbl_Produto.Text = "Aguarde... RETIRE A 1ª VIA DO TEF."
                        frm_Principal.st_Status.Text = "Aguarde... RETIRE A 1ª VIA DO TEF."
                        System.Windows.Forms.Application.DoEvents()

                        System.Threading.Thread.Sleep(2000)

                        SR1 = New StreamReader(My.Application.Info.DirectoryPath + "\Sitef\" + i.ToString() + "_Segundo.tef")

                        frm_Principal.lbl_Produto.Text = "Aguarde... Imprimindo Comprovante TEF."
                        frm_Principal.st_Status.Text = "Aguarde... Imprimindo Comprovante TEF."
                        System.Windows.Forms.Application.DoEvents()

                        ' Four line breaks feed the paper before the cut below.
                        If X_Gerencial = True Then
                            W = vbCrLf
                            iRetorno = iRGImprimirTexto_ECF_Daruma(W)
                            W = vbCrLf
                            iRetorno = iRGImprimirTexto_ECF_Daruma(W)
                            W = vbCrLf
                            iRetorno = iRGImprimirTexto_ECF_Daruma(W)
                            W = vbCrLf
                            iRetorno = iRGImprimirTexto_ECF_Daruma(W)
                        Else
                            W = vbCrLf
                            iRetorno = iCCDImprimirTexto_ECF_Daruma(W)
                            W = vbCrLf
                            iRetorno = iCCDImprimirTexto_ECF_Daruma(W)
                            W = vbCrLf
                            iRetorno = iCCDImprimirTexto_ECF_Daruma(W)
                            W = vbCrLf
                            iRetorno = iCCDImprimirTexto_ECF_Daruma(W)

                            If DarumaFramework_Mostrar_Retorno_ECF(iRetorno) = False Then
                                Err.Raise(1)
                            End If
                        End If

                        W = 1
                        iRetorno = eAcionarGuilhotina_ECF_Daruma(W)

                        If X_Gerencial = True Then
                            ' Conteudo_Linha_3 is Nothing here, because the first file's loop ends
                            ' only at end of file. This branch therefore prints only a line break,
                            ' like the other branch.
                            W = Conteudo_Linha_3 + vbCrLf
                            iRetorno = iRGImprimirTexto_ECF_Daruma(W)
                        Else
                            W = vbCrLf
                            iRetorno = iCCDImprimirTexto_ECF_Daruma(W)

                            If DarumaFramework_Mostrar_Retorno_ECF(iRetorno) = False Then
                                Err.Raise(1)
                            End If
                        End If

                        'Vou imprimir somente algumas linhas até a linha de Via Estabelecimento
                        Do
                            ' Lines print up to and including the first whose trimmed text is
                            ' exactly "(SiTef)", followed by two blank lines. If the file has no
                            ' such line, all of it prints, again ending with one bare line break.
                            Conteudo_Linha_3 = SR1.ReadLine()
                            If X_Gerencial = True Then
                                W = Conteudo_Linha_3 + vbCrLf
                                iRetorno = iRGImprimirTexto_ECF_Daruma(W)
                            Else
                                W = Conteudo_Linha_3 + vbCrLf
                                iRetorno = iCCDImprimirTexto_ECF_Daruma(W)

                                If DarumaFramework_Mostrar_Retorno_ECF(iRetorno) = False Then
                                    Err.Raise(1)
                                End If
                            End If

                            If Trim(Conteudo_Linha_3) = "(SiTef)" Then
                                If X_Gerencial = True Then
                                    W = vbCrLf
                                    iRetorno = iRGImprimirTexto_ECF_Daruma(W)
                                    W = vbCrLf
                                    iRetorno = iRGImprimirTexto_ECF_Daruma(W)
                                Else
                                    W = vbCrLf
                                    iRetorno = iCCDImprimirTexto_ECF_Daruma(W)
                                    W = vbCrLf
                                    iRetorno = iCCDImprimirTexto_ECF_Daruma(W)
                                End If
                                Exit Do 'Não continuo a imprimir depois desta linha
                            End If
                        Loop While (Not Conteudo_Linha_3 Is Nothing)

                        SR1.Close()
                        SR1 = Nothing
                    End If

                    ' Each comprovante is closed after its file and any second copy, so the next
                    ' file can open a new one. The gerencial report instead stays open across
                    ' files.
                    If X_Gerencial = False Then
                        frm_Principal.lbl_Produto.Text = "Aguarde... Fechando Relatório TEF."
                        frm_Principal.st_Status.Text = "Aguarde... Fechando Relatório TEF."
                        System.Windows.Forms.Application.DoEvents()

                        iRetorno = iCCDFechar_ECF_Daruma()

                    End If

                    ' One document is recorded per receipt file found, once per call to Finaliza.
                    ' On a cancellation each file records Vl_Cancelamento, not the payment value.
                    If X_Gravado(i) = True Then
                        'Documento deste comprovante já gravado nesta finalização
                    ElseIf TEF.X_Cancelamento = True Then
                        frm_Principal.Grava_Demais_Documentos("NC", "CARTAO", TEF.Vl_Cancelamento, False, "", "", "CARTAO", "")
                    Else
                        frm_Principal.Grava_Demais_Documentos("CC", TEF.Pagamentos_TEF(i).Ds_Forma_Pagamento, TEF.Pagamentos_TEF(i).Vl_Pagamento, False, "", "", TEF.Pagamentos_TEF(i).Ds_Forma_Pagamento, "")
                    End If
                    X_Gravado(i) = True

                End If

                ' The gerencial report is closed on slot 9 whether or not 9.tef exists, because
                ' this test sits outside the file check.
                If X_Gerencial = True Then
                    If i = 9 Then
                        frm_Principal.lbl_Produto.Text = "Aguarde... Fechando Relatório TEF - Gerencial."
                        frm_Principal.st_Status.Text = "Aguarde... Fechando Relatório TEF - Gerencial."
                        System.Windows.Forms.Application.DoEvents()

                        iRetorno = iRGFechar_ECF_Daruma()
                    End If
                End If

                ' Checked on every pass. When slot i had no file and no call was made, this
                ' re-checks whatever iRetorno already held from the last Daruma call.
                If DarumaFramework_Mostrar_Retorno_ECF(iRetorno) = False Then
                    Err.Raise(1)
                End If

            Next i

            S = String.Empty

            Return True

        Catch ex As Exception
            ' Each reader is closed in its own swallowed Try, because either may be Nothing when
            ' the failure hit: never opened, or already closed and cleared.
            Try
                SR.Close()
                SR = Nothing
            Catch
            End Try
            Try
                SR1.Close()
                SR1 = Nothing
            Catch
            End Try
            Return False
        End Try
    End Function

End Class

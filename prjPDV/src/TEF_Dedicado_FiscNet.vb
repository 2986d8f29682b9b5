' Finishes a dedicated TEF card transaction on a printer driven by DLLG2 commands. Finaliza
' decides whether the pending transaction is confirmed or undone. Imprimir_Comprovantes_SITEF
' prints the receipt files 0.tef to 9.tef found in the Sitef folder under the application
' directory. Each receipt goes either into its own credit/debit voucher linked to the coupon, or,
' for function 110 or after a retry, into one shared management report. Finaliza repeats the work
' until it succeeds or the operator gives up, and the fields X_Gerencial and Documentos_Gravados
' carry state between attempts so a retry switches to report mode and records no file twice.
Imports Pririro.Fiscal.ECF

Public Class TEF_Dedicado_FiscNet
    Private ImpressoraECF As ImpressoraFiscal
    ''' <summary>
    ''' Once True, every later print in this instance goes into the management report. It is set by
    ''' function 110 or by an accepted retry, and nothing here sets it back to False.
    ''' </summary>
    Private X_Gerencial As Boolean = False
    Private TEF As TEF_Dedicado
    ''' <summary>
    ''' File indexes (0 to 9) already passed to Grava_Demais_Documentos in the current Finaliza
    ''' call. It is cleared at the start of each call, so only retries inside one call skip them.
    ''' </summary>
    Private Documentos_Gravados As New System.Collections.Generic.List(Of Long)

    Public Sub New(_TEF As TEF_Dedicado, _ImpressoraECF As ImpressoraFiscal)
        TEF = _TEF
        ImpressoraECF = _ImpressoraECF
    End Sub
    'X_Pendente_Confirmacao - FINALIZA UMA OPERAÇÃO TEF QUE FICOU PENDENTE DEVIDO A UM ERRO NO SISTEMA
    Sub Finaliza()
        ' Stays False only while the operator keeps answering Yes to the retry prompt after a
        ' failure.
        Dim Controle As Boolean = False
        Documentos_Gravados.Clear()
        ' The keyboard stays locked while printing. It is unlocked after confirmation, before each
        ' error prompt, and again after the loop.
        TEF.Bloquear_Teclado(True)
        Do Until Controle = True
            Try
                ' With no pending transaction, only the administrative function 110 branch below
                ' can print.
                If TEF.Get_Quantidade_TEF_Pendentes > 0 Then
                    ' Receipts print only when the transaction is not already awaiting
                    ' confirmation. A print failure becomes an exception so that the Catch below
                    ' can offer a retry.
                    If TEF.X_Pendente_Confirmacao = False Then
                        If Imprimir_Comprovantes_SITEF() = False Then
                            Err.Raise(1)
                        End If
                    End If

                    ' Traced: if it is awaiting confirmation with a sum of 50 against a coupon
                    ' total of 50, it confirms (1) only if payment had started, otherwise it
                    ' undoes (0). A sum of 30 against 50 undoes. If receipts were just printed
                    ' (not awaiting confirmation), it confirms.
                    If TEF.X_Pendente_Confirmacao = True Then
                        If TEF.Valor_Somado_TEF >= TEF.Valor_Total_Cupom Then
                            If TEF.X_Iniciou_Pagamento = True Then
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

                    ' The reprint notice, listing each payment's NSU, appears only in the case
                    ' confirmed above: the coupon total is covered and payment had started.
                    If TEF.X_Pendente_Confirmacao = True Then
                        If TEF.Valor_Somado_TEF >= TEF.Valor_Total_Cupom Then
                            Dim Texto As String = "Transação TEF Efetuada. Favor Re-Imprimir Último Cupom."
                            For Each d As TEF_Dedicado.Pagamentos In TEF.Pagamentos_TEF
                                ' Val keeps only the leading number, so an NSU of "000123" is
                                ' shown as 123.
                                Texto = Texto & vbNewLine & "NSU: " & Val(d.Nr_NSU)
                            Next

                            If TEF.X_Iniciou_Pagamento = True Then
                                MsgBox(Texto, MsgBoxStyle.Information, My.Application.Info.Title)
                            End If
                        End If
                    End If
                Else 'ADMINISTRATIVO
                    ' Function 110 prints only when there is text to print, and it is confirmed
                    ' only after every receipt file printed.
                    If TEF.Funcao = 110 AndAlso Trim(TEF.Texto_Imprimir) <> "" Then
                        If Imprimir_Comprovantes_SITEF() = False Then
                            Err.Raise(1)
                        Else
                            TEF.Confirma_Cancela_Transacao_TEF(1)
                        End If
                    End If
                End If
                ' Reached only when no exception was raised above, which ends the loop.
                Controle = True
            Catch ex As Exception
                TEF.Bloquear_Teclado(False)
                ' Answering Yes keeps looping: the next attempt uses report mode, waits five
                ' seconds with the keyboard locked, and first ends any open document. Errors from
                ' that close are ignored.
                If MessageBox.Show(String.Format("Impressora não responde. Tentar imprimir novamente?{0}Erro: {1}{2}Pilha de Chamadas: {3}", Environment.NewLine, ex.Message, Environment.NewLine, ex.StackTrace), My.Application.Info.Title, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    X_Gerencial = True
                    Controle = False
                    TEF.Bloquear_Teclado(True)
                    System.Threading.Thread.Sleep(5000)
                    System.Windows.Forms.Application.DoEvents()
                    Try
                        FiscNet_Limpa_Parametros()
                        DLLG2_ExecutaComando(iRetorno_FiscNet, "EncerraDocumento")
                    Catch
                    End Try
                Else
                    ' Answering No ends the loop: the open document is ended and the TEF
                    ' transaction is undone (0).
                    Controle = True
                    Try
                        FiscNet_Limpa_Parametros()
                        DLLG2_ExecutaComando(iRetorno_FiscNet, "EncerraDocumento")
                    Catch
                    End Try
                    TEF.Confirma_Cancela_Transacao_TEF(0)
                End If
            End Try
        Loop
        TEF.Bloquear_Teclado(False)
    End Sub
    ''' <summary>
    ''' Returns True when every existing receipt file printed and False after any failure. It has no
    ''' declared type, so callers compare the result with False.
    ''' </summary>
    Private Function Imprimir_Comprovantes_SITEF()
        Dim ArqTexto1 As IO.StreamReader
        Dim ArqTexto2 As IO.StreamReader
        Try
            ' Function 110 forces report mode for this call and every later one.
            If TEF.Funcao = 110 Then
                X_Gerencial = True
            End If
            Dim Texto As String = ""
            ' Only indexes whose i.tef exists are printed. In voucher mode index i also selects
            ' Pagamentos_TEF item i, so file i pairs with the i-th payment.
            For i As Long = 0 To 9
                If IO.File.Exists(My.Application.Info.DirectoryPath & "\Sitef\" & i.ToString & ".tef") = True Then
                    If X_Gerencial = True Then
                        ' In report mode the report is opened only at index 0: any open document
                        ' is ended first, then REL. GERENCIAL is opened, and later files print
                        ' into it.
                        If i = 0 Then

                            frm_Principal.lbl_Produto.Text = "Aguarde... Abrindo Gerencial TEF."
                            Application.DoEvents()
                            FiscNet_Limpa_Parametros()
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "EncerraDocumento")
                            FiscNet_Limpa_Parametros()
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeGerencial", "REL. GERENCIAL", 7)
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreGerencial")
                        End If
                    Else
                        frm_Principal.lbl_Produto.Text = "Aguarde... Abrindo Relatório TEF."
                        Application.DoEvents()
                        FiscNet_Limpa_Parametros()
                        ' In voucher mode each file gets its own credit/debit voucher, linked by
                        ' COO to the fiscal coupon and carrying payment i's value and method name.
                        DLLG2_AdicionaParam(iRetorno_FiscNet, "Valor", TEF.Pagamentos_TEF.Item(i).Vl_Pagamento, 6)
                        DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeMeioPagamento", TEF.Pagamentos_TEF.Item(i).Ds_Forma_Pagamento, 7)
                        DLLG2_AdicionaParam(iRetorno_FiscNet, "COO", TEF.Cupom_Fiscal, 9)
                        DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreCreditoDebito")
                    End If
                    ArqTexto1 = New IO.StreamReader(My.Application.Info.DirectoryPath & "\Sitef\" & i.ToString & ".tef")
                    ' Each line is sent as a separate ImprimeTexto command and checked. Because
                    ' the test comes after sending, one more command with a Nothing line goes out
                    ' at end of file.
                    Do
                        frm_Principal.lbl_Produto.Text = "Aguarde... Imprimindo Comprovante TEF."
                        Application.DoEvents()
                        Texto = ArqTexto1.ReadLine
                        FiscNet_Limpa_Parametros()
                        DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Texto, 7)
                        DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                        If FiscNet_Verifica_iRetorno_Impressora("Imprimir TEF - DLLG2_ExecutaComando: ImprimeTexto", False) = False Then
                            Err.Raise(1)
                        End If
                        Application.DoEvents()
                    Loop Until Texto Is Nothing
                    ArqTexto1.Close()
                    ArqTexto1 = Nothing

                    ' A second copy, if present, prints after a two-second pause for tearing off
                    ' the first. It starts with a blank line and stops after the (SiTef) line plus
                    ' one empty line, or at end of file.
                    If IO.File.Exists(My.Application.Info.DirectoryPath & "\Sitef\" & i.ToString & "_Segundo.tef") = True Then
                        frm_Principal.lbl_Produto.Text = "Aguarde... RETIRE A 1ª VIA DO TEF."
                        Application.DoEvents()
                        System.Threading.Thread.Sleep(2000)

                        ArqTexto2 = New System.IO.StreamReader(My.Application.Info.DirectoryPath & "\Sitef\" & i.ToString & "_Segundo.tef")
                        frm_Principal.lbl_Produto.Text = "Aguarde... Imprimindo Comprovante TEF."
                        Application.DoEvents()
                        FiscNet_Limpa_Parametros()
                        DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", vbNewLine, 7)
                        DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                        If FiscNet_Verifica_iRetorno_Impressora("Imprimir TEF - DLLG2_ExecutaComando: ImprimeTexto", False) = False Then
                            Err.Raise(1)
                        End If
                        Application.DoEvents()
                        Do
                            Texto = ArqTexto2.ReadLine
                            FiscNet_Limpa_Parametros()
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Texto & vbNewLine, 7)
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                            If FiscNet_Verifica_iRetorno_Impressora("Imprimir TEF - DLLG2_ExecutaComando: ImprimeTexto", False) = False Then
                                Err.Raise(1)
                            End If
                            Application.DoEvents()

                            If Trim(Texto) = "(SiTef)" Then
                                FiscNet_Limpa_Parametros()
                                DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", "", 7)
                                DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                If FiscNet_Verifica_iRetorno_Impressora("Imprimir TEF - DLLG2_ExecutaComando: ImprimeTexto", False) = False Then
                                    Err.Raise(1)
                                End If
                                Application.DoEvents()
                                Exit Do
                            End If
                        Loop Until Texto Is Nothing
                        ArqTexto2.Close()
                        ArqTexto2 = Nothing
                    End If

                    ' In voucher mode each voucher is ended right after its file. In report mode
                    ' the report stays open until index 9.
                    If X_Gerencial = False Then
                        frm_Principal.lbl_Produto.Text = "Aguarde... Fechando Relatório TEF."
                        Application.DoEvents()
                        FiscNet_Limpa_Parametros()
                        DLLG2_ExecutaComando(iRetorno_FiscNet, "EncerraDocumento")
                    End If
                    ' A file is recorded only after it printed, once even across retries.
                    ' Cancellations go in as "NC" with the cancellation value, sales as "CC" with
                    ' payment i.
                    If Not Documentos_Gravados.Contains(i) Then
                        If TEF.X_Cancelamento = True Then
                            frm_Principal.Grava_Demais_Documentos("NC", "CARTAO", TEF.Vl_Cancelamento, False, , , "CARTAO")
                        Else
                            frm_Principal.Grava_Demais_Documentos("CC", TEF.Pagamentos_TEF.Item(i).Ds_Forma_Pagamento, TEF.Pagamentos_TEF.Item(i).Vl_Pagamento, False, , , TEF.Pagamentos_TEF.Item(i).Ds_Forma_Pagamento)
                        End If
                        Documentos_Gravados.Add(i)
                    End If
                End If
                ' This runs at i = 9 whether or not 9.tef exists, so the report opened at index 0
                ' is ended when the loop completes.
                If X_Gerencial = True Then
                    If i = 9 Then
                        frm_Principal.lbl_Produto.Text = "Aguarde... Fechando Relatório TEF - Gerencial."
                        Application.DoEvents()
                        FiscNet_Limpa_Parametros()
                        DLLG2_ExecutaComando(iRetorno_FiscNet, "EncerraDocumento")
                    End If
                End If
            Next

            Imprimir_Comprovantes_SITEF = True
        Catch ex As Exception
            ' Either reader may never have been opened or may already be set to Nothing. The empty
            ' Catch blocks absorb that so the function still returns False.
            Try
                ArqTexto1.Close()
                ArqTexto1 = Nothing
            Catch
            End Try
            Try
                ArqTexto2.Close()
                ArqTexto2 = Nothing
            Catch
            End Try
            Imprimir_Comprovantes_SITEF = False
        End Try
    End Function
End Class

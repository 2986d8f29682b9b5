' Finishes a dedicated TEF transaction on a printer driven through ECF_ calls, checking iRetorno
' after them. Finaliza confirms or undoes the pending transaction and repeats printing when the
' operator asks. Imprimir_Comprovantes_SITEF prints 0.tef to 9.tef from the Sitef folder. Each
' file goes into a linked non-fiscal voucher built from payment i and the coupon number, or in
' report mode into one management report opened at index 0 and closed at index 9. X_Gerencial and
' Documentos_Gravados persist across retries, so a retry prints in report mode and each index is
' recorded once per Finaliza call.
Imports Pririro.Fiscal.ECF

Public Class TEF_Dedicado_Sweda
    Private ImpressoraECF As ImpressoraFiscal
    ''' <summary>
    ''' Report-mode flag. It is set by function 110 or by an accepted retry and is never reset to
    ''' False here.
    ''' </summary>
    Private X_Gerencial As Boolean = False
    Private TEF As TEF_Dedicado
    ''' <summary>
    ''' File indexes already recorded during the current Finaliza call. It is cleared at the start
    ''' of each call.
    ''' </summary>
    Private Documentos_Gravados As New System.Collections.Generic.List(Of Long)

    Public Sub New(_TEF As TEF_Dedicado, _ImpressoraECF As ImpressoraFiscal)
        TEF = _TEF
        ImpressoraECF = _ImpressoraECF
    End Sub
    'X_Pendente_Confirmacao - FINALIZA UMA OPERAÇÃO TEF QUE FICOU PENDENTE DEVIDO A UM ERRO NO SISTEMA
    Sub Finaliza()
        ' Loop flag: stays False only while the operator asks for another attempt.
        Dim Controle As Boolean = False
        Documentos_Gravados.Clear()
        TEF.Bloquear_Teclado(True)
        Do Until Controle = True
            Try
                ' A pending transaction prints its receipts only if it is not awaiting
                ' confirmation. Otherwise only function 110 can print.
                If TEF.Get_Quantidade_TEF_Pendentes > 0 Then
                    If TEF.X_Pendente_Confirmacao = False Then
                        If Imprimir_Comprovantes_SITEF() = False Then
                            Err.Raise(1)
                        End If
                    End If

                    ' Example: a sum of 80 against a total of 100 is undone (0). A sum of 100
                    ' against 100 is confirmed (1) only if payment had started. A transaction that
                    ' just printed is confirmed.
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

                    If TEF.X_Pendente_Confirmacao = True Then
                        ' The operator is asked to reprint the last coupon, with each payment's
                        ' NSU, only in the confirmed case above.
                        If TEF.Valor_Somado_TEF >= TEF.Valor_Total_Cupom Then
                            Dim Texto As String = "Transação TEF efetuada. Favor re-imprimir último cupom."
                            For Each d As TEF_Dedicado.Pagamentos In TEF.Pagamentos_TEF
                                ' Val drops leading zeros and anything after the first non-numeric
                                ' character.
                                Texto = Texto & vbNewLine & "NSU: " & Val(d.Nr_NSU)
                            Next

                            If TEF.X_Iniciou_Pagamento = True Then
                                MsgBox(Texto, MsgBoxStyle.Information, My.Application.Info.Title)
                            End If
                        End If
                    End If
                Else 'ADMINISTRATIVO
                    ' Administrative function 110 prints only non-blank text, and it is confirmed
                    ' only when every receipt printed.
                    If TEF.Funcao = 110 AndAlso Trim(TEF.Texto_Imprimir) <> "" Then
                        If Imprimir_Comprovantes_SITEF() = False Then
                            Err.Raise(1)
                        Else
                            TEF.Confirma_Cancela_Transacao_TEF(1)
                        End If
                    End If
                End If
                Controle = True
            Catch ex As Exception
                TEF.Bloquear_Teclado(False)
                ' Answering Yes switches to report mode, waits five seconds with the keyboard
                ' locked, and closes any management report. That call's result is ignored.
                If MessageBox.Show(String.Format("Impressora não responde. Tentar imprimir novamente?{0}Erro: {1}{2}Pilha de Chamadas: {3}", Environment.NewLine, ex.Message, Environment.NewLine, ex.StackTrace), My.Application.Info.Title, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    X_Gerencial = True
                    Controle = False
                    TEF.Bloquear_Teclado(True)
                    System.Threading.Thread.Sleep(5000)
                    System.Windows.Forms.Application.DoEvents()
                    Try
                        iRetorno = ECF_FechaRelatorioGerencial()
                    Catch
                    End Try
                Else
                    ' Answering No ends the loop, closes the report, and undoes the transaction
                    ' (0).
                    Controle = True
                    Try
                        iRetorno = ECF_FechaRelatorioGerencial()
                    Catch
                    End Try
                    TEF.Confirma_Cancela_Transacao_TEF(0)
                End If
            End Try
        Loop
        TEF.Bloquear_Teclado(False)
    End Sub
    ''' <summary>
    ''' Returns True if all existing receipt files printed, and False on any failure raised inside.
    ''' </summary>
    Private Function Imprimir_Comprovantes_SITEF()
        Dim ArqTexto1 As IO.StreamReader
        Dim ArqTexto2 As IO.StreamReader
        Try
            If TEF.Funcao = 110 Then
                X_Gerencial = True
            End If
            Dim Texto As String = ""
            For i As Long = 0 To 9
                If IO.File.Exists(My.Application.Info.DirectoryPath & "\Sitef\" & i.ToString & ".tef") = True Then
                    If X_Gerencial = True Then
                        If i = 0 Then

                            frm_Principal.lbl_Produto.Text = "Aguarde... Abrindo Gerencial TEF."
                            Application.DoEvents()
                            ' Status is a two-character buffer filled by
                            ' ECF_StatusRelatorioGerencial. When it indicates an open report, that
                            ' report is closed before a new one is opened.
                            Dim Status As String = Space(2)
                            iRetorno = ECF_StatusRelatorioGerencial(Status)
                            If Status = True Then
                                iRetorno = ECF_FechaRelatorioGerencial()
                            End If

                            iRetorno = ECF_AbreRelatorioGerencial()
                        End If
                    Else
                        frm_Principal.lbl_Produto.Text = "Aguarde... Abrindo Relatório TEF."
                        Application.DoEvents()
                        ' In voucher mode each file opens a non-fiscal voucher with payment i's
                        ' method and value, linked to the coupon number.
                        iRetorno = ECF_AbreComprovanteNaoFiscalVinculadoMFD(TEF.Pagamentos_TEF.Item(i).Ds_Forma_Pagamento, TEF.Pagamentos_TEF.Item(i).Vl_Pagamento, TEF.Cupom_Fiscal, "", "", "")
                    End If
                    ' This check runs in both modes. In report mode at indexes above 0 it checks
                    ' whatever iRetorno the last call left.
                    If Sweda_Verifica_iRetorno_Impressora("ECF_AbreComprovanteNaoFiscalVinculadoMFD") = False Then
                        Err.Raise(1)
                    End If

                    ArqTexto1 = New IO.StreamReader(My.Application.Info.DirectoryPath & "\Sitef\" & i.ToString & ".tef")
                    ' Each line is sent with a trailing newline and checked. One more call goes
                    ' out with only a newline when ReadLine returns Nothing.
                    Do
                        frm_Principal.lbl_Produto.Text = "Aguarde... Imprimindo Comprovante TEF."
                        Application.DoEvents()
                        Texto = ArqTexto1.ReadLine
                        iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(Texto & vbNewLine)
                        If Sweda_Verifica_iRetorno_Impressora("ECF_UsaComprovanteNaoFiscalVinculado") = False Then
                            Err.Raise(1)
                        End If
                    Loop Until Texto Is Nothing
                    ArqTexto1.Close()
                    ArqTexto1 = Nothing

                    If IO.File.Exists(My.Application.Info.DirectoryPath & "\Sitef\" & i.ToString & "_Segundo.tef") = True Then
                        frm_Principal.lbl_Produto.Text = "Aguarde... RETIRE A 1ª VIA DO TEF."
                        Application.DoEvents()
                        System.Threading.Thread.Sleep(2000)

                        ArqTexto2 = New System.IO.StreamReader(My.Application.Info.DirectoryPath & "\Sitef\" & i.ToString & "_Segundo.tef")
                        frm_Principal.lbl_Produto.Text = "Aguarde... Imprimindo Comprovante TEF."
                        Application.DoEvents()
                        ' The second copy starts with a blank line. At the (SiTef) line it adds
                        ' two blank lines and stops. Those last calls run before the check, so
                        ' they are not checked.
                        iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(vbNewLine)
                        Do
                            Texto = ArqTexto2.ReadLine
                            iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(Texto & vbNewLine)
                            If Trim(Texto) = "(SiTef)" Then
                                iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(vbNewLine)
                                iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(vbNewLine)
                                Exit Do
                            End If

                            If Sweda_Verifica_iRetorno_Impressora("ECF_UsaComprovanteNaoFiscalVinculado") = False Then
                                Err.Raise(1)
                            End If
                        Loop Until Texto Is Nothing
                        ArqTexto2.Close()
                        ArqTexto2 = Nothing
                    End If

                    ' In voucher mode each file's document is closed right after printing, through
                    ' ECF_FechaRelatorioGerencial.
                    If X_Gerencial = False Then
                        frm_Principal.lbl_Produto.Text = "Aguarde... Fechando Relatório TEF."
                        Application.DoEvents()
                        iRetorno = ECF_FechaRelatorioGerencial()
                    End If

                    ' Both branches record "CC". A cancellation records Vl_Cancelamento under
                    ' "CARTAO" and still reads payment i's method name for the last argument.
                    If Not Documentos_Gravados.Contains(i) Then
                        If TEF.X_Cancelamento = True Then
                            frm_Principal.Grava_Demais_Documentos("CC", "CARTAO", TEF.Vl_Cancelamento, False, , , TEF.Pagamentos_TEF.Item(i).Ds_Forma_Pagamento)
                        Else
                            frm_Principal.Grava_Demais_Documentos("CC", TEF.Pagamentos_TEF.Item(i).Ds_Forma_Pagamento, TEF.Pagamentos_TEF.Item(i).Vl_Pagamento, False, , , TEF.Pagamentos_TEF.Item(i).Ds_Forma_Pagamento)
                        End If
                        Documentos_Gravados.Add(i)
                    End If
                End If

                ' Runs at i = 9 even without 9.tef, ending the report opened at index 0.
                If X_Gerencial = True Then
                    If i = 9 Then
                        frm_Principal.lbl_Produto.Text = "Aguarde... Fechando Relatório TEF - Gerencial."
                        Application.DoEvents()
                        iRetorno = ECF_FechaRelatorioGerencial()
                    End If
                End If
                ' Runs on every index, including indexes with no file, and checks the iRetorno
                ' left by the latest ECF call.
                If Sweda_Verifica_iRetorno_Impressora("ECF_FechaRelatorioGerencial") = False Then
                    Err.Raise(1)
                End If
            Next

            Imprimir_Comprovantes_SITEF = True
        Catch ex As Exception
            ' A reader may be unopened or already Nothing. The empty Catch blocks keep the False
            ' result.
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

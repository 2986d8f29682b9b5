''' <summary>
''' Prints SiTef card slips on a Pririro printer through ImpressoraECF (a management report) and
''' settles the pending transactions held by the TEF_Dedicado passed in, like the Elgin, Epson,
''' Daruma, FiscNet and Sweda classes beside it.
''' </summary>
Public Class TEF_Dedicado_Pririro
    Private ImpressoraECF As Pririro.Fiscal.ECF.ImpressoraFiscal
    Private TEF As prj_PDV.TEF_Dedicado
    ''' <summary>
    ''' One flag per slip file index, Sitef\0.tef to Sitef\9.tef; a set flag means that slip's
    ''' document has already been recorded, so a reprint on retry does not record it again.
    ''' </summary>
    Private X_Gravado(9) As Boolean

    Sub New(ByVal _TEF As prj_PDV.TEF_Dedicado, ByVal _ImpressoraECF As Pririro.Fiscal.ECF.ImpressoraFiscal)
        TEF = _TEF
        ImpressoraECF = _ImpressoraECF
    End Sub

    ''' <summary>
    ''' Repeats until the slips are printed or the operator gives up, which undoes the transactions.
    ''' </summary>
    Public Sub Finaliza()
        Dim Ok As Boolean = False
        ' Cleared once per Finaliza call, not once per attempt, so the flags carry across retries
        ' within the same call but not into the next call.
        X_Gravado = New Boolean(9) {}

        ' The keyboard stays locked during each attempt; the Catch block unlocks it for the prompt
        ' and locks it again if the operator retries.
        TEF.Bloquear_Teclado(True)
        Do
            Try

                If TEF.Get_Quantidade_TEF_Pendentes > 0 Then
                    ' Slips are printed only when the transaction is not already waiting for
                    ' confirmation; Err.Raise(1) turns a False result into an exception so the
                    ' Catch block can offer a retry.
                    If Not TEF.X_Pendente_Confirmacao Then
                        If Imprimir_Comprovantes_SITEF() = False Then
                            Err.Raise(1)
                        End If
                    End If

                    If TEF.X_Pendente_Confirmacao Then
                        ' Both values go through CDbl before the comparison; for example, a sum of
                        ' 50.00 against a coupon total of 80.00 cancels with 0, while 80.00
                        ' against 80.00 confirms with 1 only if payment had started.
                        If CDbl(TEF.Valor_Somado_TEF) >= CDbl(TEF.Valor_Total_Cupom) AndAlso TEF.X_Iniciou_Pagamento Then
                            TEF.Confirma_Cancela_Transacao_TEF(1)
                        Else
                            TEF.Confirma_Cancela_Transacao_TEF(0)
                        End If
                    Else
                        ' Reached only after Imprimir_Comprovantes_SITEF returned True, so the
                        ' printed slips are confirmed.
                        TEF.Confirma_Cancela_Transacao_TEF(1)
                    End If
                    TEF.Bloquear_Teclado(False)

                    ' This uses the same three conditions as the confirm branch above. Val drops
                    ' leading zeros from each NSU, so "000123" is shown as 123.
                    If TEF.X_Pendente_Confirmacao AndAlso TEF.X_Iniciou_Pagamento AndAlso CDbl(TEF.Valor_Somado_TEF) >= CDbl(TEF.Valor_Total_Cupom) Then
                        Dim Mensagem As String = "Transação TEF efetuada. Favor re-imprimir último cupom."
                        For Each Pagamento As TEF_Dedicado.Pagamentos In TEF.Pagamentos_TEF
                            Mensagem = Mensagem & vbNewLine & "NSU: " & CStr(Val(Pagamento.Nr_NSU))
                        Next
                        MsgBox(Mensagem, MsgBoxStyle.Information, My.Application.Info.Title)
                    End If
                ElseIf TEF.Funcao = pdv_Transacao_Atual.Supervisor AndAlso Trim(TEF.Texto_Imprimir) <> "" Then
                    If Imprimir_Comprovantes_SITEF() = False Then
                        Err.Raise(1)
                    Else
                        TEF.Confirma_Cancela_Transacao_TEF(1)
                    End If
                End If

                ' Reached only when no exception was raised, and it ends the loop.
                Ok = True
            Catch ex As Exception
                TEF.Bloquear_Teclado(False)

                ' Yes waits 5 seconds with the keyboard locked and repeats the whole attempt; No
                ' ends the loop and cancels with 0.
                If MessageBox.Show(String.Format("Impressora não responde. Tentar imprimir novamente?{0}Erro: {1}", Environment.NewLine, ex.Message), My.Application.Info.Title, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    Ok = False
                    TEF.Bloquear_Teclado(True)
                    Threading.Thread.Sleep(5000)
                    Application.DoEvents()
                Else
                    Ok = True
                    TEF.Confirma_Cancela_Transacao_TEF(0)
                End If
            End Try
        Loop While Ok = False
        TEF.Bloquear_Teclado(False)
    End Sub

    ''' <summary>
    ''' Prints Sitef\0.tef through Sitef\9.tef (and each N_Segundo.tef store copy) in one management
    ''' report, recording each printed slip as a document. Returns False on any printer failure.
    ''' </summary>
    Private Function Imprimir_Comprovantes_SITEF() As Boolean
        Try
            Dim Pasta As String = My.Application.Info.DirectoryPath & "\Sitef\"

            ' A report still open, for example from a failed earlier attempt, is closed so that
            ' AbrirGerencial can open a new one.
            If ImpressoraECF.OperacaoNaoFiscal.Status.GerencialAberto Then
                ImpressoraECF.OperacaoNaoFiscal.Relatorio.Fechar()
            End If

            frm_Principal.lbl_Produto.Text = "Aguarde... Abrindo Gerencial TEF."
            Application.DoEvents()
            ImpressoraECF.OperacaoNaoFiscal.AbrirGerencial()

            ' Missing indexes are skipped; every existing slip goes into the single report opened
            ' above, which is closed once after the loop.
            For I As Integer = 0 To 9
                If System.IO.File.Exists(Pasta & I & ".tef") Then

                    frm_Principal.lbl_Produto.Text = "Aguarde... Imprimindo Comprovante TEF."
                    Application.DoEvents()
                    ImpressoraECF.OperacaoNaoFiscal.Relatorio.Imprimir(System.IO.File.ReadAllText(Pasta & I & ".tef"))

                    If System.IO.File.Exists(Pasta & I & "_Segundo.tef") Then
                        frm_Principal.lbl_Produto.Text = "Aguarde... RETIRE A 1ª VIA DO TEF."
                        Application.DoEvents()
                        Threading.Thread.Sleep(2000)
                        ' The leading newline separates the store copy from the first copy in the
                        ' same report.
                        ImpressoraECF.OperacaoNaoFiscal.Relatorio.Imprimir(vbNewLine & System.IO.File.ReadAllText(Pasta & I & "_Segundo.tef"))
                    End If

                    ' Once a slip, even when a retry prints it again.
                    If X_Gravado(I) Then
                    ElseIf TEF.X_Cancelamento Then
                        ' During a cancellation, each slip not yet recorded is recorded as "NC"
                        ' with the cancellation value, whatever its index.
                        frm_Principal.Grava_Demais_Documentos("NC", "CARTAO", TEF.Vl_Cancelamento, False, "", "", "CARTAO", "")
                    ElseIf I < TEF.Pagamentos_TEF.Count Then
                        frm_Principal.Grava_Demais_Documentos("CC", TEF.Pagamentos_TEF(I).Ds_Forma_Pagamento, TEF.Pagamentos_TEF(I).Vl_Pagamento, False, "", "", TEF.Pagamentos_TEF(I).Ds_Forma_Pagamento, "")
                    End If
                    X_Gravado(I) = True

                End If
            Next

            frm_Principal.lbl_Produto.Text = "Aguarde... Fechando Relatório TEF - Gerencial."
            Application.DoEvents()
            ImpressoraECF.OperacaoNaoFiscal.Relatorio.Fechar()

            Return True
        Catch ex As Exception
            ' Any exception returns False, including one from reading a file; a report left open
            ' is closed by the status check at the start of the next call.
            Return False
        End Try
    End Function

End Class

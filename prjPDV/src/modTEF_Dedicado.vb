' Prints the card-payment slips left as numbered .tef files in the Sitef folder under the
' application directory, records a document for each slip, and then confirms or cancels the
' pending transactions. Two nearly identical classes do this: one for the SAT_CFe path and one for
' the NFCe path, which also writes progress rows to TBL_LOG. In each class, Finaliza drives a
' retry loop. It calls the Imprimir_* step, which prints the slips and shows the confirmation
' dialog, and Imprimir_Comprovantes_SITEF walks files 0 to 9. Proximo_Comprovante and X_Gerencial
' are fields so that a retry inside the same Finaliza resumes where the failed attempt stopped.
Imports System.Text
Imports System.IO
Imports ADODB


Public Class TEF_Dedicado_SAT_CFe

    ''' <summary>
    ''' Objeto que acessa a classe BemaFiscal da Impressora Fiscal
    ''' </summary>
    Dim ImpressoraECF As Pririro.Fiscal.ECF.ImpressoraFiscal
    ''' <summary>
    ''' Set to True when Funcao is 110 or when the user answers Yes to the retry prompt, and never
    ''' reset on this instance. While True, the opening status text shows only for file 0 and a
    ''' blank line goes before each slip after the first.
    ''' </summary>
    Dim X_Gerencial As Boolean = False
    Dim TEF As TEF_Dedicado
    Dim tefAut As Boolean
    ''' <summary>
    ''' Number of the next slip file to handle. It is reset to 0 only at the start of Finaliza and
    ''' advanced only after a file's document is recorded, so a retry skips files already printed
    ''' and recorded.
    ''' </summary>
    Dim Proximo_Comprovante As Long = 0

    ''' <summary>
    ''' tefAutomatico selects the unattended path in Finaliza: no confirmation dialog, and 1 is
    ''' passed as soon as printing succeeds.
    ''' </summary>
    Sub New(_TEF As TEF_Dedicado, _ImpressoraECF As Pririro.Fiscal.ECF.ImpressoraFiscal, tefAutomatico As Boolean)
        TEF = _TEF
        ImpressoraECF = _ImpressoraECF
        tefAut = tefAutomatico
    End Sub

    Private Sub Imprimir_SAT_CFe()
        Try
            ' Slips print only while no confirmation is pending. A print failure skips the
            ' confirmation dialog and is passed on to Finaliza, which offers a retry.
            If Not TEF.X_Pendente_Confirmacao AndAlso Imprimir_Comprovantes_SITEF() = False Then Err.Raise(1)

            ' In automatic mode no dialog runs, so Finaliza does not read Ds_Retorno_SITEF on that
            ' path.
            If Not tefAut Then
                frm_TEF_Dedicado_Confirmar_Impressao_SAT_CFe.ShowDialog()
            End If

        Catch ex As Exception
            ' Rethrows unchanged so that Finaliza's handler shows the retry prompt.
            Throw
        End Try
    End Sub

    Sub Finaliza()
        Dim Imprimiu As Boolean
        ' Reset so that each call, including the recursive one for reply 2, starts again from file
        ' 0.
        Proximo_Comprovante = 0

        ' The keyboard stays locked for the whole operation. Each way out unlocks it: the
        ' automatic exit, the recursive call for reply 2, the retry prompt and the final unlock
        ' below.
        Call TEF.Bloquear_Teclado(True)

        Imprimiu = False
        Do
            Try
                ' With no pending transactions, the only work left is the Funcao 110 report in the
                ' Else branch.
                If TEF.Get_Quantidade_TEF_Pendentes > 0 Then

                    If tefAut Then
                        Imprimir_SAT_CFe()
                        ' Passes 1 without checking the sums or any dialog reply. A print error
                        ' skips this call and goes to the retry prompt.
                        TEF.Confirma_Cancela_Transacao_TEF(1)
                        TEF.Bloquear_Teclado(False)
                        Imprimiu = True
                        Exit Sub
                    End If

                    Imprimir_SAT_CFe()

                    ' Read after the dialog has closed. Reply 0 marks the transaction as awaiting
                    ' confirmation and clears the payment-started flag. Reply 2 clears the pending
                    ' flag and restarts Finaliza, which reprints from file 0 because the guard in
                    ' Imprimir_SAT_CFe now lets printing through. Any other reply leaves both
                    ' flags as they were.
                    Select Case Ds_Retorno_SITEF
                        Case "0" 'OK
                            TEF.X_Pendente_Confirmacao = True
                            TEF.X_Iniciou_Pagamento = False
                        Case "2"
                            TEF.X_Pendente_Confirmacao = False
                            Call Finaliza()
                            Exit Sub
                    End Select

                    ' Argument choice: pending with Valor_Somado_TEF at least Valor_Total_Cupom
                    ' passes 1 only if a payment had started, otherwise 0. Pending with a smaller
                    ' sum passes 0, and not pending passes 1. Example: pending, sum 50.00 and
                    ' total 80.00 gives 0. Right after reply 0 the payment-started flag is False,
                    ' so that path gives 0.
                    If TEF.X_Pendente_Confirmacao Then
                        If TEF.Valor_Somado_TEF >= TEF.Valor_Total_Cupom Then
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

                    Call TEF.Bloquear_Teclado(False)

                    'Data: 19/02/2008
                    'Motivo: Cliente solicita que seja avisado ao usuário que a transação foi efetuada
                    If TEF.X_Pendente_Confirmacao AndAlso TEF.Valor_Somado_TEF >= TEF.Valor_Total_Cupom Then
                        ' Each NSU is passed through Val, so leading zeros drop out: "000123" is
                        ' listed as 123. The box is shown only when a payment had started.
                        Dim X_Mensagem As String = "Transação TEF efetuada. Favor re-imprimir último cupom."
                        For Each Item In TEF.Pagamentos_TEF
                            X_Mensagem &= vbCrLf & "NSU: " & Val(Item.Nr_NSU)
                        Next

                        If TEF.X_Iniciou_Pagamento Then MsgBox(X_Mensagem, MsgBoxStyle.Information, My.Application.Info.Title)

                    End If

                Else

                    'Imprimi o Gerencial sem NSU(Somente uma via) - 25/11/2009
                    If TEF.Funcao = 110 AndAlso Trim(TEF.Texto_Imprimir) <> "" Then
                        ' Reached with no pending transactions, Funcao 110 and non-blank
                        ' Texto_Imprimir. The slips are printed and 1 is passed, or the failure
                        ' goes to the retry prompt.
                        If Imprimir_Comprovantes_SITEF() = False Then
                            Err.Raise(1)
                        Else
                            TEF.Confirma_Cancela_Transacao_TEF(1)
                        End If
                    End If
                End If
                ' Reached only when nothing threw, which ends the loop.
                Imprimiu = True

            Catch Ex As Exception
                Call TEF.Bloquear_Teclado(False)
                ' Yes waits five seconds with the keyboard locked and loops again, resuming from
                ' Proximo_Comprovante with X_Gerencial now set. No ends the loop after passing 0,
                ' so nothing is retried.
                If MessageBox.Show(String.Format("Impressora não responde. Tentar imprimir novamente?{0}Erro: {1}{2}Pilha de Chamadas: {3}", Environment.NewLine, Ex.Message, Environment.NewLine, Ex.StackTrace), My.Application.Info.Title, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    X_Gerencial = True
                    Imprimiu = False
                    Call TEF.Bloquear_Teclado(True)
                    Threading.Thread.Sleep(5000)
                    System.Windows.Forms.Application.DoEvents()
                Else
                    Imprimiu = True
                    Call TEF.Confirma_Cancela_Transacao_TEF(0)
                End If
            End Try
        Loop While Not Imprimiu
        Call TEF.Bloquear_Teclado(False)
    End Sub

    ''' <summary>
    ''' Returns True once files up to 9 are handled and False on any exception. Missing file numbers
    ''' are skipped, so files 0, 1 and 3 print in that order. The file number is also the index into
    ''' Pagamentos_TEF, so each file present needs a matching payment entry unless X_Cancelamento is
    ''' set.
    ''' </summary>
    Private Function Imprimir_Comprovantes_SITEF()
        Dim ArquivoTEF As StreamReader = Nothing
        Dim ArquivoTEF_De_Delivery As StreamReader = Nothing
        Dim Linha_Comprovante As String
        Dim i As Long

        Try

            If TEF.Funcao = 110 Then X_Gerencial = True

            Linha_Comprovante = ""
            ' Starts at Proximo_Comprovante, so files handled by an earlier failed attempt are not
            ' printed again.
            For i = Proximo_Comprovante To 9

                'Abre o arquivo TEF
                If File.Exists(My.Application.Info.DirectoryPath & "\Sitef\" & i.ToString & ".tef") Then

                    If X_Gerencial Then
                        If i = 0 Then
                            frm_Principal.lbl_Produto.Text = "Aguarde... Abrindo Gerencial TEF."
                            System.Windows.Forms.Application.DoEvents()
                        End If
                    Else
                        frm_Principal.lbl_Produto.Text = "Aguarde... Abrindo Relatório TEF."
                        System.Windows.Forms.Application.DoEvents()
                    End If

                    ArquivoTEF = New StreamReader(My.Application.Info.DirectoryPath & "\Sitef\" & i.ToString & ".tef")

                    ' sbImprimir_Direto is shared outside this class and is not cleared before the
                    ' first copy, so this blank line separates the slip from whatever the builder
                    ' already holds.
                    If X_Gerencial AndAlso i > 0 Then
                        sbImprimir_Direto.Append(vbCrLf)
                    End If

                    'Lê todas as linhas do arquivo TEF ate chegar ao final (10/03/2009)
                    Do
                        frm_Principal.lbl_Produto.Text = "Aguarde... Imprimindo Comprovante TEF."
                        System.Windows.Forms.Application.DoEvents()


                        ' The final ReadLine returns Nothing, which concatenates as an empty
                        ' string. So a three-line file adds four line breaks: its three lines plus
                        ' one trailing blank line.
                        Linha_Comprovante = ArquivoTEF.ReadLine()
                        sbImprimir_Direto.Append(Linha_Comprovante & vbCrLf)


                    Loop While Not Linha_Comprovante Is Nothing


                    ' Hands the accumulated text to Imprimir_Direto before the second copy is
                    ' read.
                    Call Imprimir_Direto()

                    'Fecho o arquivo para liberar o proximo TEF
                    ArquivoTEF.Close()
                    ArquivoTEF = Nothing

                    'Abre o arquivo TEF de Delivery
                    If File.Exists(My.Application.Info.DirectoryPath & "\Sitef\" & i.ToString & "_Segundo.tef") Then

                        ' The two-second pause gives the operator time to tear off the first copy
                        ' before the second one prints.
                        frm_Principal.lbl_Produto.Text = "Aguarde... RETIRE A 1ª VIA DO TEF."
                        System.Windows.Forms.Application.DoEvents()
                        Threading.Thread.Sleep(2000)

                        ArquivoTEF_De_Delivery = New StreamReader(My.Application.Info.DirectoryPath & "\Sitef\" & i.ToString & "_Segundo.tef")

                        frm_Principal.lbl_Produto.Text = "Aguarde... Imprimindo Comprovante TEF."
                        System.Windows.Forms.Application.DoEvents()


                        ' A new builder discards whatever the previous one still held, and the
                        ' second copy begins with two blank lines.
                        sbImprimir_Direto = New StringBuilder

                        sbImprimir_Direto.Append(vbCrLf)
                        sbImprimir_Direto.Append(vbCrLf)

                        'Lê todas as linhas do arquivo TEF ate chegar ao final
                        Do
                            Linha_Comprovante = ArquivoTEF_De_Delivery.ReadLine()


                            sbImprimir_Direto.Append(Linha_Comprovante & vbCrLf)

                            ' Reading stops at the line whose trimmed text is "(SiTef)", and
                            ' anything after that marker is left off the second copy. A file
                            ' without the marker prints to its end.
                            If Trim(Linha_Comprovante) = "(SiTef)" Then
                                sbImprimir_Direto.Append(vbCrLf)
                                sbImprimir_Direto.Append(vbCrLf)
                                Exit Do
                            End If
                        Loop While Not Linha_Comprovante Is Nothing

                        Call Imprimir_Direto()

                        'Fecho o arquivo para liberar o proximo TEF
                        ArquivoTEF_De_Delivery.Close()
                        ArquivoTEF_De_Delivery = Nothing

                    End If

                    If Not X_Gerencial Then
                        frm_Principal.lbl_Produto.Text = "Aguarde... Fechando Relatório TEF."
                        System.Windows.Forms.Application.DoEvents()
                    End If
                    ' A cancellation records one NC document with Vl_Cancelamento for each file
                    ' present. Otherwise a CC document is recorded with the form and value of
                    ' payment i.
                    If TEF.X_Cancelamento Then
                        Call frm_Principal.Grava_Demais_Documentos("NC", "CARTAO", TEF.Vl_Cancelamento, False, "", "", "CARTAO", "")
                    Else
                        Call frm_Principal.Grava_Demais_Documentos("CC", TEF.Pagamentos_TEF(i).Ds_Forma_Pagamento, TEF.Pagamentos_TEF(i).Vl_Pagamento, False, "", "", TEF.Pagamentos_TEF(i).Ds_Forma_Pagamento, "")
                    End If
                    ' Advanced only after the document is recorded, so a failure while printing or
                    ' recording leaves this file to be handled again on retry.
                    Proximo_Comprovante = i + 1
                End If

                ' Shown once at the last file number, whether or not file 9 exists.
                If X_Gerencial AndAlso i = 9 Then
                    frm_Principal.lbl_Produto.Text = "Aguarde... Fechando Relatório TEF - Gerencial."
                    System.Windows.Forms.Application.DoEvents()
                End If

            Next
            Return True
        Catch Ex As Exception
            Try
                ' Each close sits in its own Try. A reader that is still Nothing throws, and the
                ' error is swallowed so the method still returns False.
                ArquivoTEF.Close()
                ArquivoTEF = Nothing
            Catch
            End Try

            Try
                ArquivoTEF_De_Delivery.Close()
                ArquivoTEF_De_Delivery = Nothing
            Catch
            End Try

            ' Any failure returns False after the earlier files were already printed and their CC
            ' or NC documents recorded; a retry from Finaliza resumes after the last recorded file.
            Return False
        End Try
    End Function
End Class

''' <summary>
''' Follows the same flow as TEF_Dedicado_SAT_CFe, but with the NFCe confirmation dialog and with
''' TBL_LOG rows written by the print step and the slip loop.
''' </summary>
Public Class TEF_Dedicado_NFCe

    ''' <summary>
    ''' Objeto que acessa a classe BemaFiscal da Impressora Fiscal
    ''' </summary>
    Dim ImpressoraECF As Pririro.Fiscal.ECF.ImpressoraFiscal
    Dim X_Gerencial As Boolean = False
    Dim TEF As TEF_Dedicado
    Dim tefAut As Boolean = False
    Dim Proximo_Comprovante As Long = 0

    Sub New(_TEF As TEF_Dedicado, _ImpressoraECF As Pririro.Fiscal.ECF.ImpressoraFiscal, tefAutomatico As Boolean)
        TEF = _TEF
        ImpressoraECF = _ImpressoraECF
        tefAut = tefAutomatico
    End Sub

    Private Sub Imprimir_NFCe()
        ' True only when the slip loop returned False, so a failure inside the dialog is logged as
        ' Erro: False.
        Dim ErrGer As Boolean = False
        Try
            If Not TEF.X_Pendente_Confirmacao AndAlso Imprimir_Comprovantes_SITEF() = False Then
                ErrGer = True
                Err.Raise(1)
            End If

            If Not tefAut Then
                frm_TEF_Dedicado_Confirmar_Impressao_NFCe.ShowDialog()
            End If

        Catch ex As Exception
            Throw
        Finally
            ' Runs on success and on failure. The row records ErrGer and the pending flag at that
            ' moment, and GETDATE() stamps it on the database side. If Execute throws here, its
            ' exception replaces any exception being rethrown.
            Dim SqlString As String = "insert into TBL_LOG(CD_USUARIO, CD_CHAVE_TABELA,   CD_FORMULARIO, DS_FORMULARIO, DS_NOMEFORM, DT_LOG,    DS_CAMPO, DS_DADOS_ATUAIS,       DS_DADOS_ANTERIORES, DS_TABELA) values " &
                                                    String.Format("(0,		   {0}, 0,			 'teste sitefped',   '',          GETDATE(), '',       'Entrou Impressão| Erro: {1}| TEF PENDENTE:{2}',	 '',				  '')", 123123, ErrGer.ToString, TEF.X_Pendente_Confirmacao.ToString())
            Call CnBanco.Execute(SqlString)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same decision flow as the SAT_CFe Finaliza, with Imprimir_NFCe as the print step,
    ''' so any change to one should be mirrored in the other.
    ''' </summary>
    Sub Finaliza()
        Dim Imprimiu As Boolean
        Proximo_Comprovante = 0

        Call TEF.Bloquear_Teclado(True)

        Imprimiu = False
        Do
            Try
                If TEF.Get_Quantidade_TEF_Pendentes > 0 Then

                    If tefAut Then
                        Imprimir_NFCe()
                        TEF.Confirma_Cancela_Transacao_TEF(1)
                        TEF.Bloquear_Teclado(False)
                        Imprimiu = True
                        Exit Sub
                    End If

                    Imprimir_NFCe()

                    ' Reply 2 resets Proximo_Comprovante through the recursive call, so every slip
                    ' file is printed again.
                    Select Case Ds_Retorno_SITEF
                        Case "0" 'OK
                            TEF.X_Pendente_Confirmacao = True
                            TEF.X_Iniciou_Pagamento = False
                        Case "2"
                            TEF.X_Pendente_Confirmacao = False
                            Call Finaliza()
                            Exit Sub
                    End Select

                    If TEF.X_Pendente_Confirmacao Then
                        If TEF.Valor_Somado_TEF >= TEF.Valor_Total_Cupom Then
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

                    Call TEF.Bloquear_Teclado(False)

                    'Data: 19/02/2008
                    'Motivo: Cliente solicita que seja avisado ao usuário que a transação foi efetuada
                    If TEF.X_Pendente_Confirmacao AndAlso TEF.Valor_Somado_TEF >= TEF.Valor_Total_Cupom Then
                        Dim X_Mensagem As String = "Transação TEF efetuada. Favor re-imprimir último cupom."
                        For Each Item In TEF.Pagamentos_TEF
                            X_Mensagem &= vbCrLf & "NSU: " & Val(Item.Nr_NSU)
                        Next

                        If TEF.X_Iniciou_Pagamento Then MsgBox(X_Mensagem, MsgBoxStyle.Information, My.Application.Info.Title)

                    End If

                Else

                    'Imprimi o Gerencial sem NSU(Somente uma via) - 25/11/2009
                    If TEF.Funcao = 110 AndAlso Trim(TEF.Texto_Imprimir) <> "" Then
                        ' This path calls the slip loop directly, so it writes a TBL_LOG row but
                        ' not the row from Imprimir_NFCe.
                        If Imprimir_Comprovantes_SITEF() = False Then
                            Err.Raise(1)
                        Else
                            TEF.Confirma_Cancela_Transacao_TEF(1)
                        End If
                    End If
                End If
                Imprimiu = True

            Catch Ex As Exception
                Call TEF.Bloquear_Teclado(False)
                ' On Yes, the retry resumes at Proximo_Comprovante. Files already recorded are not
                ' recorded again.
                If MessageBox.Show(String.Format("Impressora não responde. Tentar imprimir novamente?{0}Erro: {1}{2}Pilha de Chamadas: {3}", Environment.NewLine, Ex.Message, Environment.NewLine, Ex.StackTrace), My.Application.Info.Title, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    X_Gerencial = True
                    Imprimiu = False
                    Call TEF.Bloquear_Teclado(True)
                    Threading.Thread.Sleep(5000)
                    System.Windows.Forms.Application.DoEvents()
                Else
                    Imprimiu = True
                    Call TEF.Confirma_Cancela_Transacao_TEF(0)
                End If
            End Try
        Loop While Not Imprimiu
        Call TEF.Bloquear_Teclado(False)
    End Sub

    Private Function Imprimir_Comprovantes_SITEF()
        Dim ArquivoTEF As StreamReader = Nothing
        Dim ArquivoTEF_De_Delivery As StreamReader = Nothing
        Dim Linha_Comprovante As String
        Dim i As Long

        ' Collects pipe-separated progress markers. The Finally block writes them as one TBL_LOG
        ' row, even when the loop stops partway.
        Dim X_Log As New Text.StringBuilder

        Try
            X_Log.Append("Imprimir_Comprovantes_SITEF|")
            If TEF.Funcao = 110 Then X_Gerencial = True

            Linha_Comprovante = ""
            ' The starting point comes from the field, so a retry logs only the files handled on
            ' that attempt.
            For i = Proximo_Comprovante To 9

                'Abre o arquivo TEF
                If File.Exists(My.Application.Info.DirectoryPath & "\Sitef\" & i.ToString & ".tef") Then
                    ' One marker is added for each slip file found, so the count of these markers
                    ' in the row equals the number of files opened.
                    X_Log.Append("Existe diretorio|")
                    If X_Gerencial Then
                        If i = 0 Then
                            frm_Principal.lbl_Produto.Text = "Aguarde... Abrindo Gerencial TEF."
                            System.Windows.Forms.Application.DoEvents()
                        End If
                    Else
                        frm_Principal.lbl_Produto.Text = "Aguarde... Abrindo Relatório TEF."
                        System.Windows.Forms.Application.DoEvents()
                    End If

                    ArquivoTEF = New StreamReader(My.Application.Info.DirectoryPath & "\Sitef\" & i.ToString & ".tef")

                    If X_Gerencial AndAlso i > 0 Then
                        sbImprimir_Direto.Append(vbCrLf)
                    End If

                    'Lê todas as linhas do arquivo TEF ate chegar ao final (10/03/2009)
                    Do
                        frm_Principal.lbl_Produto.Text = "Aguarde... Imprimindo Comprovante TEF."
                        System.Windows.Forms.Application.DoEvents()


                        ' As in the SAT_CFe loop, the Nothing from the final read adds one
                        ' trailing blank line.
                        Linha_Comprovante = ArquivoTEF.ReadLine()
                        sbImprimir_Direto.Append(Linha_Comprovante & vbCrLf)


                    Loop While Not Linha_Comprovante Is Nothing

                    Call Imprimir_Direto()

                    'Fecho o arquivo para liberar o proximo TEF
                    ArquivoTEF.Close()
                    ArquivoTEF = Nothing

                    'Abre o arquivo TEF de Delivery
                    If File.Exists(My.Application.Info.DirectoryPath & "\Sitef\" & i.ToString & "_Segundo.tef") Then

                        frm_Principal.lbl_Produto.Text = "Aguarde... RETIRE A 1ª VIA DO TEF."
                        System.Windows.Forms.Application.DoEvents()
                        Threading.Thread.Sleep(2000)

                        ArquivoTEF_De_Delivery = New StreamReader(My.Application.Info.DirectoryPath & "\Sitef\" & i.ToString & "_Segundo.tef")

                        frm_Principal.lbl_Produto.Text = "Aguarde... Imprimindo Comprovante TEF."
                        System.Windows.Forms.Application.DoEvents()


                        ' The builder is replaced here as well, so the second copy starts clean
                        ' with two blank lines.
                        sbImprimir_Direto = New StringBuilder

                        sbImprimir_Direto.Append(vbCrLf)
                        sbImprimir_Direto.Append(vbCrLf)

                        'Lê todas as linhas do arquivo TEF ate chegar ao final
                        Do
                            Linha_Comprovante = ArquivoTEF_De_Delivery.ReadLine()


                            sbImprimir_Direto.Append(Linha_Comprovante & vbCrLf)

                            ' The same "(SiTef)" marker ends the second copy.
                            If Trim(Linha_Comprovante) = "(SiTef)" Then
                                sbImprimir_Direto.Append(vbCrLf)
                                sbImprimir_Direto.Append(vbCrLf)
                                Exit Do
                            End If
                        Loop While Not Linha_Comprovante Is Nothing

                        Call Imprimir_Direto()

                        'Fecho o arquivo para liberar o proximo TEF
                        ArquivoTEF_De_Delivery.Close()
                        ArquivoTEF_De_Delivery = Nothing

                    End If

                    If Not X_Gerencial Then
                        frm_Principal.lbl_Produto.Text = "Aguarde... Fechando Relatório TEF."
                        System.Windows.Forms.Application.DoEvents()
                    End If
                    If TEF.X_Cancelamento Then
                        Call frm_Principal.Grava_Demais_Documentos("NC", "CARTAO", TEF.Vl_Cancelamento, False, "", "", "CARTAO", "")
                        ' The marker names the branch taken, so the row shows whether NC or CC
                        ' documents were recorded.
                        X_Log.Append("TEF.X_Cancelamento = True|")
                    Else
                        Call frm_Principal.Grava_Demais_Documentos("CC", TEF.Pagamentos_TEF(i).Ds_Forma_Pagamento, TEF.Pagamentos_TEF(i).Vl_Pagamento, False, "", "", TEF.Pagamentos_TEF(i).Ds_Forma_Pagamento, "")
                        X_Log.Append("TEF.X_Cancelamento = False|")
                    End If
                    ' Advanced after recording, so a failed file is handled again on retry.
                    Proximo_Comprovante = i + 1
                End If

                If X_Gerencial AndAlso i = 9 Then
                    frm_Principal.lbl_Produto.Text = "Aguarde... Fechando Relatório TEF - Gerencial."
                    System.Windows.Forms.Application.DoEvents()
                End If

            Next
            Return True
        Catch Ex As Exception
            Try
                ' A reader that is still Nothing throws on close, and the error is ignored so that
                ' the False result reaches the Finally.
                ArquivoTEF.Close()
                ArquivoTEF = Nothing
            Catch
            End Try

            Try
                ArquivoTEF_De_Delivery.Close()
                ArquivoTEF_De_Delivery = Nothing
            Catch
            End Try

            Return False

        Finally
            ' An exception from Execute here replaces the True or False result. Called from
            ' Imprimir_NFCe or from Finaliza it brings up the retry prompt.
            Dim SqlString As String = "insert into TBL_LOG(CD_USUARIO, CD_CHAVE_TABELA,   CD_FORMULARIO, DS_FORMULARIO, DS_NOMEFORM, DT_LOG,    DS_CAMPO, DS_DADOS_ATUAIS,       DS_DADOS_ANTERIORES, DS_TABELA) values " &
                                                    String.Format("(0,		   {0}, 0,			 'teste sitefped',   '',          GETDATE(), '',       '{1}',	 '',				  '')", 123123, X_Log.ToString)
            Call CnBanco.Execute(SqlString)
        End Try
    End Function
End Class

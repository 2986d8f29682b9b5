Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Interaction
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Empresarial.Design.ViewModels.ProdutosViewModel
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.SuporteOnline
Imports Mivorio.TEF
Imports System.Xml

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Inicia impressão de documentos lançados como Cheque ou Cartão de Crédito, do Relatório Gerencial
    ''' </summary>
    Private Function Imprimir_ComprovantesTEF(gerencial As Boolean) As Boolean

        ' When True, the current pass prints all receipts from TransacoesTEF.xml as one management
        ' report instead of per transaction. It starts False, so the first run prints each
        ' transaction on its own, and only the retry path sets it.
        Dim Atualizar_Coo As Boolean
        ' Once True, per-transaction printing is skipped for the rest of the call. It is set both
        ' after the recovery report prints and when a retry is chosen.
        Dim NaoImprimirComprovantes As Boolean
        ' Counts how many leading transactions already had Grava_Demais_Documentos called.
        ' Example: with 3 transactions, a failure while printing transaction 1 leaves Gravados =
        ' 1; on the retry pass i = 0 is skipped, and i = 1 records and sets Gravados to 2.
        Dim Gravados As Integer = 0

        ' Set on the shared TEF object before any printing, so every print call made inside the
        ' loop uses these values.
        ImpressoraECF.TEF.TimeoutGerencial = 0
        ImpressoraECF.TEF.TimeoutEntreComprovantes = 2

        ' The keyboard stays locked for the print run. It is unlocked again in the Catch before
        ' the retry prompt and after the loop ends.
        ImpressoraECF.TEF.TravarTeclado(True)

        ' Item 0 is read outside the Try, so the method expects at least one transaction to be
        ' present.
        lbl_Produto.Text = ImpressoraECF.TEF.Transacoes.Item(0).TextoOperador

        ' With Step 0 the counter moves only through i += 1 at the end of a pass or the reset to 0
        ' on retry. The bound Count - 1 is evaluated once when the loop is entered.
        For i As Integer = 0 To ImpressoraECF.TEF.Transacoes.Count - 1 Step 0
            Try
                st_Status.Text = "Aguarde... Imprimindo TEF.   " & ImpressoraECF.TEF.Transacoes.Item(i).TextoOperador
                lbl_Produto.Text = "Aguarde... Imprimindo TEF.   " & ImpressoraECF.TEF.Transacoes.Item(i).TextoOperador

                ' Recovery mode, reached only after the operator accepts a retry.
                If Atualizar_Coo Then

                    Dim Buffer As String = String.Empty
                    Dim Lista_de_Comprovantes_TEF As String = String.Empty
                    Dim Linha As String = String.Empty
                    Dim TemporarioTEF As StreamReader
                    ' Two calls within the same second produce the same file name, and the earlier
                    ' file is then overwritten.
                    Dim NomeArquivoTemporarioTEF As String = Replace(TimeString, ":", "") 'HHMMSS

                    ' Opens the management report. Success codes differ by model: 1 for Daruma,
                    ' Elgin and Sweda, 0 for Epson, and True from the FiscNet check. Any other
                    ' result raises and jumps to the outer Catch. A model with no Case opens
                    ' nothing.
                    Select Case Codigo_Modelo_Impressora

                        Case Impressoras_Fiscais.Pririro_MP2100TH_FI
                            'Vou ter que imprimir no RG pelo ArquivoX pois não vamos mais gerar o Gerencial.txt para isso 
                            If ImpressoraECF.OperacaoNaoFiscal.Status.GerencialAberto = True Then
                                ' An already open report is closed first, so AbrirGerencial starts
                                ' a fresh one.
                                ImpressoraECF.OperacaoNaoFiscal.Relatorio.Fechar()
                            End If
                            ImpressoraECF.OperacaoNaoFiscal.AbrirGerencial()

                        Case Impressoras_Fiscais.Daruma_DR700
                            Dim Texto As String = ""

                            iRetorno = iRGAbrir_ECF_Daruma(Texto)
                            ' The empty Then branch is the success path; only a result other than
                            ' 1 raises.
                            If iRetorno = 1 Then
                            Else
                                Err.Raise(1)
                            End If

                        Case Impressoras_Fiscais.Pririro_MP2100TH_FI_DLLG2, Impressoras_Fiscais.Pririro_MP4000TH_DLLG2_Daruma

                            ' DLLG2 commands follow a fixed order: clear the parameters, add named
                            ' values, execute the command, then check the result.
                            FiscNet_Limpa_Parametros()
                            DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeGerencial", "REL. GERENCIAL", 7)
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreGerencial")
                            ' A True result from the check means success, and Exit Select simply
                            ' leaves the Select.
                            If FiscNet_Verifica_iRetorno_Impressora("Imprimir Comprovantes TEF - DLLG2_IniciaDriver: AbreGerencial", False) Then Exit Select Else Err.Raise(1)

                        Case Impressoras_Fiscais.Epson_TMT20

                            iRetorno = EPSON_NaoFiscal_Abrir_Relatorio_Gerencial("1")
                            If iRetorno = 0 Then Exit Select Else Err.Raise(1)

                        Case Impressoras_Fiscais.Elgin_I9

                            iRetorno = Elgin_AbreRelatorioGerencial()
                            If iRetorno = 1 Then Exit Select Else Err.Raise(1)

                        Case Impressoras_Fiscais.Sweda_SI150

                            iRetorno = ECF_AbreRelatorioGerencial()
                            If iRetorno <> 1 Then Err.Raise(1)

                    End Select

                    ' The file is read from the application folder. Setting XmlResolver to Nothing
                    ' stops external DTDs and entities from being resolved.
                    Dim xmlT As New XmlTextReader(My.Application.Info.DirectoryPath & "\TransacoesTEF.xml")
                    xmlT.XmlResolver = Nothing

                    ' Each c029-001 to c029-031 element adds one line to the current receipt.
                    ' ReadElementString moves the reader past the element, so the next If in the
                    ' same pass already tests the following node.
                    While xmlT.Read()
                        If xmlT.Name = "c029-001" Then Buffer = Buffer & xmlT.ReadElementString("c029-001") & vbNewLine
                        If xmlT.Name = "c029-002" Then Buffer = Buffer & xmlT.ReadElementString("c029-002") & vbNewLine
                        If xmlT.Name = "c029-003" Then Buffer = Buffer & xmlT.ReadElementString("c029-003") & vbNewLine
                        If xmlT.Name = "c029-004" Then Buffer = Buffer & xmlT.ReadElementString("c029-004") & vbNewLine
                        If xmlT.Name = "c029-005" Then Buffer = Buffer & xmlT.ReadElementString("c029-005") & vbNewLine
                        If xmlT.Name = "c029-006" Then Buffer = Buffer & xmlT.ReadElementString("c029-006") & vbNewLine
                        If xmlT.Name = "c029-007" Then Buffer = Buffer & xmlT.ReadElementString("c029-007") & vbNewLine
                        If xmlT.Name = "c029-008" Then Buffer = Buffer & xmlT.ReadElementString("c029-008") & vbNewLine
                        If xmlT.Name = "c029-009" Then Buffer = Buffer & xmlT.ReadElementString("c029-009") & vbNewLine
                        If xmlT.Name = "c029-010" Then Buffer = Buffer & xmlT.ReadElementString("c029-010") & vbNewLine
                        If xmlT.Name = "c029-011" Then Buffer = Buffer & xmlT.ReadElementString("c029-011") & vbNewLine
                        If xmlT.Name = "c029-012" Then Buffer = Buffer & xmlT.ReadElementString("c029-012") & vbNewLine
                        If xmlT.Name = "c029-013" Then Buffer = Buffer & xmlT.ReadElementString("c029-013") & vbNewLine
                        If xmlT.Name = "c029-014" Then Buffer = Buffer & xmlT.ReadElementString("c029-014") & vbNewLine
                        If xmlT.Name = "c029-015" Then Buffer = Buffer & xmlT.ReadElementString("c029-015") & vbNewLine
                        If xmlT.Name = "c029-016" Then Buffer = Buffer & xmlT.ReadElementString("c029-016") & vbNewLine
                        If xmlT.Name = "c029-017" Then Buffer = Buffer & xmlT.ReadElementString("c029-017") & vbNewLine
                        If xmlT.Name = "c029-018" Then Buffer = Buffer & xmlT.ReadElementString("c029-018") & vbNewLine
                        If xmlT.Name = "c029-019" Then Buffer = Buffer & xmlT.ReadElementString("c029-019") & vbNewLine
                        If xmlT.Name = "c029-020" Then Buffer = Buffer & xmlT.ReadElementString("c029-020") & vbNewLine
                        If xmlT.Name = "c029-021" Then Buffer = Buffer & xmlT.ReadElementString("c029-021") & vbNewLine
                        If xmlT.Name = "c029-022" Then Buffer = Buffer & xmlT.ReadElementString("c029-022") & vbNewLine
                        If xmlT.Name = "c029-023" Then Buffer = Buffer & xmlT.ReadElementString("c029-023") & vbNewLine
                        If xmlT.Name = "c029-024" Then Buffer = Buffer & xmlT.ReadElementString("c029-024") & vbNewLine
                        If xmlT.Name = "c029-025" Then Buffer = Buffer & xmlT.ReadElementString("c029-025") & vbNewLine
                        If xmlT.Name = "c029-026" Then Buffer = Buffer & xmlT.ReadElementString("c029-026") & vbNewLine
                        If xmlT.Name = "c029-027" Then Buffer = Buffer & xmlT.ReadElementString("c029-027") & vbNewLine
                        If xmlT.Name = "c029-028" Then Buffer = Buffer & xmlT.ReadElementString("c029-028") & vbNewLine
                        If xmlT.Name = "c029-029" Then Buffer = Buffer & xmlT.ReadElementString("c029-029") & vbNewLine
                        If xmlT.Name = "c029-030" Then Buffer = Buffer & xmlT.ReadElementString("c029-030") & vbNewLine
                        If xmlT.Name = "c029-031" Then Buffer = Buffer & xmlT.ReadElementString("c029-031") & vbNewLine

                        ' A c999-999 node ends one receipt and flushes Buffer into the list.
                        If xmlT.Name = "c999-999" Then
                            ' Quotes are stripped and the receipt is doubled. Example: Buffer "X"
                            ' plus a newline becomes X, four line breaks, X, two line breaks, so
                            ' the same text prints twice with three blank lines between the
                            ' copies.
                            Buffer = Replace(Buffer, """", "") & vbNewLine & vbNewLine & vbNewLine & Replace(Buffer, """", "") & vbNewLine
                            Lista_de_Comprovantes_TEF = Lista_de_Comprovantes_TEF & vbNewLine & Buffer
                            Buffer = ""
                        End If
                    End While

                    ' The reader is closed before the temporary file is written.
                    xmlT.Close()

                    ' ASCII encoding writes any non-ASCII character, such as an accented letter,
                    ' as "?". Append False truncates an existing file of the same name.
                    Dim tw As New StreamWriter(My.Application.Info.DirectoryPath & "\" & NomeArquivoTemporarioTEF & ".txt", False, System.Text.Encoding.ASCII)
                    tw.Write(Lista_de_Comprovantes_TEF)
                    tw.Close()

                    'Desta vez eu gravo um Gerencial.txt temporário porque tenho que imprimir o RG pelo ArquivoX
                    TemporarioTEF = New StreamReader(My.Application.Info.DirectoryPath & "\" & NomeArquivoTemporarioTEF & ".txt")

                    Linha = String.Empty

                    ' The Finally closes the reader and deletes the temporary file even when a
                    ' printer call raises in the middle of the report.
                    Try
                    Do

                        ' The last ReadLine returns Nothing and the body still runs once for it.
                        ' Nothing & vbNewLine yields a bare line break, and Trim(Nothing) gives ""
                        ' on the Epson path.
                        Linha = TemporarioTEF.ReadLine()

                        Select Case Codigo_Modelo_Impressora
                            Case Impressoras_Fiscais.Pririro_MP2100TH_FI
                                ImpressoraECF.OperacaoNaoFiscal.Relatorio.Imprimir(Linha & vbNewLine) 'CrLf

                            Case Impressoras_Fiscais.Daruma_DR700

                                iRetorno = iRGImprimirTexto_ECF_Daruma(Linha & vbNewLine)
                                If iRetorno = 1 Then
                                Else
                                    Err.Raise(1)

                                End If

                            Case Impressoras_Fiscais.Pririro_MP2100TH_FI_DLLG2, Impressoras_Fiscais.Pririro_MP4000TH_DLLG2_Daruma

                                FiscNet_Limpa_Parametros()
                                DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Linha & vbNewLine, 7)
                                DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                If FiscNet_Verifica_iRetorno_Impressora("Imprimir Comprovantes TEF - DLLG2_IniciaDriver: ImprimeTexto", False) Then
                                Else
                                    Err.Raise(1)
                                End If

                            Case Impressoras_Fiscais.Epson_TMT20
                                ' Lines that are only spaces are sent to the Epson as an empty
                                ' string.
                                If Trim(Linha) = "" Then
                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX("")
                                Else
                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Linha)
                                End If
                                ' Continue Do jumps straight to the Loop While test.
                                If iRetorno = 0 Then Continue Do Else Err.Raise(1)

                            Case Impressoras_Fiscais.Elgin_I9
                                iRetorno = Elgin_UsaComprovanteNaoFiscalVinculado(Linha & vbNewLine) 'CrLf
                                If iRetorno = 1 Then
                                    Continue Do
                                Else
                                    Err.Raise(1)
                                End If

                            Case Impressoras_Fiscais.Sweda_SI150

                                iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(Linha & vbNewLine) 'CrLf
                                If iRetorno <> 1 Then Err.Raise(1)

                        End Select

                    Loop While Linha IsNot Nothing
                    Finally

                    ' The reader is closed before File.Delete, because an open reader keeps the
                    ' file in use.
                    TemporarioTEF.Close()

                    If File.Exists(My.Application.Info.DirectoryPath & "\" & NomeArquivoTemporarioTEF & ".txt") Then
                        File.Delete(My.Application.Info.DirectoryPath & "\" & NomeArquivoTemporarioTEF & ".txt")
                    End If
                    End Try

                    ' Closes the report, using the same success codes as when it was opened.
                    Select Case Codigo_Modelo_Impressora

                        Case Impressoras_Fiscais.Pririro_MP2100TH_FI
                            If ImpressoraECF.OperacaoNaoFiscal.Status.GerencialAberto = True Then
                                ImpressoraECF.OperacaoNaoFiscal.Relatorio.Fechar()
                            End If

                        Case Impressoras_Fiscais.Daruma_DR700
                            iRetorno = iRGFechar_ECF_Daruma()
                            If iRetorno = 1 Then
                            Else
                                Err.Raise(1)
                            End If

                        Case Impressoras_Fiscais.Pririro_MP2100TH_FI_DLLG2, Impressoras_Fiscais.Pririro_MP4000TH_DLLG2_Daruma

                            FiscNet_Limpa_Parametros()
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "EncerraDocumento")
                            If FiscNet_Verifica_iRetorno_Impressora("Imprimir Comprovantes TEF - DLLG2_IniciaDriver: EncerraDocumento", False) Then Exit Select Else Err.Raise(1)

                        Case Impressoras_Fiscais.Epson_TMT20
                            iRetorno = EPSON_NaoFiscal_Fechar_Relatorio_Gerencial(True)
                            If iRetorno = 0 Then Exit Select Else Err.Raise(1)

                        Case Impressoras_Fiscais.Elgin_I9
                            iRetorno = Elgin_FechaRelatorioGerencial()
                            If iRetorno = 1 Then Exit Select Else Err.Raise(1)

                        Case Impressoras_Fiscais.Sweda_SI150
                            iRetorno = ECF_FechaRelatorioGerencial()
                            If iRetorno <> 1 Then Err.Raise(1)

                    End Select

                    ' The report has covered every receipt. Per-transaction printing stays off, so
                    ' this and all later passes only store the NSU and record documents.
                    Atualizar_Coo = False
                    NaoImprimirComprovantes = True

                End If

                ' Normal pass: each transaction prints its own receipt.
                If Not NaoImprimirComprovantes Then

                    Select Case Codigo_Modelo_Impressora

                        Case Impressoras_Fiscais.Pririro_MP2100TH_FI
                            ' Only this model receives the gerencial flag. The other models create
                            ' a new TEF instance whose ImprimirTEF gets only the transaction, and
                            ' a False result raises.
                            ImpressoraECF.TEF.Imprimir(ImpressoraECF.TEF.Transacoes.Item(i), gerencial)

                        Case Impressoras_Fiscais.Daruma_DR700

                            Dim obj As TEF = New TEF

                            If obj.ImprimirTEF(ImpressoraECF.TEF.Transacoes.Item(i)) Then
                            Else
                                Err.Raise(1)
                            End If

                        Case Impressoras_Fiscais.Pririro_MP2100TH_FI_DLLG2, Impressoras_Fiscais.Pririro_MP4000TH_DLLG2_Daruma

                            Dim objBema32_DLLG2 As TEF
                            objBema32_DLLG2 = New TEF

                            If objBema32_DLLG2.ImprimirTEF(ImpressoraECF.TEF.Transacoes.Item(i)) Then Exit Select Else Err.Raise(1)

                        Case Impressoras_Fiscais.Epson_TMT20

                            Dim objEpson As TEF
                            objEpson = New TEF

                            If objEpson.ImprimirTEF(ImpressoraECF.TEF.Transacoes.Item(i)) Then Exit Select Else Err.Raise(1)

                        Case Impressoras_Fiscais.Elgin_I9

                            Dim objElgin As TEF
                            objElgin = New TEF

                            If objElgin.ImprimirTEF(ImpressoraECF.TEF.Transacoes.Item(i)) Then Exit Select Else Err.Raise(1)

                        Case Impressoras_Fiscais.Sweda_SI150

                            Dim objSweda As TEF
                            objSweda = New TEF

                            If objSweda.ImprimirTEF(ImpressoraECF.TEF.Transacoes.Item(i)) Then Exit Select Else Err.Raise(1)

                    End Select

                End If

                ' Runs on both the normal and the recovery pass, once the printing step has
                ' succeeded.
                st_Status.Text = "Aguarde... Atualizando NSU da Transação no Financeiro do Cupom."

                Try
                    ' CLng fails on a blank or non-numeric NSU or PDV code. The error is swallowed
                    ' so the receipt flow continues without the update. Only receivables with this
                    ' CD_PDV and no NSU yet get the value, so an NSU written before stays.
                    RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER SET NR_SITEF_NSU = " & CLng(Trim(ImpressoraECF.TEF.Transacoes.Item(i).NSU)) & " WHERE CD_PDV = " & CLng(st_PDV.Text) & " AND ISNULL(NR_SITEF_NSU, 0) = 0")
                Catch ex As System.Exception
                End Try

                ' Once a transaction, even when a retry passes it again.
                If i >= Gravados Then
                    Grava_Demais_Documentos("CC", "", "", False, "", "", "", "")
                    Gravados = i + 1
                End If


                ' Manual advance, needed because the For uses Step 0.
                i += 1

                ' Goes to Next, which adds 0 and tests i against the bound fixed at entry.
                Continue For

            Catch erro1 As System.Exception

                ' Unlocked so the operator can answer the prompt.
                ImpressoraECF.TEF.TravarTeclado(False)

' The inner Catch jumps back to this label, so a failure while showing the prompt or closing
' documents repeats the prompt.
reIncializo:
                Try
                    Setar_Foco_Aplicacao(False)
                    If MessageBox.Show(String.Format("Impressora não responde. Tentar imprimir novamente?{0}Erro: {1}{2}Pilha de Chamadas: {3}", Environment.NewLine, erro1.Message, Environment.NewLine, erro1.StackTrace), My.Application.Info.Title, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                        ImpressoraECF.TEF.TravarTeclado(True)
                        ' Waits 5000 ms before cleanup is attempted.
                        Thread.Sleep(5000)

                        ' Tries to close whatever report or document may still be open. Return
                        ' codes are ignored and exceptions are swallowed, because nothing may be
                        ' open at this point.
                        Try
                            Select Case Codigo_Modelo_Impressora
                                Case Impressoras_Fiscais.Pririro_MP2100TH_FI
                                    ImpressoraECF.OperacaoNaoFiscal.Relatorio.Fechar()

                                Case Impressoras_Fiscais.Daruma_DR700
                                    iRetorno = iRGFechar_ECF_Daruma()

                                Case Impressoras_Fiscais.Pririro_MP2100TH_FI_DLLG2, Impressoras_Fiscais.Pririro_MP4000TH_DLLG2_Daruma
                                    FiscNet_Limpa_Parametros()
                                    DLLG2_ExecutaComando(iRetorno_FiscNet, "EncerraDocumento")

                                Case Impressoras_Fiscais.Epson_TMT20
                                    iRetorno = EPSON_NaoFiscal_Fechar_Relatorio_Gerencial(True)

                                Case Impressoras_Fiscais.Elgin_I9
                                    iRetorno = Elgin_FechaRelatorioGerencial()

                                Case Impressoras_Fiscais.Sweda_SI150
                                    iRetorno = ECF_FechaRelatorioGerencial()

                            End Select
                        Catch

                        End Try


                        ' A retry restarts at transaction 0 with Atualizar_Coo set, so the first
                        ' pass reprints every receipt from TransacoesTEF.xml as one management
                        ' report. NaoImprimirComprovantes then stays True, so every later pass
                        ' skips per-transaction printing and only records the NSU and calls
                        ' Grava_Demais_Documentos for transactions not recorded before the failure.
                        gerencial = True
                        Atualizar_Coo = True
                        NaoImprimirComprovantes = True
                        i = 0
                        ' Exit Try leaves the inner Try, and control reaches Next. With Step 0, i
                        ' stays 0, so the loop restarts from the first transaction.
                        Exit Try
                    Else
                        ' On No, the DLLG2 models get EncerraDocumento, the keyboard stays
                        ' unlocked from the Catch, and the caller receives False.
                        Select Case Codigo_Modelo_Impressora
                            Case Impressoras_Fiscais.Pririro_MP2100TH_FI_DLLG2, Impressoras_Fiscais.Pririro_MP4000TH_DLLG2_Daruma
                                FiscNet_Limpa_Parametros()
                                DLLG2_ExecutaComando(iRetorno_FiscNet, "EncerraDocumento")
                        End Select
                        Return False
                    End If

                Catch erro As System.Exception
                    ' The inner error is shown in the label before the prompt is shown again.
                    lbl_Produto.Text = erro.Message
                    GoTo reIncializo
                End Try

            End Try

        Next

        ' Reached only after every transaction has passed, either normally or through the recovery
        ' pass.
        ImpressoraECF.TEF.TravarTeclado(False)

        ' The result is set through the function name, so the status lines below still run before
        ' the function returns.
        Imprimir_ComprovantesTEF = True

        st_Status.Text = "Pronto."
        lbl_Produto.Text = "Pronto."

    End Function

End Class

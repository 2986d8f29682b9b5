''' <summary>
''' Prints the receipt lines of a Pririro.Fiscal.TEF.Transacao on the fiscal printer model chosen in
''' Variaveis.Codigo_Modelo_Impressora. Each model branch runs the same three stages: open a
''' document, print the receipt lines, then close the document. After each stage it checks the
''' driver result and returns False at the first failure. A transaction whose CupomVinculado is
''' empty, or whose Header is "CNC", opens a management report; any other transaction opens a
''' credit/debit voucher. Progress text goes to frm_Principal, and driver results pass through the
''' shared fields Variaveis.iRetorno and Variaveis.iRetorno_FiscNet.
''' </summary>
Public Class TEF
    ''' <summary>
    ''' Returns True when the selected branch finishes every stage. It also returns True when the
    ''' model matches no Case, in which case nothing is printed. It returns False on any driver
    ''' failure or caught exception. With an empty LinhasComprovante the document is still opened
    ''' and closed, with no text printed between.
    ''' </summary>
    Public Function ImprimirTEF(TransacaoTEF As Pririro.Fiscal.TEF.Transacao) As Boolean
        Try
            Try
                ' The branches judge success differently: ModeloImpressora.Epson expects 0, the G2
                ' models go through FiscNet_Verifica_iRetorno_Impressora, and every other branch
                ' expects 1.
                Select Case Variaveis.Codigo_Modelo_Impressora
                    Case ModeloImpressora.Daruma 'Daruma
                        ' Or evaluates both sides. In Visual Basic, a CupomVinculado of Nothing
                        ' compares equal to "", so it also takes the report path.
                        If TransacaoTEF.CupomVinculado = "" Or TransacaoTEF.Header = "CNC" Then
                            frm_Principal.st_Status.Text = "Aguarde... Abrindo Relatório Gerencial."
                            frm_Principal.lbl_Produto.Text = "Aguarde... Abrindo Relatório Gerencial."
                            ' DoEvents processes pending window messages, so the new status text
                            ' is painted before the blocking driver call starts. It also lets
                            ' other queued UI events run at this point.
                            Application.DoEvents()

                            ' The report is opened with an empty string argument.
                            Dim cValor As String = ""
                            Variaveis.iRetorno = iRGAbrir_ECF_Daruma(cValor)
                        Else
                            frm_Principal.st_Status.Text = "Aguarde... Abrindo Comprovante de Crédito ou Débito."
                            frm_Principal.lbl_Produto.Text = "Aguarde... Abrindo Comprovante de Crédito ou Débito."
                            Application.DoEvents()

                            ' The buffer starts as six spaces. Whatever
                            ' rRetornarInformacao_ECF_Daruma leaves in it is what
                            ' iCCDAbrir_ECF_Daruma receives.
                            Dim cValor As String = Space(6)
                            ' An Integer literal assigned to a String is converted implicitly, so
                            ' cParam holds the text "26".
                            Dim cParam As String = 26

                            ' The information call must succeed before its buffer is used as the
                            ' coupon number for the open call below.
                            variaveis.iRetorno = rRetornarInformacao_ECF_Daruma(cParam, cValor)
                            ' In this branch 1 means success. Any other result stops here, before
                            ' any voucher is opened.
                            If Variaveis.iRetorno <> 1 Then
                                Return False
                            End If

                            ' TransacaoTEF.Valor and FormaPagamento are passed through unchanged.
                            ' The remaining arguments are fixed constants.
                            Variaveis.iRetorno = iCCDAbrir_ECF_Daruma(TransacaoTEF.FormaPagamento, "1", cValor, TransacaoTEF.Valor, "", "", "")
                        End If

                        ' This single check covers whichever open call ran above.
                        If Variaveis.iRetorno <> 1 Then
                            Return False
                        End If

                        ' The outer loop prints the whole receipt twice in sequence, not each line
                        ' twice. With three lines the order is 0, 1, 2, 0, 1, 2, which makes six
                        ' print calls.
                        For iLoop As Integer = 1 To 2
                            ' When LinhasComprovante.Count is 0 the upper bound is -1, so the
                            ' inner loop body never runs.
                            For iItem = 0 To TransacaoTEF.LinhasComprovante.Count - 1
                                frm_Principal.st_Status.Text = "Aguarde... Imprimindo Comprovante de Crédito ou Débito."
                                frm_Principal.lbl_Produto.Text = "Aguarde... Imprimindo Comprovante de Crédito ou Débito."
                                Application.DoEvents()

                                If TransacaoTEF.CupomVinculado = "" Then
                                    ' This branch appends vbNewLine to each line, while the
                                    ' ModeloImpressora.Epson branch strips it instead.
                                    Dim cRetorno As String = TransacaoTEF.LinhasComprovante.Item(iItem) & vbNewLine
                                    iRGImprimirTexto_ECF_Daruma(cRetorno)
                                Else
                                    Dim cRetorno As String = TransacaoTEF.LinhasComprovante.Item(iItem) & vbNewLine
                                    Variaveis.iRetorno = iCCDImprimirTexto_ECF_Daruma(cRetorno)
                                End If

                                ' Returning here sends no close command for the document opened
                                ' above.
                                If Variaveis.iRetorno <> 1 Then
                                    Return False
                                End If

                                ' A second DoEvents runs between consecutive print commands,
                                ' keeping the form responsive through long receipts.
                                Application.DoEvents()
                            Next
                        Next

                        ' The close command is chosen by CupomVinculado alone.
                        If TransacaoTEF.CupomVinculado = "" Then
                            frm_Principal.st_Status.Text = "Aguarde... Fechando Relatório Gerencial."
                            frm_Principal.lbl_Produto.Text = "Aguarde... Fechando Relatório Gerencial."
                            Application.DoEvents()

                            Variaveis.iRetorno = iRGFechar_ECF_Daruma()
                        Else
                            frm_Principal.st_Status.Text = "Aguarde... Fechando Comprovante de Crédito ou Débito."
                            frm_Principal.lbl_Produto.Text = "Aguarde... Fechando Comprovante de Crédito ou Débito."
                            Application.DoEvents()

                            Variaveis.iRetorno = iCCDFechar_ECF_Daruma()
                        End If

                        ' This is the last driver result checked before falling through to Return
                        ' True.
                        If Variaveis.iRetorno <> 1 Then
                            Return False
                        End If

                    ' Both models use the G2 command style: named parameters are added first, then
                    ' a command is run by name. Results land in Variaveis.iRetorno_FiscNet and are
                    ' judged by FiscNet_Verifica_iRetorno_Impressora, not by comparing against a
                    ' number here.
                    Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet 'COMANDO G2
                        If TransacaoTEF.CupomVinculado = "" Or TransacaoTEF.Header = "CNC" Then
                            frm_Principal.st_Status.Text = "Aguarde... Abrindo Relatório Gerencial."
                            frm_Principal.lbl_Produto.Text = "Aguarde... Abrindo Relatório Gerencial."
                            Application.DoEvents()

                            ' Clearing first ensures that parameters left from an earlier command
                            ' are not sent with AbreGerencial.
                            FiscNet_Limpa_Parametros()
                            DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "NomeGerencial", "REL. GERENCIAL", 7)
                            DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "AbreGerencial")
                        Else
                            frm_Principal.st_Status.Text = "Aguarde... Abrindo Comprovante de Crédito ou Débito."
                            frm_Principal.lbl_Produto.Text = "Aguarde... Abrindo Comprovante de Crédito ou Débito."
                            Application.DoEvents()

                            FiscNet_Limpa_Parametros()

                            DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "Valor", TransacaoTEF.Valor, 6) 'Se vier Zero será solicitado manual
                            DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "NomeMeioPagamento", TransacaoTEF.FormaPagamento, 7)
                            ' The linked coupon number goes to the printer exactly as held in
                            ' CupomVinculado.
                            DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "COO", TransacaoTEF.CupomVinculado, 9)
                            DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "AbreCreditoDebito")
                        End If

                        ' One check and one log label serve both open commands. The False argument
                        ' is passed through as given.
                        If Not FiscNet_Verifica_iRetorno_Impressora("Imprimir TEF - DLLG2_ExecutaComando: AbreGerencial / ", False) Then
                            Return False
                        End If

                        For x As Integer = 1 To 2
                            For y As Integer = 0 To TransacaoTEF.LinhasComprovante.Count - 1
                                frm_Principal.st_Status.Text = "Aguarde... Imprimindo Comprovante de Crédito ou Débito."
                                frm_Principal.lbl_Produto.Text = "Aguarde... Imprimindo Comprovante de Crédito ou Débito."
                                Application.DoEvents()

                                ' Parameters are cleared for every line, so each ImprimeTexto
                                ' carries only the current line's TextoLivre.
                                FiscNet_Limpa_Parametros()
                                ' The line is sent as held, with no line break added or removed.
                                DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "TextoLivre", TransacaoTEF.LinhasComprovante.Item(y), 7)
                                DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "ImprimeTexto")

                                ' Returning here sends no EncerraDocumento for the open document.
                                If Not FiscNet_Verifica_iRetorno_Impressora("Imprimir TEF - DLLG2_ExecutaComando: ImprimeTexto", False) Then
                                    Return False
                                End If

                                Application.DoEvents()
                            Next
                        Next

                        If TransacaoTEF.CupomVinculado = "" Then
                            frm_Principal.st_Status.Text = "Aguarde... Fechando Relatório Gerencial."
                            frm_Principal.lbl_Produto.Text = "Aguarde... Fechando Relatório Gerencial."
                            Application.DoEvents()

                            FiscNet_Limpa_Parametros()
                            ' Both branches end with the same EncerraDocumento command.
                            DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "EncerraDocumento")
                        Else
                            frm_Principal.st_Status.Text = "Aguarde... Fechando Comprovante de Crédito ou Débito."
                            frm_Principal.lbl_Produto.Text = "Aguarde... Fechando Comprovante de Crédito ou Débito."
                            Application.DoEvents()

                            DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "EncerraDocumento")
                        End If

                        ' The result of EncerraDocumento decides the function's outcome for these
                        ' models.
                        If Not FiscNet_Verifica_iRetorno_Impressora("Imprimir TEF - DLLG2_ExecutaComando: EncerraDocumento", False) Then
                            Return False
                        End If

                    ' Every driver call in this branch treats 0 as success, unlike the 1 used by
                    ' the other numeric branches.
                    Case ModeloImpressora.Epson 'EPSON

                        If TransacaoTEF.CupomVinculado = "" Or TransacaoTEF.Header = "CNC" Then
                            frm_Principal.st_Status.Text = "Aguarde... Abrindo Relatório Gerencial."
                            frm_Principal.lbl_Produto.Text = "Aguarde... Abrindo Relatório Gerencial."
                            Application.DoEvents()

                            ' The report is opened with the fixed text "1".
                            Dim Parametro As String = "1"

                            Variaveis.iRetorno = EPSON_NaoFiscal_Abrir_Relatorio_Gerencial(Parametro)
                        Else

                            frm_Principal.st_Status.Text = "Aguarde... Abrindo Comprovante de Crédito ou Débito."
                            frm_Principal.lbl_Produto.Text = "Aguarde... Abrindo Comprovante de Crédito ou Débito."
                            Application.DoEvents()

                            Dim Parametro0 As String = TransacaoTEF.FormaPagamento
                            ' Valor is passed as a String, in whatever text form the transaction
                            ' holds.
                            Dim Parametro1 As String = TransacaoTEF.Valor
                            Dim Parametro2 As Integer = 2
                            ' A blank or all-space QuantidadeParcelas becomes "1"; for example, "
                            ' " trims to "" and sends "1", while "3" is sent as "3". IIf evaluates
                            ' both arguments, which is harmless here because both are plain
                            ' values.
                            Dim Parametro3 As String = IIf(Trim(TransacaoTEF.QuantidadeParcelas) = "", "1", TransacaoTEF.QuantidadeParcelas)

                            Variaveis.iRetorno = EPSON_NaoFiscal_Abrir_CCD(Parametro0, Parametro1, Parametro2, Parametro3)
                        End If

                        ' A nonzero result from either open call ends printing before any line is
                        ' sent.
                        If Variaveis.iRetorno <> 0 Then
                            Return False
                        End If

                        For x As Integer = 1 To 2
                            For y As Integer = 0 To TransacaoTEF.LinhasComprovante.Count - 1
                                frm_Principal.st_Status.Text = "Aguarde... Imprimindo Comprovante de Crédito ou Débito."
                                frm_Principal.lbl_Produto.Text = "Aguarde... Imprimindo Comprovante de Crédito ou Débito."
                                Application.DoEvents()

                                ' Replace removes every CR+LF pair inside the line; for example,
                                ' "TOTAL" & vbNewLine becomes "TOTAL". A lone CR or LF is left in
                                ' place.
                                Dim Linha As String = Replace(TransacaoTEF.LinhasComprovante.Item(y), vbNewLine, "")

                                ' Each stripped line is sent as a separate print call.
                                Variaveis.iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Linha)

                                If Variaveis.iRetorno <> 0 Then
                                    Return False
                                End If

                                Application.DoEvents()
                            Next
                        Next

                        ' The close choice follows CupomVinculado alone. Both close calls are
                        ' passed True.
                        If TransacaoTEF.CupomVinculado = "" Then
                            frm_Principal.st_Status.Text = "Aguarde... Fechando Relatório Gerencial."
                            frm_Principal.lbl_Produto.Text = "Aguarde... Fechando Relatório Gerencial."
                            Application.DoEvents()

                            Variaveis.iRetorno = EPSON_NaoFiscal_Fechar_Relatorio_Gerencial(True)
                        Else
                            frm_Principal.st_Status.Text = "Aguarde... Fechando Comprovante de Crédito ou Débito."
                            frm_Principal.lbl_Produto.Text = "Aguarde... Fechando Comprovante de Crédito ou Débito."
                            Application.DoEvents()

                            Variaveis.iRetorno = EPSON_NaoFiscal_Fechar_CCD(True)
                        End If

                        ' The close result is the final check before Return True.
                        If Variaveis.iRetorno <> 0 Then
                            Return False
                        End If

                    ' This branch expects 1 for success from each call.
                    Case ModeloImpressora.ElginX5 'ELGIN antigas

                        If TransacaoTEF.CupomVinculado = "" Or TransacaoTEF.Header = "CNC" Then
                            frm_Principal.st_Status.Text = "Aguarde... Abrindo Relatório Gerencial."
                            frm_Principal.lbl_Produto.Text = "Aguarde... Abrindo Relatório Gerencial."
                            Application.DoEvents()

                            Variaveis.iRetorno = Elgin_AbreRelatorioGerencial()
                        Else

                            frm_Principal.st_Status.Text = "Aguarde... Abrindo Comprovante de Crédito ou Débito."
                            frm_Principal.lbl_Produto.Text = "Aguarde... Abrindo Comprovante de Crédito ou Débito."
                            Application.DoEvents()

                            ' The voucher is opened with empty bank, agency and account fields.
                            ' The payment name, value and linked coupon come straight from the
                            ' transaction.
                            Dim nomeDoMeioDePagamento As String = TransacaoTEF.FormaPagamento
                            Dim valor As String = TransacaoTEF.Valor
                            Dim numeroDoCupomVinculado As String = TransacaoTEF.CupomVinculado
                            Dim nomeDoBanco As String = ""
                            Dim numeroDaAgencia As String = ""
                            Dim numeroDaConta As String = ""

                            Variaveis.iRetorno = Elgin_AbreComprovanteNaoFiscalVinculadoMFD(nomeDoMeioDePagamento, valor, numeroDoCupomVinculado, nomeDoBanco, numeroDaAgencia, numeroDaConta)
                        End If

                        ' This check covers whichever of the two open calls ran.
                        If Variaveis.iRetorno <> 1 Then
                            Return False
                        End If

                        For x As Integer = 1 To 2
                            For y As Integer = 0 To TransacaoTEF.LinhasComprovante.Count - 1
                                frm_Principal.st_Status.Text = "Aguarde... Imprimindo Comprovante de Crédito ou Débito."
                                frm_Principal.lbl_Produto.Text = "Aguarde... Imprimindo Comprovante de Crédito ou Débito."
                                Application.DoEvents()

                                ' Lines are sent without adding or removing line breaks.
                                Dim msgDigitada As String = TransacaoTEF.LinhasComprovante.Item(y)
                                Variaveis.iRetorno = Elgin_UsaComprovanteNaoFiscalVinculado(msgDigitada)

                                ' A failed line stops the loop, and no close call is made.
                                If Variaveis.iRetorno <> 1 Then
                                    Return False
                                End If

                                Application.DoEvents()
                            Next
                        Next

                        ' Elgin_FechaRelatorioGerencial is called without parentheses, which
                        ' Visual Basic allows for a function with no arguments.
                        If TransacaoTEF.CupomVinculado = "" Then
                            frm_Principal.st_Status.Text = "Aguarde... Fechando Relatório Gerencial."
                            frm_Principal.lbl_Produto.Text = "Aguarde... Fechando Relatório Gerencial."
                            Application.DoEvents()

                            Variaveis.iRetorno = Elgin_FechaRelatorioGerencial

                            frm_Principal.st_Status.Text = "Aguarde... Fechando Comprovante de Crédito ou Débito."
                            frm_Principal.lbl_Produto.Text = "Aguarde... Fechando Comprovante de Crédito ou Débito."
                            Application.DoEvents()

                        Else
                            Variaveis.iRetorno = Elgin_FechaComprovanteNaoFiscalVinculado
                        End If

                        ' The close result is the last value checked for this model.
                        If Variaveis.iRetorno <> 1 Then
                            Return False
                        End If

                    ' This branch follows the same open, print and close order as
                    ' ModeloImpressora.ElginX5, through the ECF_ functions, and also expects 1 for
                    ' success.
                    Case ModeloImpressora.Sweda

                        If TransacaoTEF.CupomVinculado = "" Or TransacaoTEF.Header = "CNC" Then
                            frm_Principal.st_Status.Text = "Aguarde... Abrindo Relatório Gerencial."
                            frm_Principal.lbl_Produto.Text = "Aguarde... Abrindo Relatório Gerencial."
                            Application.DoEvents()

                            Variaveis.iRetorno = ECF_AbreRelatorioGerencial() 'Gerencial
                        Else

                            frm_Principal.st_Status.Text = "Aguarde... Abrindo Comprovante de Crédito ou Débito."
                            frm_Principal.lbl_Produto.Text = "Aguarde... Abrindo Comprovante de Crédito ou Débito."
                            Application.DoEvents()

                            Dim nomeDoMeioDePagamento As String = TransacaoTEF.FormaPagamento
                            Dim valor As String = TransacaoTEF.Valor
                            Dim cupom As String = TransacaoTEF.CupomVinculado
                            Dim codigoBanco As String = ""
                            Dim numeroAgencia As String = ""
                            Dim numeroConta As String = ""

                            ' As in the branch above, the bank, agency and account arguments are
                            ' empty strings.
                            Variaveis.iRetorno = ECF_AbreComprovanteNaoFiscalVinculadoMFD(nomeDoMeioDePagamento, valor, cupom, codigoBanco, numeroAgencia, numeroConta)
                        End If

                        If Variaveis.iRetorno <> 1 Then
                            Return False
                        End If

                        For x As Integer = 1 To 2
                            For y As Integer = 0 To TransacaoTEF.LinhasComprovante.Count - 1
                                frm_Principal.st_Status.Text = "Aguarde... Imprimindo Comprovante de Crédito ou Débito."
                                frm_Principal.lbl_Produto.Text = "Aguarde... Imprimindo Comprovante de Crédito ou Débito."
                                Application.DoEvents()

                                ' Each line is passed unchanged to
                                ' ECF_UsaComprovanteNaoFiscalVinculado.
                                Dim texto As String = TransacaoTEF.LinhasComprovante.Item(y)

                                Variaveis.iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(texto)

                                ' A nonzero-one result aborts both loops at once.
                                If Variaveis.iRetorno <> 1 Then
                                    Return False
                                End If

                                Application.DoEvents()
                            Next
                        Next

                        ' The close call again depends on CupomVinculado alone.
                        If TransacaoTEF.CupomVinculado = "" Then
                            frm_Principal.st_Status.Text = "Aguarde... Fechando Relatório Gerencial."
                            frm_Principal.lbl_Produto.Text = "Aguarde... Fechando Relatório Gerencial."
                            Application.DoEvents()

                            Variaveis.iRetorno = ECF_FechaRelatorioGerencial
                        Else
                            frm_Principal.st_Status.Text = "Aguarde... Fechando Comprovante de Crédito ou Débito."
                            frm_Principal.lbl_Produto.Text = "Aguarde... Fechando Comprovante de Crédito ou Débito."
                            Application.DoEvents()

                            Variaveis.iRetorno = ECF_FechaComprovanteNaoFiscalVinculado()
                        End If

                        ' The close result is the last check before the Select ends.
                        If Variaveis.iRetorno <> 1 Then
                            Return False
                        End If


                End Select

                ' This is reached after a branch passes all its checks, or directly when no Case
                ' matched.
                Return True

            Catch ex As Exception
                ' Any exception raised while printing, including one caused by TransacaoTEF being
                ' Nothing, is recorded in the error history and ends here as False. No dialog is
                ' shown: the callers hold the keyboard locked until their own retry prompt.
                Call Gravar_Historico_Erros(ex.Message & vbNewLine & "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, "")
                Return False
            End Try

        Catch ex As System.Exception
            ' The inner Catch handles every Exception, so this block only runs if
            ' Gravar_Historico_Erros itself throws. The function then ends without a Return, which
            ' yields the Boolean default of False.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Function
End Class

''' <summary>
''' Registers a new payment-method name on the fiscal printer selected by
''' Variaveis.Codigo_Modelo_Impressora, handing the confirmation click to the driver module for that
''' model. On load the form warns about a 15-character limit and enables the X_Tef checkbox for
''' models 1, 4, 5, 6 and 8, and the click handler reads that checkbox to pass a flag to the drivers
''' that take one. Variaveis.iRetorno carries each driver's return value to the check that follows
''' it. Progress and results go to frm_ECF_Teste.st_Status and to message boxes. The focus and key
''' handlers route highlighting through ComFocus and SemFocus and turn Enter into Tab.
''' </summary>
Public Class frm_Programa_Forma_Pagamento

    Private ImpressoraECF As Pririro.Fiscal.ECF.ImpressoraFiscal

#Region " primeira aba"

    ''' <summary>
    ''' Registers the typed name in the printer for the model in Variaveis.Codigo_Modelo_Impressora.
    ''' Each failing branch shows its message and exits before the success message. Only
    ''' PririroException is caught here, so exceptions from the other drivers pass out of this
    ''' handler.
    ''' </summary>
    Private Sub btn_Confirmar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Confirmar.Click
        Try
            ' Set before validation, so an empty name leaves this waiting text in the status bar
            ' when the handler exits.
            frm_ECF_Teste.st_Status.Text = "Aguarde... Cadastrando Nova Forma De Pagamento"

            ' Trim makes a name made only of spaces count as empty, and nothing reaches the
            ' printer in that case.
            If Trim(txt_Forma_Pagamento.Text) = "" Then
                MsgBox("Nome Da Forma da Pagamento Deve Ser Informada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            Else

                    Select Case Variaveis.Codigo_Modelo_Impressora
                        Case 1
                            ' The second argument is the string "1" when the checkbox is ticked
                            ' and "0" otherwise; model 10 below makes the same call.
                            If X_Tef.Checked = True Then
                                Variaveis.iRetorno = Pririro_ECF.Pririro_FI_ProgramaFormaPagamentoMFD(txt_Forma_Pagamento.Text, "1")
                            Else
                                Variaveis.iRetorno = Pririro_ECF.Pririro_FI_ProgramaFormaPagamentoMFD(txt_Forma_Pagamento.Text, "0")

                            End If
                            ' The check receives only a descriptive label, not iRetorno. Only this
                            ' failure path disposes the form; the other models' failure paths
                            ' leave it open.
                            If Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Programa Forma De Pagamento - Pririro_FI_ProgramaFormaPagamentoMFD") = False Then
                                MsgBox("Forma De Pagamento Não Cadastrada!", MsgBoxStyle.Information, My.Application.Info.Title)
                                frm_ECF_Teste.st_Status.Text = "Forma De Pagamento Não Cadastrada!"
                                Me.Dispose()
                                Exit Sub
                            End If
                        Case 2
                            MsgBox("Modelo de impressora não configurado.", MsgBoxStyle.Exclamation, My.Application.Info.Title) : Exit Sub
                        Case 3
                            ' Registers the name under the "FPGTO" key. A return of 1 skips the
                            ' check; any other value goes to DarumaFramework_Mostrar_Retorno_ECF,
                            ' and only a False from it aborts.
                            Variaveis.iRetorno = Daruma_ECF_FrameWork.confCadastrarPadrao_ECF_Daruma("FPGTO", txt_Forma_Pagamento.Text)
                            If Variaveis.iRetorno <> 1 Then
                                If Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno) = False Then
                                    MsgBox("Forma De Pagamento Não Cadastrada!", MsgBoxStyle.Information, My.Application.Info.Title)
                                    frm_ECF_Teste.st_Status.Text = "Forma De Pagamento Não Cadastrada!"
                                    Exit Sub
                                End If
                            End If
                        Case 4, 8  ''''Classes Fiscnet modelo I e Bartira que usam a DLL G2
                            ' Runs before any parameter is added. Then the optional
                            ' PermiteVinculado flag and the name are queued, and
                            ' DefineMeioPagamento executes them. Variaveis.iRetorno_FiscNet is
                            ' converted with CInt and passed as the first argument of each G2
                            ' call.
                            Urano_ECF.FiscNet_Limpa_Parametros()

                            If X_Tef.Checked = True Then
                                Urano_ECF.DLLG2_AdicionaParam(CInt(Variaveis.iRetorno_FiscNet), "PermiteVinculado", "True", 9)
                            End If

                            Urano_ECF.DLLG2_AdicionaParam(CInt(Variaveis.iRetorno_FiscNet), "NomeMeioPagamento", txt_Forma_Pagamento.Text, TIPO_PARAMETRO.ACBrStr)
                            Urano_ECF.DLLG2_ExecutaComando(CInt(Variaveis.iRetorno_FiscNet), "DefineMeioPagamento")

                            ' The G2 calls' results are not stored, so the outcome here is judged
                            ' only through this check.
                            If Urano_ECF.FiscNet_Verifica_iRetorno_Impressora("Programa Forma De Pagamento - DLLG2_ExecutaComando: DefineMeioPagamento", True) = False Then
                                MsgBox("Forma De Pagamento Não Cadastrada!", MsgBoxStyle.Information, My.Application.Info.Title)
                                frm_ECF_Teste.st_Status.Text = "Forma De Pagamento Não Cadastrada!"
                                Exit Sub
                            End If
                        Case 5  'EPSON
                            If X_Tef.Checked = True Then
                                ' The Epson branch alone also takes the number from txt_NrFrPagto,
                                ' and Mid cuts the name to 15 characters: "Cartao de Credito XY"
                                ' becomes "Cartao de Credi".
                                Variaveis.iRetorno = Epson_ECF.EPSON_Config_Forma_Pagamento(True, txt_NrFrPagto.Text, Mid(txt_Forma_Pagamento.Text, 1, 15))
                            Else
                                Variaveis.iRetorno = Epson_ECF.EPSON_Config_Forma_Pagamento(False, txt_NrFrPagto.Text, Mid(txt_Forma_Pagamento.Text, 1, 15))
                            End If

                            ' A return of 0 skips the check; any other value is handed to the
                            ' Epson verifier, and only its False aborts.
                            If Variaveis.iRetorno <> 0 Then
                                If Epson_ECF.Epson_Verifica_iRetorno_Impressora("Programa Forma De Pagamento - EPSON_Config_Forma_Pagamento") = False Then
                                    MsgBox("Forma De Pagamento Não Cadastrada!", MsgBoxStyle.Information, My.Application.Info.Title)
                                    frm_ECF_Teste.st_Status.Text = "Forma De Pagamento Não Cadastrada!"
                                    Exit Sub
                                End If
                            End If
                        Case 6  'Contudo classe 70 pode acusar erro pois foi escrito tb para função com 4 parametros

                            If X_Tef.Checked = True Then
                                Variaveis.iRetorno = Elgin_ECF.Elgin_ProgramaFormaPagamentoMFD(txt_Forma_Pagamento.Text, "1")
                            Else
                                Variaveis.iRetorno = Elgin_ECF.Elgin_ProgramaFormaPagamentoMFD(txt_Forma_Pagamento.Text, "0")
                            End If

                            If Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Programa Forma De Pagamento - Elgin_ProgramaFormaPagamentoMFD") = False Then
                                MsgBox("Forma De Pagamento Não Cadastrada!", MsgBoxStyle.Information, My.Application.Info.Title)
                                frm_ECF_Teste.st_Status.Text = "Forma De Pagamento Não Cadastrada!"
                                Exit Sub
                            End If
                        Case 7 'SWEDA

                            ' No TEF flag is passed for this model, whatever the checkbox shows.
                            Variaveis.iRetorno = ECF_ECF.ECF_ProgramaFormasPagamento(txt_Forma_Pagamento.Text)

                            If ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Programa Forma De Pagamento - ECF_ProgramaFormasPagamento") = False Then
                                ' On failure the status query runs before the message box is
                                ' shown.
                                ECF_ECF.Sweda_Verifica_ST("ECF_ProgramaFormasPagamento")
                                MsgBox("Forma De Pagamento Não Cadastrada!", MsgBoxStyle.Information, My.Application.Info.Title)
                                frm_ECF_Teste.st_Status.Text = "Forma De Pagamento Não Cadastrada!"
                                Exit Sub
                            End If
                        Case 10
                            If X_Tef.Checked = True Then
                                Variaveis.iRetorno = Pririro_ECF.Pririro_FI_ProgramaFormaPagamentoMFD(txt_Forma_Pagamento.Text, "1")
                            Else
                                Variaveis.iRetorno = Pririro_ECF.Pririro_FI_ProgramaFormaPagamentoMFD(txt_Forma_Pagamento.Text, "0")
                            End If
                            If Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Programa Forma De Pagamento - Pririro_FI_ProgramaFormaPagamentoMFD") = False Then
                                MsgBox("Forma De Pagamento Não Cadastrada!", MsgBoxStyle.Information, My.Application.Info.Title)
                                frm_ECF_Teste.st_Status.Text = "Forma De Pagamento Não Cadastrada!"
                                Exit Sub
                            End If
                        Case 11
                            ' Like model 2 and Case Else, this exits without calling any driver,
                            ' so no success message appears.
                            MsgBox("Modelo de impressora não configurado.", MsgBoxStyle.Exclamation, My.Application.Info.Title) : Exit Sub
                        Case Else
                            MsgBox("Modelo de impressora não configurado.", MsgBoxStyle.Exclamation, My.Application.Info.Title) : Exit Sub
                    End Select
            End If

            ' Reached only when the chosen branch did not exit. MsgBox is modal, so "Pronto."
            ' replaces the success status only after the user closes the box.
            frm_ECF_Teste.st_Status.Text = "Nova Forma De Pagamento Cadastrada Com Sucesso"
            MsgBox("Nova Forma De Pagamento Cadastrada Com Sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)
            frm_ECF_Teste.st_Status.Text = "Pronto."
        Catch ex As Pririro.PririroException
            ' GetCurrentMethod yields this handler's name, so the reported text is the exception
            ' message followed by btn_Confirmar_Click.
            Trata_Erros(ex.Message() + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        ' Closes and releases the form without any printer call.
        Me.Dispose()
    End Sub

    Private Sub txt_Forma_Pagamento_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Forma_Pagamento.GotFocus
        ' Shows the hint for this field; the LostFocus handler passes SemFocus the same value 1.
        ComFocus(txt_Forma_Pagamento, "Nome Da Forma De Pagamento.", 1)
    End Sub

    Private Sub txt_Forma_Pagamento_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Forma_Pagamento.LostFocus
        SemFocus(txt_Forma_Pagamento, 1)
    End Sub

    Private Sub txt_Forma_Pagamento_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Forma_Pagamento.KeyPress
        ' Enter is swapped for a synthesized Tab so focus moves on to the next control.
        If e.KeyChar = ControlChars.Cr Then
            Windows.Forms.SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub txt_NrFrPagto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrFrPagto.GotFocus
        ComFocus(txt_NrFrPagto, "Número Da Forma De Pagamento.", 1)
    End Sub

    Private Sub txt_NrFrPagto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrFrPagto.LostFocus
        SemFocus(txt_NrFrPagto, 1)
    End Sub

    Private Sub txt_NrFrPagto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrFrPagto.KeyPress
        ' The typed character is replaced by the character for the code Numeros returns, before
        ' the Enter test below sees it.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar))) 'Faz o tratamento dos inteiros
        If e.KeyChar = ControlChars.Cr Then
            Windows.Forms.SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub frm_Programa_Forma_Pagamento_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Handles keys reaching the form itself; any exception is reported through Trata_Erros
            ' instead of escaping the event.
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message() + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

#End Region

    Private Sub frm_Programa_Forma_Pagamento_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Shown during Load, before the form appears; only the Epson branch enforces the limit, by
        ' truncating.
        MsgBox("A(S) DESCRIÇÃO(ÕES) DA(S) FORMA(S) DE PAGAMENTO(S) PODE(RÃO) SER DE NO MÁXIMO 15 CARACTERES!", MsgBoxStyle.Information, My.Application.Info.Title)
        frm_ECF_Teste.st_Status.Text = "A DESCRIÇÃO DA FORMA DE PAGAMENTO PODEM TER NO MÁXIMO 15 CARACTERES!"

        Libera_Memoria()

        ' The checkbox is enabled only for the models listed here and disabled for every other
        ' code.
        Select Case Variaveis.Codigo_Modelo_Impressora

            Case 1
                X_Tef.Enabled = True
            Case 4, 8  ''''Classes Fiscnet modelo I e Bartira que usam a DLL G2
                X_Tef.Enabled = True
            Case 5  'EPSON
                X_Tef.Enabled = True
            Case 6  'Contudo classe 70 pode acusar erro pois foi escrito tb para função com 4 parametros
                X_Tef.Enabled = True
            Case Else
                X_Tef.Enabled = False

        End Select

    End Sub
End Class

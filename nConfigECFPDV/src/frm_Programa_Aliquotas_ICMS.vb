' Lets the operator program one tax rate percentage into the fiscal printer whose model code is
' held in Variaveis.Codigo_Modelo_Impressora. The text box is filtered on key press and normalised
' on validation. The confirm handler then checks the value and dispatches on the model code to the
' matching driver call, sending the rate in that driver's format with a flag for ICMS or ISSQN
' taken from the X_ICMS check box. Each driver's return code lands in the shared
' Variaveis.iRetorno and goes to that driver's checking routine. Load runs per-model setup keyed
' on the same code, so the code has to be set before the form opens.
Imports Pririro.Fiscal.ECF
Imports Pririro.Fiscal

Public Class frm_Programa_Aliquotas_ICMS
    ''' <summary>
    ''' Built only in Load, and only for model code 1; stays Nothing for every other model.
    ''' </summary>
    Private ImpressoraECF As Pririro.Fiscal.ECF.ImpressoraFiscal

    ''' <summary>
    ''' Called from Validating; replaces non-numeric text with 0, then reformats it with the
    ''' Standard named format, showing progress on frm_ECF_Teste's status bar.
    ''' </summary>
    Private Sub Formata_Campos()
        Try
            frm_ECF_Teste.st_Status.Text = "Aguarde... Formatando Campos."
            'formatação de campos
            If IsNumeric(txt_PrAliquota.Text) = False Then
                txt_PrAliquota.Text = 0
            End If
            txt_PrAliquota.Text = Format(txt_PrAliquota.Text, "Standard")
            frm_ECF_Teste.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub
    ''' <summary>
    ''' Validates the rate, then runs exactly one driver branch; any branch that reaches Exit Sub
    ''' skips the success message, so that message shows only after the chosen call passed its
    ''' checks.
    ''' </summary>
    Private Sub btn_Confirmar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Confirmar.Click
        Try
            If IsNumeric(txt_PrAliquota.Text) = False Then
                MsgBox("Alíquota de ICMS deve ser Informada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' The text is converted and compared numerically, so any value above 99 is rejected
            ' here.
            If txt_PrAliquota.Text > 99 Then
                MsgBox("Alíquota de ICMS não pode ser Maior que 99.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            Select Case Variaveis.Codigo_Modelo_Impressora
                Case 1

                    If X_ICMS.Checked = True Then
                        ' The fixed format gives at least two integer and two decimal digits; with
                        ' a comma decimal separator, 7 becomes "07,00" and then "0700", and 18.5
                        ' becomes "1850". The second argument 0 selects ICMS and 1 selects ISSQN;
                        ' a return of 1 means success.
                        Dim PrAliquota As String = Replace(Format(CDbl(txt_PrAliquota.Text), "##00.00"), ",", "")
                        Variaveis.iRetorno = Pririro_FI_ProgramaAliquota(PrAliquota, 0)
                        If Variaveis.iRetorno <> 1 Then
                            Pririro_Verifica_iRetorno_Impressora("Programa Aliquota ICMS - Pririro_FI_ProgramaAliquota")
                            Exit Sub
                        End If
                    Else
                        Dim PrAliquota As String = Replace(Format(CDbl(txt_PrAliquota.Text), "##00.00"), ",", "")
                        Variaveis.iRetorno = Pririro_FI_ProgramaAliquota(PrAliquota, 1)
                        If Variaveis.iRetorno <> 1 Then
                            Pririro_Verifica_iRetorno_Impressora("Programa Aliquota ISSQN - Pririro_FI_ProgramaAliquota")
                            Exit Sub
                        End If
                    End If
                Case 2
                    ' Model 2 has no driver call here, so it is rejected the same way as an
                    ' unknown code.
                    MsgBox("Modelo de impressora não configurado.", MsgBoxStyle.Exclamation, My.Application.Info.Title) : Exit Sub
                Case 3
                    If X_ICMS.Checked = True Then
                        Dim AcFormaPagamento As String = "ALIQUOTA"
                        ' Same four-digit rate text as model 1, sent under the "ALIQUOTA" key; the
                        ' ISSQN branch below prefixes it with "S", so 5 becomes "S0500" with a
                        ' comma separator.
                        Dim StFormaPagamento As String = Replace(Format(CDbl(txt_PrAliquota.Text), "##00.00"), ",", "")
                        Variaveis.iRetorno = confCadastrarPadrao_ECF_Daruma(AcFormaPagamento, StFormaPagamento)
                    Else
                        Dim AcFormaPagamento As String = "ALIQUOTA"
                        Dim StFormaPagamento As String = "S" & Replace(Format(CDbl(txt_PrAliquota.Text), "##00.00"), ",", "")
                        Variaveis.iRetorno = confCadastrarPadrao_ECF_Daruma(AcFormaPagamento, StFormaPagamento)
                    End If
                    If Variaveis.iRetorno <> 1 Then
                        If Variaveis.iRetorno <> 1 Then
                            ' A True result from the display routine lets flow continue to the
                            ' success message; False stops here.
                            If DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno) = False Then
                                Exit Sub
                            End If
                        End If
                    End If
                Case 4, 8
                    If X_ICMS.Checked = True Then
                        ' In both branches the parameter list is reset before the first parameter
                        ' is added. It is then filled with the ICMS flag and the percentage, and
                        ' only after that is the DefineAliquota command run.
                        FiscNet_Limpa_Parametros()
                        DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "AliquotaICMS", "True", TIPO_PARAMETRO.ACBrStr)
                    Else
                        FiscNet_Limpa_Parametros()
                        DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "AliquotaICMS", "False", TIPO_PARAMETRO.ACBrStr)
                    End If
                    ' The raw box text goes through untouched, typed as a double, unlike the fixed
                    ' four-digit strings the other models receive.
                    DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "PercentualAliquota", txt_PrAliquota.Text, TIPO_PARAMETRO.ACBrDbl)
                    DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "DefineAliquota")
                    If FiscNet_Verifica_iRetorno_Impressora("Alíquota ICMS - DLLG2_ExecutaComando", True) = False Then
                        Exit Sub
                    End If

                Case 5
                    If X_ICMS.Checked = True Then
                        ' Only the comma is stripped, without the fixed-width format, so "18,50"
                        ' becomes "1850" but "7" stays "7". Here the flag is inverted (False for
                        ' ICMS, True for ISSQN), and success is a return of 0, not 1.
                        Dim PrAliquota As String = Replace(txt_PrAliquota.Text, ",", "")
                        Variaveis.iRetorno = EPSON_Config_Aliquota(PrAliquota, False)
                    Else
                        Dim PrAliquota As String = Replace(txt_PrAliquota.Text, ",", "")
                        Variaveis.iRetorno = EPSON_Config_Aliquota(PrAliquota, True)
                    End If
                    If Variaveis.iRetorno <> 0 Then
                        If Epson_Verifica_iRetorno_Impressora("Alíquota ICMS - EPSON_Config_Aliquota") = False Then
                            Exit Sub
                        End If
                    End If

                Case 6
                    If X_ICMS.Checked = True Then
                        Dim PrAliquota As String = Replace(Format(CDbl(txt_PrAliquota.Text), "##00.00"), ",", "")
                        Variaveis.iRetorno = Elgin_ProgramaAliquota(PrAliquota, 0)
                    Else
                        Dim PrAliquota As String = Replace(Format(CDbl(txt_PrAliquota.Text), "##00.00"), ",", "")
                        Variaveis.iRetorno = Elgin_ProgramaAliquota(PrAliquota, 1)
                    End If
                    ' As with model 3, a True result from the checker lets flow reach the success
                    ' message.
                    If Variaveis.iRetorno <> 1 Then
                        If Elgin_Verifica_iRetorno_Impressora("Alíquota ICMS - Elgin_ProgramaAliquota") = False Then
                            Exit Sub
                        End If
                    End If

                Case 7

                    If X_ICMS.Checked = True Then
                        Dim PrAliquota As String = Replace(Format(CDbl(txt_PrAliquota.Text), "##00.00"), ",", "")
                        ' Same format and 0/1 flag as model 1; any return other than 1 goes to
                        ' this model's checker.
                        Variaveis.iRetorno = ECF_ProgramaAliquota(PrAliquota, 0)
                    Else
                        Dim PrAliquota As String = Replace(Format(CDbl(txt_PrAliquota.Text), "##00.00"), ",", "")
                        Variaveis.iRetorno = ECF_ProgramaAliquota(PrAliquota, 1)
                    End If
                    If Variaveis.iRetorno <> 1 Then
                        If Sweda_Verifica_iRetorno_Impressora("Alíquota ICMS - ECF_ProgramaAliquota") = False Then
                            Exit Sub
                        End If
                    End If


                ' Identical calls and error handling to model 1.
                Case 10
                    If X_ICMS.Checked = True Then
                        Dim PrAliquota As String = Replace(Format(CDbl(txt_PrAliquota.Text), "##00.00"), ",", "")
                        Variaveis.iRetorno = Pririro_FI_ProgramaAliquota(PrAliquota, 0)
                        If Variaveis.iRetorno <> 1 Then
                            Pririro_Verifica_iRetorno_Impressora("Programa Aliquota ICMS - Pririro_FI_ProgramaAliquota")
                            Exit Sub
                        End If
                    Else
                        Dim PrAliquota As String = Replace(Format(CDbl(txt_PrAliquota.Text), "##00.00"), ",", "")
                        Variaveis.iRetorno = Pririro_FI_ProgramaAliquota(PrAliquota, 1)
                        If Variaveis.iRetorno <> 1 Then
                            Pririro_Verifica_iRetorno_Impressora("Programa Aliquota ISSQN - Pririro_FI_ProgramaAliquota")
                            Exit Sub
                        End If
                    End If

                Case Else
                    MsgBox("Modelo de impressora não configurado.", MsgBoxStyle.Exclamation, My.Application.Info.Title) : Exit Sub
            End Select

            MsgBox("ALÍQUOTA PROGRAMADA COM SUCESSO!", MsgBoxStyle.Information, My.Application.Info.Title)

        Catch ex As Pririro.PririroException
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        ' Disposing closes the form without programming anything.
        Me.Dispose()
    End Sub

    Private Sub txt_NrFrPagto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_PrAliquota.GotFocus
        ' The hint text and mode 1 go to the shared ComFocus routine; LostFocus reverses it
        ' through SemFocus with the same mode.
        Call ComFocus(txt_PrAliquota, "Aliquota de ICMS.", 1)
    End Sub

    Private Sub txt_PrAliquota_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_PrAliquota.LostFocus
        Call SemFocus(txt_PrAliquota, 1)
    End Sub

    Private Sub txt_PrAliquota_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_PrAliquota.KeyPress
        ' NumerosD receives the key code and the box's current text and returns the code to keep,
        ' so the shared filter decides which characters reach the box. Enter is then turned into
        ' Tab to move focus onward.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
        If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Return) Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub txt_PrAliquota_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_PrAliquota.Validating
        ' Formatting is skipped when the box still holds the shared Variaveis.txt_DescCampo text,
        ' so that value is left as it is.
        If txt_PrAliquota.Text = Variaveis.txt_DescCampo Then
            Exit Sub
        Else
            Call Formata_Campos()
        End If
    End Sub

    Private Sub frm_Programa_Aliquotas_ICMS_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' The key is passed to the shared Enter_Tab routine for form-wide Enter navigation.
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub frm_Programa_Aliquotas_ICMS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Uses the same codes as the confirm handler. Model 1 builds the printer object and model
        ' 10 calls Libera_Memoria. The other listed codes do nothing, including 9 and 11, which
        ' the confirm handler rejects.
        Select Case Variaveis.Codigo_Modelo_Impressora
            Case 1
                ImpressoraECF = Pririro.Fiscal.ECF.ImpressoraFiscal.Construir
            Case 2
            Case 3
            Case 4, 8
            Case 5
            Case 6
            Case 7
            Case 9
            Case 10
                Libera_Memoria()
            Case 11
        End Select

    End Sub
End Class

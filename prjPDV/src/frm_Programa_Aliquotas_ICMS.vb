' Programs a tax rate into whichever fiscal printer model Codigo_Modelo_Impressora selects; the
' ICMS check box picks ICMS or the other rate type, which the Pririro messages call ISSQN. On
' Confirm, Formata_Campos first normalizes the text box, then the value is checked and passed to
' the library call for that model, each encoding the rate its own way. Each branch hands failed
' return codes to that model's own checker, and reaching the Fim label shows the success message.
' Text box events handle focus display, key filtering and reformatting when the field is left.
Imports Pririro.Fiscal.ECF
Imports Pririro.Fiscal

Public Class frm_Programa_Aliquotas_ICMS

    ''' <summary>
    ''' Normalizes txt_PrAliquota so later checks and conversions always see numeric text, updating
    ''' the main form's status bar before and after.
    ''' </summary>
    Private Sub Formata_Campos()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Formatando Campos."

            ' Empty or non-numeric input becomes 0, so a blank box continues as a zero rate rather
            ' than failing here.
            If Not IsNumeric(txt_PrAliquota.Text) = True Then txt_PrAliquota.Text = 0

            ' "Standard" gives two decimals in the current culture, e.g. "7" becomes "7,00" where
            ' the decimal separator is a comma.
            txt_PrAliquota.Text = Format(txt_PrAliquota.Text, "Standard")

            frm_Principal.st_Status.Text = "Pronto."

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click
        Try

            Formata_Campos()

            If Not IsNumeric(txt_PrAliquota.Text) = True Then
                MsgBox("Alíquota de ICMS deve ser Informada.", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' The text is converted to a number for the comparison, so "99,50" is rejected while
            ' "99,00" passes.
            If txt_PrAliquota.Text > 99 Then
                MsgBox("Alíquota de ICMS não pode ser Maior que 99.", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If

            Select Case Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro '----------------------------------------------------------------------------------------------

                    If X_ICMS.Checked = True Then
                        ' "##00.00" forces at least two integer digits and two decimals, and
                        ' removing the comma yields four digits, e.g. 7 becomes "07,00" and then
                        ' "0700". The second argument is 0 for ICMS and 1 otherwise.
                        Dim Param1 As String = Replace(Format(CDbl(txt_PrAliquota.Text), "##00.00"), ",", "")
                        iRetorno = Pririro_FI_ProgramaAliquota(Param1, 0)
                        ' A return of 1 is success; anything else goes to the Pririro checker.
                        If Not iRetorno = 1 Then Pririro_Verifica_iRetorno_Impressora("Programa Aliquota ICMS - Pririro_FI_ProgramaAliquota", False)
                    Else
                        Dim Param1 As String = Replace(Format(CDbl(txt_PrAliquota.Text), "##00.00"), ",", "")
                        iRetorno = Pririro_FI_ProgramaAliquota(Param1, 1)
                        If Not iRetorno = 1 Then Pririro_Verifica_iRetorno_Impressora("Programa Aliquota ISSQN - Pririro_FI_ProgramaAliquota", False)
                    End If

                Case ModeloImpressora.Daruma '----------------------------------------------------------------------------------------------

                    If X_ICMS.Checked = True Then
                        Dim NomeAliquota As String = "ALIQUOTA"
                        ' Daruma takes a type letter plus the four-digit rate, "T" for ICMS and
                        ' "S" otherwise, e.g. 18 becomes "T1800", registered under the name
                        ' "ALIQUOTA".
                        Dim TipoAliquota As String = "T" & Replace(Format(CDbl(txt_PrAliquota.Text), "##00.00"), ",", "")
                        iRetorno = confCadastrarPadrao_ECF_Daruma(NomeAliquota, TipoAliquota)
                    Else
                        Dim NomeAliquota As String = "ALIQUOTA"
                        Dim TipoAliquota As String = "S" & Replace(Format(CDbl(txt_PrAliquota.Text), "##00.00"), ",", "")
                        iRetorno = confCadastrarPadrao_ECF_Daruma(NomeAliquota, TipoAliquota)
                    End If
                    ' The method leaves without the success message only when the Daruma display
                    ' helper returns False.
                    If Not iRetorno = 1 Then If Not iRetorno = 1 Then If DarumaFramework_Mostrar_Retorno_ECF(iRetorno) = False Then Exit Sub

                ' Both models use the FiscNet command protocol. Parameters are cleared first so
                ' none from an earlier command are sent, then the tax type and percentage are
                ' added, and DefineAliquota runs with whatever was added.
                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet '-------------------------------------------------------------------------------------------

                    Dim Nome_do_Parametro As String
                    Dim Valor_do_Parametro As String

                    If X_ICMS.Checked = True Then '---------------------------------------------------------------

                        FiscNet_Limpa_Parametros()

                        Nome_do_Parametro = "AliquotaICMS"
                        Valor_do_Parametro = "True"
                        DLLG2_AdicionaParam(iRetorno_FiscNet, Nome_do_Parametro, Valor_do_Parametro, 9)

                    Else '----------------------------------------------------------------------------------------

                        FiscNet_Limpa_Parametros()

                        Nome_do_Parametro = "AliquotaICMS"
                        Valor_do_Parametro = "False"
                        DLLG2_AdicionaParam(iRetorno_FiscNet, Nome_do_Parametro, Valor_do_Parametro, 9)

                    End If

                    Nome_do_Parametro = "PercentualAliquota"
                    ' The rate goes as formatted by Formata_Campos, e.g. "18,00", not in the
                    ' four-digit form other models use.
                    DLLG2_AdicionaParam(iRetorno_FiscNet, Nome_do_Parametro, txt_PrAliquota.Text, 6)

                    Nome_do_Parametro = "DefineAliquota"
                    DLLG2_ExecutaComando(iRetorno_FiscNet, Nome_do_Parametro)

                    ' A failed check exits before the success message.
                    If Not FiscNet_Verifica_iRetorno_Impressora("Alíquota ICMS - DLLG2_ExecutaComando", True) = True Then
                        Exit Sub
                    End If

                Case ModeloImpressora.Epson '----------------------------------------------------------------------------------------------

                    ' Epson receives the text with commas removed but without the "##00.00"
                    ' padding, so "7,00" becomes "700". Its boolean argument is False for ICMS and
                    ' True otherwise.
                    If X_ICMS.Checked = True Then
                        Dim Valor_Aliquota As String
                        Valor_Aliquota = Replace(txt_PrAliquota.Text, ",", "")
                        iRetorno = EPSON_Config_Aliquota(Valor_Aliquota, False)
                    Else
                        Dim Valor_Aliquota As String
                        Valor_Aliquota = Replace(txt_PrAliquota.Text, ",", "")
                        iRetorno = EPSON_Config_Aliquota(Valor_Aliquota, True)
                    End If

                    ' A nonzero return is checked and exits only if the checker returns False.
                    ' Zero jumps straight to Fim.
                    If Not iRetorno = 0 Then
                        If Epson_Verifica_iRetorno_Impressora("Alíquota ICMS - EPSON_Config_Aliquota") = False Then Exit Sub
                    Else
                        GoTo Fim
                    End If

                Case ModeloImpressora.ElginX5 '----------------------------------------------------------------------------------------------

                    ' Uses the same four-digit encoding and 0/1 type argument as the Pririro
                    ' branch.
                    If X_ICMS.Checked = True Then
                        Dim Aliquota As String = Replace(Format(CDbl(txt_PrAliquota.Text), "##00.00"), ",", "")
                        iRetorno = Elgin_ProgramaAliquota(Aliquota, 0)
                    Else
                        Dim Aliquota As String = Replace(Format(CDbl(txt_PrAliquota.Text), "##00.00"), ",", "")
                        iRetorno = Elgin_ProgramaAliquota(Aliquota, 1)
                    End If
                    If Not iRetorno = 1 Then If Not Elgin_Verifica_iRetorno_Impressora("Alíquota ICMS - Elgin_ProgramaAliquota") Then Exit Sub

                Case ModeloImpressora.Sweda '----------------------------------------------------------------------------------------------

                    ' Uses the same encoding and type argument as the Pririro and Elgin branches.
                    If X_ICMS.Checked = True Then
                        Dim Aliquota As String = Replace(Format(CDbl(txt_PrAliquota.Text), "##00.00"), ",", "")
                        iRetorno = ECF_ProgramaAliquota(Aliquota, 0)
                    Else
                        Dim Aliquota As String = Replace(Format(CDbl(txt_PrAliquota.Text), "##00.00"), ",", "")
                        iRetorno = ECF_ProgramaAliquota(Aliquota, 1)
                    End If
                    If Not iRetorno = 1 Then If Not Sweda_Verifica_iRetorno_Impressora("Alíquota ICMS - ECF_ProgramaAliquota") Then Exit Sub

                ' Repeats the Pririro branch with the same library call and checker.
                Case ModeloImpressora.PririroUsb
                    If X_ICMS.Checked = True Then
                        Dim Aliquota As String = Replace(Format(CDbl(txt_PrAliquota.Text), "##00.00"), ",", "")
                        iRetorno = Pririro_FI_ProgramaAliquota(Aliquota, 0)
                        If Not iRetorno = 1 Then Pririro_Verifica_iRetorno_Impressora("Programa Aliquota ICMS - Pririro_FI_ProgramaAliquota", False)
                    Else
                        Dim Aliquota As String = Replace(Format(CDbl(txt_PrAliquota.Text), "##00.00"), ",", "")
                        iRetorno = Pririro_FI_ProgramaAliquota(Aliquota, 1)
                        If Not iRetorno = 1 Then Pririro_Verifica_iRetorno_Impressora("Programa Aliquota ISSQN - Pririro_FI_ProgramaAliquota", False)
                    End If

            End Select

' Reached by falling out of the Select or by the Epson GoTo. A model not listed in the Select also
' arrives here without any printer call.
Fim:
            MsgBox("ALÍQUOTA PROGRAMADA COM SUCESSO!", vbInformation, My.Application.Info.Title)
            Exit Sub

        Catch ex As Pririro.PririroException
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Me.Dispose()
    End Sub

    Private Sub txt_NrFrPagto_GotFocus(sender As Object, e As EventArgs) Handles txt_PrAliquota.GotFocus
        ' Passes the hint text and the value 1 to ComFocus when the rate box gains focus. SemFocus
        ' receives the same 1 when it loses focus.
        ComFocus(txt_PrAliquota, "Aliquota de ICMS.", 1)
    End Sub

    Private Sub txt_NrFrPagto_LostFocus(sender As Object, e As EventArgs) Handles txt_PrAliquota.LostFocus
        SemFocus(txt_PrAliquota, 1)
    End Sub

    Private Sub txt_NrFrPagto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_PrAliquota.KeyPress
        ' Daruma gets no key filtering. For every other model each key code is passed through
        ' NumerosD with the active control's current text, and the returned code replaces the
        ' typed key.
        Select Case Codigo_Modelo_Impressora
            Case ModeloImpressora.Daruma

            Case Else

                e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))

                ' If the key that comes back is Enter, a Tab is sent so focus moves to the next
                ' control.
                If e.KeyChar = Chr(13) Then
                    SendKeys.Send("{TAB}")
                End If

        End Select
    End Sub

    Private Sub txt_PrAliquota_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_PrAliquota.Validating
        ' Skips reformatting when the text equals txt_DescCampo.
        If Not txt_PrAliquota.Text = txt_DescCampo Then Formata_Campos()
    End Sub

    Private Sub frm_Programa_Aliquotas_ICMS_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Dim ImpressoraECF As ImpressoraFiscal

    Private Sub frm_Programa_Aliquotas_ICMS_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The ImpressoraFiscal instance is built once, each time the form loads.
        ImpressoraECF = ImpressoraFiscal.Construir()
    End Sub

End Class

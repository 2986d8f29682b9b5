''' <summary>
''' Registers a named, numbered non-fiscal totalizer on whichever fiscal printer model is
''' configured. The confirm handler checks the two text boxes. It then branches on
''' Variaveis.Codigo_Modelo_Impressora to call that brand's driver routine. On a failure code it
''' calls the brand's own check routine and exits before the success message. Load prepares the
''' ImpressoraECF object used by the Pririro branch, and the remaining handlers move focus with
''' Enter and filter the number field.
''' </summary>
Public Class frm_Programa_Totalizador_Nao_Fiscal

    ''' <summary>
    ''' Set in Load; if Construir fails there, this stays Nothing until confirming builds it again.
    ''' </summary>
    Private ImpressoraECF As Pririro.Fiscal.ECF.ImpressoraFiscal

    ''' <summary>
    ''' The name is checked before the number. Each failed check shows its message and leaves before
    ''' any printer call. The success message at the end is reached when the selected branch
    ''' finishes without Exit Sub, or when the model matches none of the Case values.
    ''' </summary>
    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click
        Try
            ' Somente Pririro rotina é passada para Class .DLL
            Select Case Trim(txt_Totalizador.Text) = String.Empty
                Case True
                    MsgBox("Nome Do Totalizador Deve Ser Informado!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
            End Select

            ' IsNumeric accepts any text that converts to a number, so values such as 40000 pass
            ' this check. In the Pririro branch, CShort then raises an OverflowException, and that
            ' exception is not a PririroException.
            Select Case IsNumeric(txt_NrTotalizador.Text)
                Case False
                    MsgBox("Número/Indíce Do Totalizador Deve Ser Informado!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
            End Select

            ' Each Case reads the number and name straight from the text boxes. Only the Pririro,
            ' Elgin, Sweda and Pririro FS calls receive both values.
            Select Case Variaveis.Codigo_Modelo_Impressora

                ' Success codes differ by brand: Daruma, Elgin, Sweda and Pririro FS return 1,
                ' and Epson returns 0. This branch checks no return code, so only a
                ' PririroException reaches the Catch below.
                Case ModeloImpressora.Pririro ' Pririro MP4200 TH FI Termica
                    ' Construir runs again here only if the attempt in Load left the field
                    ' Nothing. If it fails a second time, the error is reported and the handler
                    ' exits without programming anything.
                    If ImpressoraECF Is Nothing Then
                        Try
                            ImpressoraECF = Pririro.Fiscal.ECF.ImpressoraFiscal.Construir()
                        Catch ex As Exception
                            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
                            Exit Sub
                        End Try
                    End If
                    ' The index is converted to Short here, while the Pririro FS branch uses CInt
                    ' for the same text box.
                    ImpressoraECF.Inicializacao.ProgramarTotalizadorNaoFiscal(CShort(txt_NrTotalizador.Text), txt_Totalizador.Text)

                Case ModeloImpressora.Daruma  ' Daruma
                    ' Only the name is sent, under the key "TNF". The number typed in
                    ' txt_NrTotalizador has no effect on this branch.
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.confCadastrarPadrao_ECF_Daruma("TNF", txt_Totalizador.Text)
                    Select Case Variaveis.iRetorno
                        Case 1
                        Case Else
                            Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                            Exit Sub
                    End Select

                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                    ' The sequence here is clear, add parameters, execute, then verify. The result
                    ' of each step is kept in the shared Variaveis.iRetorno_FiscNet.
                    Urano_ECF.FiscNet_Limpa_Parametros()

                    Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "CodNaoFiscal", txt_NrTotalizador.Text, 4)

                    ' The same name text is sent as both DescricaoNaoFiscal and NomeNaoFiscal.
                    Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "DescricaoNaoFiscal", txt_Totalizador.Text, 7)
                    Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "NomeNaoFiscal", txt_Totalizador.Text, 7)
                    Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "TipoNaoFiscal", "True", 9)

                    Urano_ECF.DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "DefineNaoFiscal")
                    ' A False result from the check ends the handler before the success message.
                    If Urano_ECF.FiscNet_Verifica_iRetorno_Impressora("Totalizador Não Fiscal - DLLG2_ExecutaComando: DefineNaoFiscal", True) = False Then Exit Sub

                Case ModeloImpressora.Epson ' EPSON

                    ' The Epson call takes the name first and the number second, the reverse of
                    ' the Elgin and Sweda calls. The number is passed as raw text.
                    Variaveis.iRetorno = Epson_ECF.EPSON_Config_Totalizador_NaoFiscal(txt_Totalizador.Text, txt_NrTotalizador.Text)
                    Select Case Variaveis.iRetorno
                        Case 0
                        Case Else
                            Epson_ECF.Epson_Verifica_iRetorno_Impressora("Totalizador Não Fiscal - EPSON_Config_Totalizador_NaoFiscal")
                            Exit Sub
                    End Select

                Case ModeloImpressora.ElginX5 ' Elgin

                    Variaveis.iRetorno = Elgin_ECF.Elgin_NomeiaTotalizadorNaoSujeitoIcms(txt_NrTotalizador.Text, txt_Totalizador.Text)
                    Select Case Variaveis.iRetorno
                        Case 1
                        Case Else
                            Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Totalizador Não Fiscal - Elgin_NomeiaTotalizadorNaoSujeitoIcms")
                            Exit Sub
                    End Select


                Case ModeloImpressora.Sweda ' Sweda
                    Variaveis.iRetorno = ECF_ECF.ECF_NomeiaTotalizadorNaoSujeitoIcms(txt_NrTotalizador.Text, txt_Totalizador.Text)
                    Select Case Variaveis.iRetorno
                        Case 1
                        Case Else
                            ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Totalizador Não Fiscal - ECF_NomeiaTotalizadorNaoSujeitoIcms")
                            Exit Sub
                    End Select

                Case ModeloImpressora.PririroUsb ' Pririro FS - 600
                    ' The number is converted with CInt, so non-numeric text cannot arrive here
                    ' because of the IsNumeric check above.
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_NomeiaTotalizadorNaoSujeitoIcms(CInt(txt_NrTotalizador.Text), txt_Totalizador.Text)
                    Select Case Variaveis.iRetorno
                        Case 1
                        Case Else
                            Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Totalizador Não Fiscal - Pririro_FI_NomeiaTotalizadorNaoSujeitoIcms", False)
                            Exit Sub
                    End Select

            End Select

            MsgBox("Totalizador Cadastrado Com Sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)
        Catch ex As Pririro.PririroException
            ' Only PririroException is handled here; any other exception leaves this handler.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        ' Disposing the form closes it directly, with no printer call and nothing saved.
        Me.Dispose()
    End Sub

    Private Sub txt_Totalizador_GotFocus(sender As Object, e As EventArgs) Handles txt_Totalizador.GotFocus
        ComFocus(txt_Totalizador, "Nome do Totalizador.", 1)
    End Sub

    Private Sub txt_Totalizador_LostFocus(sender As Object, e As EventArgs) Handles txt_Totalizador.LostFocus
        SemFocus(txt_Totalizador, 1)
    End Sub

    Private Sub txt_Totalizador_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Totalizador.KeyPress
        Select Case e.KeyChar
            Case Chr(Keys.Enter)
                SendKeys.Send("{TAB}")
        End Select
    End Sub

    Private Sub txt_NrTotalizador_GotFocus(sender As Object, e As EventArgs) Handles txt_NrTotalizador.GotFocus
        ComFocus(txt_NrTotalizador, "Número/Indíce Totalizador.", 1)
    End Sub

    Private Sub txt_NrTotalizador_LostFocus(sender As Object, e As EventArgs) Handles txt_NrTotalizador.LostFocus
        SemFocus(txt_NrTotalizador, 1)
    End Sub

    Private Sub txt_NrTotalizador_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrTotalizador.KeyPress
        ' Each typed character goes through Numeros by its character code, and the result replaces
        ' the key before the Enter test below.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
        Select Case e.KeyChar
            Case Chr(Keys.Enter)
                SendKeys.Send("{TAB}")
        End Select
    End Sub

    ''' <summary>
    ''' The form-level handler passes key presses to Enter_Tab. Any error it raises is reported
    ''' through Trata_Erros and is not thrown further.
    ''' </summary>
    Private Sub frm_Programa_Totalizador_Nao_Fiscal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Programa_Totalizador_Nao_Fiscal_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Construir runs on Load whatever printer model is configured. A failure is reported
            ' but does not stop the form from opening.
            ImpressoraECF = Pririro.Fiscal.ECF.ImpressoraFiscal.Construir()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

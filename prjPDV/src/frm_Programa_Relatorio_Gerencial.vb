' Registers a named management report on the fiscal printer. Confirm requires both text boxes to
' be non-blank. It then branches on the shared printer model code to call that vendor's
' registration routine with the report number and name, and shows a success message when the
' branch does not exit early. The key and focus handlers turn Enter into Tab and show or clear the
' field hints.
Imports Pririro
Imports Pririro.Fiscal.ECF

Public Class frm_Programa_Relatorio_Gerencial

    Dim ImpressoraECF As ImpressoraFiscal

    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click
        Try

            ' Trim makes a box holding only spaces count as empty. The number is checked first, so
            ' only one message shows per click.
            If Trim(txt_Numero_Relatorio.Text) = "" Then
                MsgBox("Número do Relatório deve ser informado.", vbExclamation, My.Application.Info.Title)
                Exit Sub
            ElseIf Trim(txt_Nome_Relatorio.Text) = "" Then
                MsgBox("Nome do Relatório deve ser informado.", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' A model value with no Case here makes no printer call and still reaches the success
            ' message, so each new model needs its own branch.
            Select Case Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro 'PRIRIRO
                    ' A return of 1 means success. Any other value is shown with its code, and the
                    ' method exits before the success message.
                    iRetorno = Pririro_FI_NomeiaRelatorioGerencialMFD(txt_Numero_Relatorio.Text, txt_Nome_Relatorio.Text)
                    If iRetorno <> 1 Then
                        MsgBox("Relatório Gerencial não Cadastrado! Erro - " & iRetorno, vbInformation, My.Application.Info.Title)
                        Exit Sub
                    End If

                Case ModeloImpressora.Daruma 'DARUMA

                    ' Daruma registers by name alone under the "RG" type, so the typed number is
                    ' not sent.
                    iRetorno = confCadastrarPadrao_ECF_Daruma("RG", txt_Nome_Relatorio.Text)
                    If iRetorno <> 1 Then
                        Call DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                    End If

                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet 'URANO
                    ' Clearing first keeps parameters from an earlier command out of
                    ' DefineGerencial. The parameters below pile up and are only sent when
                    ' ExecutaComando runs.
                    FiscNet_Limpa_Parametros()
                    DLLG2_AdicionaParam(iRetorno_FiscNet, "CodGerencial", txt_Numero_Relatorio.Text, 10)
                    DLLG2_AdicionaParam(iRetorno_FiscNet, "DescricaoGerencial", txt_Nome_Relatorio.Text, 7)
                    ' The report name goes out as both the description and the name.
                    DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeGerencial", txt_Nome_Relatorio.Text, 7)
                    DLLG2_ExecutaComando(iRetorno_FiscNet, "DefineGerencial")


                Case ModeloImpressora.Epson 'EPSON
                    ' Epson takes only the name. Its return value is stored but not tested before
                    ' the success message.
                    iRetorno = EPSON_Config_Relatorio_Gerencial(txt_Nome_Relatorio.Text)

                Case ModeloImpressora.ElginX5 'ELGIN
                    iRetorno = Elgin_NomeiaRelatorioGerencialMFD(txt_Numero_Relatorio.Text, txt_Nome_Relatorio.Text)
                    If iRetorno <> 1 Then
                        Call Elgin_Verifica_iRetorno_Impressora("Programa Relatório Gerencial - Elgin_NomeiaRelatorioGerencialMFD")
                        Exit Sub
                    End If

                Case ModeloImpressora.Sweda
                    ' Sweda also takes only the name. Any return other than 1 goes to the Sweda
                    ' error check, and the method exits.
                    iRetorno = ECF_ProgramaRelatoriosGerenciais(txt_Nome_Relatorio.Text)
                    If iRetorno <> 1 Then
                        Call Sweda_Verifica_iRetorno_Impressora("Programa Relatório Gerencial - ECF_ProgramaRelatoriosGerenciais")
                        Exit Sub
                    End If

                Case ModeloImpressora.PririroUsb 'VOX
                    ' VOX uses the Pririro call and the Pririro error check.
                    iRetorno = Pririro_FI_NomeiaRelatorioGerencialMFD(txt_Numero_Relatorio.Text, txt_Nome_Relatorio.Text)

                    If iRetorno <> 1 Then
                        Call Pririro_Verifica_iRetorno_Impressora("Programa Relatório Gerencial - Pririro_FI_NomeiaRelatorioGerencialMFD", False)
                        Exit Sub
                    End If
            End Select

            MsgBox("Relatório Gerencial Cadastrado com Sucesso!", vbInformation, My.Application.Info.Title)

        Catch ex As PririroException
            ' Only PririroException is caught here. Any other exception leaves the click handler
            ' uncaught.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Me.Dispose()
    End Sub

    Private Sub txt_Numero_Relatorio_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Numero_Relatorio.KeyPress
        ' Numeros receives each typed character's code and decides which character survives. The
        ' Enter test runs on the mapped value, so Numeros must pass code 13 for Enter to move
        ' focus.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
        If e.KeyChar = Chr(13) Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    ''' <summary>
    ''' Despite its name, this handler is wired to the report number box.
    ''' </summary>
    Private Sub txt_Forma_Pagamento_GotFocus(sender As Object, e As EventArgs) Handles txt_Numero_Relatorio.GotFocus
        Call ComFocus(txt_Numero_Relatorio, "Número do Relatório.", 1)
    End Sub

    Private Sub txt_Forma_Pagamento_LostFocus(sender As Object, e As EventArgs) Handles txt_Numero_Relatorio.LostFocus
        Call SemFocus(txt_Numero_Relatorio, 1)
    End Sub

    Private Sub txt_Nome_Relatorio_Keypress(sender As Object, e As KeyPressEventArgs) Handles txt_Nome_Relatorio.KeyPress
        If e.KeyChar = Chr(13) Then
            SendKeys.Send("{tab}")
            Exit Sub
        End If
    End Sub

    Private Sub txt_Nome_Relatorio_GotFocus(sender As Object, e As EventArgs) Handles txt_Nome_Relatorio.GotFocus
        Call ComFocus(txt_Nome_Relatorio, "Nome do Relatório.", 1)
    End Sub

    Private Sub txt_Nome_Relatorio_LostFocus(sender As Object, e As EventArgs) Handles txt_Nome_Relatorio.LostFocus
        Call SemFocus(txt_Nome_Relatorio, 1)
    End Sub

    Private Sub frm_Programa_Relatorio_Gerencial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Every key pressed anywhere on the form is passed to Enter_Tab. Any failure goes to
            ' Trata_Erros tagged with this handler's name.
            Call Enter_Tab(Me, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Programa_Relatorio_Gerencial_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

End Class

' A Windows Forms dialog that registers a numbered, named management report on the fiscal printer
' model selected elsewhere. The confirm handler first checks that both text boxes are filled. It
' then branches on the shared Codigo_Modelo_Impressora value to call that vendor's routine,
' storing result codes in the shared iRetorno or iRetorno_FiscNet. It shows the success message
' only when no branch exits early. The other handlers turn Enter into Tab, pass number-field
' keystrokes through Numeros, and call ComFocus or SemFocus as each text box gains or loses focus.
Imports Pririro
Imports Pririro.Fiscal.ECF
Public Class frm_Programa_Relatorio_Gerencial

    Private ImpressoraECF As ImpressoraFiscal

    Private Sub btn_Confirmar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Confirmar.Click

        Try

            ' Trim makes a whitespace-only entry count as empty. Both checks run before any
            ' printer call, so a missing field never reaches the device.
            If (Trim(txt_Numero_Relatorio.Text)) = "" Then
                MsgBox("Número do Relatório deve ser informado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            If (Trim(txt_Nome_Relatorio.Text)) = "" Then
                MsgBox("Nome do Relatório deve ser informado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If


            ' Each case is a printer model code. For example, a value of 3 takes the Daruma
            ' branch, and 9 or any other unlisted value falls to Case Else and nothing is sent.
            Select Case Codigo_Modelo_Impressora
                '**************************************PRIRIRO*********************************************************************'
                Case 1
                    ' Only a return of 1 counts as success. Any other code is shown to the user
                    ' inside the message text, and the success message is skipped.
                    iRetorno = Pririro_FI_NomeiaRelatorioGerencialMFD(txt_Numero_Relatorio.Text, txt_Nome_Relatorio.Text)
                    If (iRetorno <> 1) Then
                        MsgBox("Relatório Gerencial não Cadastrado! Erro - " & iRetorno, MsgBoxStyle.Information, My.Application.Info.Title)
                        Exit Sub
                    End If
                ' Model 2 gets the same message and exit as an unknown model, without touching the
                ' printer.
                Case 2
                    MsgBox("Modelo de impressora não configurado.", MsgBoxStyle.Exclamation, My.Application.Info.Title) : Exit Sub
                    '**************************************DARUMA***********************************************************************'
                Case 3
                    ' The Daruma call uses the fixed "RG" tag and the name only. The validated
                    ' report number is not passed to this model.
                    iRetorno = confCadastrarPadrao_ECF_Daruma("RG", txt_Nome_Relatorio.Text)
                    If (iRetorno <> 1) Then
                        DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                        Exit Sub
                    End If
                    '**************************************URANO***********************************************************************'
                Case 4, 8
                    ' Parameters are cleared first so values left from an earlier command are not
                    ' sent with DefineGerencial. All parameters must be added before
                    ' ExecutaComando runs. Both DescricaoGerencial and NomeGerencial receive the
                    ' same name text.
                    Call FiscNet_Limpa_Parametros()
                    Call DLLG2_AdicionaParam(iRetorno_FiscNet, "CodGerencial", txt_Numero_Relatorio.Text, 10)
                    Call DLLG2_AdicionaParam(iRetorno_FiscNet, "DescricaoGerencial", txt_Nome_Relatorio.Text, TIPO_PARAMETRO.ACBrStr)
                    Call DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeGerencial", txt_Nome_Relatorio.Text, TIPO_PARAMETRO.ACBrStr)
                    Call DLLG2_ExecutaComando(iRetorno_FiscNet, "DefineGerencial")
                    '**************************************EPSON***********************************************************************'
                Case 5
                    ' The Epson routine receives only the report name.
                    iRetorno = EPSON_Config_Relatorio_Gerencial(txt_Nome_Relatorio.Text)
                    '**************************************ELGIN***********************************************************************'
                Case 6
                    ' On a result other than 1, the error is handed to
                    ' Elgin_Verifica_iRetorno_Impressora with a label naming this operation,
                    ' instead of showing the raw code.
                    iRetorno = Elgin_NomeiaRelatorioGerencialMFD(txt_Numero_Relatorio.Text, txt_Nome_Relatorio.Text)
                    If (iRetorno <> 1) Then
                        Elgin_Verifica_iRetorno_Impressora("Programa Relatório Gerencial - Elgin_NomeiaRelatorioGerencialMFD")
                        Exit Sub
                    End If
                    '************************************** SWEDA ***********************************************************************'
                Case 7
                    ' The Sweda routine takes only the name. A failure is reported through the
                    ' Sweda checker with an operation label, as in the Elgin branch.
                    iRetorno = ECF_ProgramaRelatoriosGerenciais(txt_Nome_Relatorio.Text)
                    If (iRetorno <> 1) Then
                        Sweda_Verifica_iRetorno_Impressora("Programa Relatório Gerencial - ECF_ProgramaRelatoriosGerenciais")
                        Exit Sub
                    End If
                ' Same call as model 1, but failures are reported through
                ' Pririro_Verifica_iRetorno_Impressora.
                Case 10
                    iRetorno = Pririro_FI_NomeiaRelatorioGerencialMFD(txt_Numero_Relatorio.Text, txt_Nome_Relatorio.Text)
                    If (iRetorno <> 1) Then
                        Pririro_Verifica_iRetorno_Impressora("Programa Relatório Gerencial - Pririro_FI_NomeiaRelatorioGerencialMFD")
                        Exit Sub
                    End If

                Case Else
                    MsgBox("Modelo de impressora não configurado.", MsgBoxStyle.Exclamation, My.Application.Info.Title) : Exit Sub
            End Select

            ' This line is reached only when the chosen case did not run Exit Sub.
            MsgBox("Relatório Gerencial Cadastrado com Sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)

        Catch ex As PririroException

            ' Only PririroException is caught here; other exception types propagate to the
            ' caller.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try

    End Sub

    Private Sub btn_Cancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        ' Dispose releases the form directly rather than calling Close.
        Me.Dispose()

    End Sub

    Private Sub txt_Numero_Relatorio_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Numero_Relatorio.KeyPress

        'Aceita somente números
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
        ' The Enter test runs on the character Numeros returned, not the original key. For
        ' example, '5' becomes code 53, goes through Numeros and is converted back with ToChar
        ' before this comparison.
        If e.KeyChar = CChar(vbCr) Then
            SendKeys.Send("{TAB}")
        End If

    End Sub
    ''' <summary>
    ''' Despite its name, this handler is wired to the report number box. The label text and mode 1
    ''' are passed to ComFocus, matching the name box.
    ''' </summary>
    Private Sub txt_Forma_Pagamento_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Numero_Relatorio.GotFocus

        Call ComFocus(txt_Numero_Relatorio, "Número do Relatório.", 1)

    End Sub

    Private Sub txt_Forma_Pagamento_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Numero_Relatorio.LostFocus
        Call SemFocus(txt_Numero_Relatorio, 1)
    End Sub
    Private Sub txt_Nome_Relatorio_Keypress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Nome_Relatorio.KeyPress

        If e.KeyChar = CChar(vbCr) Then
            SendKeys.Send("{tab}")
        End If

    End Sub

    Private Sub txt_Nome_Relatorio_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Nome_Relatorio.GotFocus

        Call ComFocus(txt_Nome_Relatorio, "Nome do Relatório.", 1)

    End Sub

    Private Sub txt_Nome_Relatorio_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Nome_Relatorio.LostFocus

        Call SemFocus(txt_Nome_Relatorio, 1)

    End Sub

    ''' <summary>
    ''' Unlike the confirm handler, this catches every exception type and reports it through
    ''' Trata_Erros with the method name.
    ''' </summary>
    Private Sub frm_Programa_Relatorio_Gerencial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try

            Call Enter_Tab(Me, e)

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try

    End Sub

    Private Sub frm_Programa_Relatorio_Gerencial_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Libera_Memoria runs on every load, before the user can interact with the form.
        Call Libera_Memoria()
    End Sub
End Class

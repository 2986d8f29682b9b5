' Registers a new payment method name on the fiscal printer model chosen by
' Codigo_Modelo_Impressora. On load the form warns about the 15-character description limit and
' enables the TEF checkbox only for the models whose confirm branch reads it. Confirm rejects a
' blank name, then runs one model-specific call sequence, hands the result to that model's own
' checking helper, and stops with a failure message when the check fails. Results pass from each
' printer call to its check through iRetorno and iRetorno_FiscNet, which are not declared in this
' class, and progress is shown in frm_Principal's status bar.
Imports Pririro.Fiscal.ECF

Public Class frm_Programa_Forma_Pagamento

    Private ImpressoraECF As ImpressoraFiscal

    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click

        Try

            frm_Principal.st_Status.Text = "Aguarde... Cadastrando Nova Forma De Pagamento"

            ' Trim makes a name of only spaces count as empty, so nothing is sent to the printer.
            If Trim(txt_Forma_Pagamento.Text) = "" Then
                MsgBox("Nome Da Forma da Pagamento Deve Ser Informada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            Select Case Codigo_Modelo_Impressora

                ' The TEF choice is passed as the text "1" or "0". The check runs whatever the
                ' return value was.
                Case ModeloImpressora.Pririro

                    If X_Tef.Checked Then

                        iRetorno = Pririro_FI_ProgramaFormaPagamentoMFD(txt_Forma_Pagamento.Text, "1")    '======> Permitir TEF - Sim
                    Else
                        iRetorno = Pririro_FI_ProgramaFormaPagamentoMFD(txt_Forma_Pagamento.Text, "0")    '======> Permitir TEF - Não
                    End If

                    ' On failure this branch also disposes the form, so the operator must reopen
                    ' it. The other branches leave it open for another try.
                    If Not Pririro_Verifica_iRetorno_Impressora("Programa Forma De Pagamento - Pririro_FI_ProgramaFormaPagamentoMFD", False) Then
                        MsgBox("Forma De Pagamento Não Cadastrada!", MsgBoxStyle.Information, My.Application.Info.Title)
                        frm_Principal.st_Status.Text = "Forma De Pagamento Não Cadastrada!"
                        Me.Dispose()
                        Exit Sub
                    End If

                ' This branch ignores X_Tef, which the Load handler disables for this model.
                Case ModeloImpressora.Daruma
                    iRetorno = confCadastrarPadrao_ECF_Daruma("FPGTO", txt_Forma_Pagamento.Text)

                    ' Only a return other than 1 is shown to the operator. If
                    ' DarumaFramework_Mostrar_Retorno_ECF still returns True, the flow goes on to
                    ' the success message.
                    If iRetorno <> 1 Then
                        If Not DarumaFramework_Mostrar_Retorno_ECF(iRetorno) Then
                            MsgBox("Forma De Pagamento Não Cadastrada!", MsgBoxStyle.Information, My.Application.Info.Title)
                            frm_Principal.st_Status.Text = "Forma De Pagamento Não Cadastrada!"
                            Exit Sub
                        End If
                    End If

                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet

                    ' Parameters are cleared first, so values added by an earlier command are not
                    ' sent with DefineMeioPagamento.
                    Call FiscNet_Limpa_Parametros()

                    If X_Tef.Checked Then

                        ' PermiteVinculado is added only when the box is checked. When it is
                        ' unchecked, the parameter is left out rather than sent as False.
                        Call DLLG2_AdicionaParam(iRetorno_FiscNet, "PermiteVinculado", "True", 9)
                    End If

                    Call DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeMeioPagamento", txt_Forma_Pagamento.Text, 7)

                    ' This call's outcome lands in iRetorno_FiscNet, which
                    ' FiscNet_Verifica_iRetorno_Impressora checks next.
                    Call DLLG2_ExecutaComando(iRetorno_FiscNet, "DefineMeioPagamento")

                    If Not FiscNet_Verifica_iRetorno_Impressora("Programa Forma De Pagamento - DLLG2_ExecutaComando: DefineMeioPagamento", True) Then
                        MsgBox("Forma De Pagamento Não Cadastrada!", MsgBoxStyle.Information, My.Application.Info.Title)
                        frm_Principal.st_Status.Text = "Forma De Pagamento Não Cadastrada!"
                        Exit Sub
                    End If

                ' This is the only branch that reads txt_NrFrPagto and the only one that cuts the
                ' name to 15 characters. For example, "CARTAO DE CREDITO VISA" (22 characters) is
                ' sent as "CARTAO DE CREDI".
                Case ModeloImpressora.Epson
                    If X_Tef.Checked Then
                        iRetorno = EPSON_Config_Forma_Pagamento(True, txt_NrFrPagto.Text, Mid(txt_Forma_Pagamento.Text, 1, 15))
                    Else
                        iRetorno = EPSON_Config_Forma_Pagamento(False, txt_NrFrPagto.Text, Mid(txt_Forma_Pagamento.Text, 1, 15))
                    End If

                    ' The checking helper is called only for a nonzero return. If it returns True,
                    ' the flow continues to the success message.
                    If iRetorno <> 0 Then
                        If Not Epson_Verifica_iRetorno_Impressora("Programa Forma De Pagamento - EPSON_Config_Forma_Pagamento") Then
                            MsgBox("Forma De Pagamento Não Cadastrada!", MsgBoxStyle.Information, My.Application.Info.Title)
                            frm_Principal.st_Status.Text = "Forma De Pagamento Não Cadastrada!"
                            Exit Sub
                        End If
                    End If

                Case ModeloImpressora.ElginX5
                    If X_Tef.Checked Then
                        iRetorno = Elgin_ProgramaFormaPagamentoMFD(txt_Forma_Pagamento.Text, "1")    '======> Permitir TEF - Sim
                    Else
                        iRetorno = Elgin_ProgramaFormaPagamentoMFD(txt_Forma_Pagamento.Text, "0")    '======> Permitir TEF - Não
                    End If

                    If Not Elgin_Verifica_iRetorno_Impressora("Programa Forma De Pagamento - Elgin_ProgramaFormaPagamentoMFD") Then
                        MsgBox("Forma De Pagamento Não Cadastrada!", MsgBoxStyle.Information, My.Application.Info.Title)
                        frm_Principal.st_Status.Text = "Forma De Pagamento Não Cadastrada!"
                        Exit Sub
                    End If

                ' This branch ignores X_Tef. On failure it calls Sweda_Verifica_ST before showing
                ' the message.
                Case ModeloImpressora.Sweda
                    iRetorno = ECF_ProgramaFormasPagamento(txt_Forma_Pagamento.Text)

                    If Not Sweda_Verifica_iRetorno_Impressora("Programa Forma De Pagamento - ECF_ProgramaFormasPagamento") Then
                        Call Sweda_Verifica_ST("ECF_ProgramaFormasPagamento")
                        MsgBox("Forma De Pagamento Não Cadastrada!", MsgBoxStyle.Information, My.Application.Info.Title)
                        frm_Principal.st_Status.Text = "Forma De Pagamento Não Cadastrada!"
                        Exit Sub
                    End If

                Case ModeloImpressora.PririroUsb

                    ' The Load handler enables X_Tef for code 10, so this branch sends "1" when the
                    ' box is checked and "0" otherwise.
                    If X_Tef.Checked Then

                        iRetorno = Pririro_FI_ProgramaFormaPagamentoMFD(txt_Forma_Pagamento.Text, "1")    '======> Permitir TEF - Sim
                    Else
                        iRetorno = Pririro_FI_ProgramaFormaPagamentoMFD(txt_Forma_Pagamento.Text, "0")    '======> Permitir TEF - Não
                    End If

                    If Not Pririro_Verifica_iRetorno_Impressora("Programa Forma De Pagamento - Pririro_FI_ProgramaFormaPagamentoMFD", False) Then
                        MsgBox("Forma De Pagamento Não Cadastrada!", MsgBoxStyle.Information, My.Application.Info.Title)
                        frm_Principal.st_Status.Text = "Forma De Pagamento Não Cadastrada!"
                        Exit Sub
                    End If
            End Select

            ' Reached only after the selected branch passes its check.
            frm_Principal.st_Status.Text = "Nova Forma De Pagamento Cadastrada Com Sucesso"

            MsgBox("Nova Forma De Pagamento Cadastrada Com Sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)

            frm_Principal.st_Status.Text = "Pronto."

        Catch Ex As Pririro.PririroException

            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        ' Closes the form without sending anything to the printer.
        Me.Dispose()
    End Sub

    Private Sub txt_Forma_Pagamento_GotFocus(sender As Object, e As EventArgs) Handles txt_Forma_Pagamento.GotFocus
        Call ComFocus(txt_Forma_Pagamento, "Nome Da Forma De Pagamento.", 1)
    End Sub

    Private Sub txt_Forma_Pagamento_LostFocus(sender As Object, e As EventArgs) Handles txt_Forma_Pagamento.LostFocus
        Call SemFocus(txt_Forma_Pagamento, 1)
    End Sub

    Private Sub txt_Forma_Pagamento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Forma_Pagamento.KeyPress

        ' Enter moves focus to the next control, the same way Tab does.
        If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Enter) Then

            SendKeys.Send("{TAB}")

        End If

    End Sub

    Private Sub txt_NrFrPagto_GotFocus(sender As Object, e As EventArgs) Handles txt_NrFrPagto.GotFocus
        Call ComFocus(txt_NrFrPagto, "Número Da Forma De Pagamento.", 1)
    End Sub

    Private Sub txt_NrFrPagto_LostFocus(sender As Object, e As EventArgs) Handles txt_NrFrPagto.LostFocus
        Call SemFocus(txt_NrFrPagto, 1)
    End Sub

    Private Sub txt_NrFrPagto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrFrPagto.KeyPress

        ' The typed character is replaced by the result of Numeros for its character code. This
        ' happens before the Enter test below, so that test sees the mapped character.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

        If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Enter) Then

            SendKeys.Send("{TAB}")

        End If

    End Sub

    Private Sub frm_Programa_Forma_Pagamento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress

        Try

            ' Enter_Tab receives the form and the key event, so key handling here is delegated to
            ' that shared helper.
            Call Enter_Tab(Me, e)

        Catch Ex As Exception

            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub frm_Programa_Forma_Pagamento_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Only the branch that cuts the name enforces this limit. The other branches send the full
        ' text.
        MsgBox("A(S) DESCRIÇÃO(ÕES) DA(S) FORMA(S) DE PAGAMENTO(S) PODE(RÃO) SER DE NO MÁXIMO 15 CARACTERES!", MsgBoxStyle.Information, My.Application.Info.Title)

        frm_Principal.st_Status.Text = "A DESCRIÇÃO DA FORMA DE PAGAMENTO PODEM TER NO MÁXIMO 15 CARACTERES!"

        Select Case Codigo_Modelo_Impressora

            ' These are the models whose confirm branch reads X_Tef. For every other model the box
            ' is disabled.
            Case ModeloImpressora.Pririro, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb

                Me.X_Tef.Enabled = True

            Case Else

                Me.X_Tef.Enabled = False

        End Select

    End Sub

End Class

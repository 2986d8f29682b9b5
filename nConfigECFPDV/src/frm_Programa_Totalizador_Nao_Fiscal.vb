''' <summary>
''' Lets the user give a name to a non-fiscal totalizer on the configured fiscal printer, sending
''' the name and its index through the driver chosen by Variaveis.Codigo_Modelo_Impressora. On load,
''' model 1 builds the ImpressoraECF object that the confirm handler later needs, and model 10 calls
''' Libera_Memoria. The confirm handler checks both text boxes, picks a driver from the same model
''' code, and applies each driver's own success code. It shows the success message only when the
''' command returns without a reported error. Focus and key handlers move focus on Enter and filter
''' the index field.
''' </summary>
Public Class frm_Programa_Totalizador_Nao_Fiscal

    ''' <summary>
    ''' Assigned only in Load for model 1; it stays Nothing for every other model, so the confirm
    ''' handler tests it before use.
    ''' </summary>
    Dim ImpressoraECF As Pririro.Fiscal.ECF.ImpressoraFiscal

    Private Sub btn_Confirmar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Confirmar.Click

        Try

            ' Trim rejects a name that is blank or only spaces; for example "   " becomes "", so
            ' the handler stops before any printer call.
            If Trim(txt_Totalizador.Text) = "" Then
                MsgBox("Nome Do Totalizador Deve Ser Informado!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' The index is checked here before any driver sees it: "" or "abc" stop, "3" passes.
            ' Later branches send the text itself, and only model 1 converts it with CShort.
            If IsNumeric(txt_NrTotalizador.Text) = False Then
                MsgBox("Número/Indíce Do Totalizador Deve Ser Informado!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' Load reads the same code, so model 1 reaches this point with ImpressoraECF built
            ' only when both reads agree.
            Dim CodModImpressora As Long = Variaveis.Codigo_Modelo_Impressora

            Select Case CodModImpressora

                Case 1

                    ' This call reports failure by throwing PririroException, caught below,
                    ' rather than by returning a code.
                    If ImpressoraECF Is Nothing Then
                        MsgBox("Impressora Fiscal Não Inicializada!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If

                    ' The index goes to the library as a Short; the name text goes unchanged.
                    ImpressoraECF.Inicializacao.ProgramarTotalizadorNaoFiscal(CShort(txt_NrTotalizador.Text), txt_Totalizador.Text)

                Case 2
                    MsgBox("Modelo de impressora não configurado.", MsgBoxStyle.Exclamation, My.Application.Info.Title) : Exit Sub

                Case 3

                    ' Daruma registers the totalizer by name under the "TNF" key, and the typed
                    ' index is not sent on this path. A return of 1 means success; any other value
                    ' goes to the Daruma message routine.
                    Variaveis.iRetorno = confCadastrarPadrao_ECF_Daruma("TNF", txt_Totalizador.Text)

                    If Variaveis.iRetorno <> 1 Then
                        DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                        Exit Sub
                    End If


                Case 4, 8

                    ' Models 4 and 8 share this path. The parameter list is cleared, then code,
                    ' description, name and type are added in turn, and DefineNaoFiscal runs only
                    ' after all four are set on Variaveis.iRetorno_FiscNet.
                    Call FiscNet_Limpa_Parametros()

                    Call DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "CodNaoFiscal", txt_NrTotalizador.Text, 4)
                    Call DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "DescricaoNaoFiscal", txt_Totalizador.Text, TIPO_PARAMETRO.ACBrStr)
                    Call DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "NomeNaoFiscal", txt_Totalizador.Text, TIPO_PARAMETRO.ACBrStr)
                    Call DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "TipoNaoFiscal", "True", 9)
                    Call DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "DefineNaoFiscal")

                    ' A False result ends the handler here, so no success message is shown.
                    If FiscNet_Verifica_iRetorno_Impressora("Totalizador Não Fiscal - DLLG2_ExecutaComando: DefineNaoFiscal", True) = False Then
                        Exit Sub
                    End If

                Case 5

                    ' Unlike the other drivers, the Epson call signals success with 0; any nonzero
                    ' value is reported and the handler exits.
                    Variaveis.iRetorno = EPSON_Config_Totalizador_NaoFiscal(txt_Totalizador.Text, txt_NrTotalizador.Text)

                    If Variaveis.iRetorno <> 0 Then
                        Epson_Verifica_iRetorno_Impressora("Totalizador Não Fiscal - EPSON_Config_Totalizador_NaoFiscal")
                        Exit Sub
                    End If

                Case 6

                    ' The Elgin, ECF (checked with the Sweda routine) and model 10 branches work
                    ' the same way: index then name are sent, 1 means success, and any other value
                    ' is passed to that vendor's check routine.
                    Variaveis.iRetorno = Elgin_ECF.Elgin_NomeiaTotalizadorNaoSujeitoIcms(txt_NrTotalizador.Text, txt_Totalizador.Text)

                    If Variaveis.iRetorno <> 1 Then
                        Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Totalizador Não Fiscal - Elgin_NomeiaTotalizadorNaoSujeitoIcms")
                        Exit Sub
                    End If

                Case 7

                    Variaveis.iRetorno = ECF_ECF.ECF_NomeiaTotalizadorNaoSujeitoIcms(txt_NrTotalizador.Text, txt_Totalizador.Text)

                    If Variaveis.iRetorno <> 1 Then
                        ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Totalizador Não Fiscal - ECF_NomeiaTotalizadorNaoSujeitoIcms")
                        Exit Sub
                    End If

                Case 9
                    MsgBox("Modelo de impressora não configurado.", MsgBoxStyle.Exclamation, My.Application.Info.Title) : Exit Sub

                Case 10

                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_NomeiaTotalizadorNaoSujeitoIcms(txt_NrTotalizador.Text, txt_Totalizador.Text)

                    If Variaveis.iRetorno <> 1 Then
                        Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Totalizador Não Fiscal - Pririro_FI_NomeiaTotalizadorNaoSujeitoIcms")
                        Exit Sub
                    End If

                Case 11
                    MsgBox("Modelo de impressora não configurado.", MsgBoxStyle.Exclamation, My.Application.Info.Title) : Exit Sub

                ' Models 2, 9, 11 and any unknown code have no totalizer command; each one warns
                ' and exits before the success message.
                Case Else
                    MsgBox("Modelo de impressora não configurado.", MsgBoxStyle.Exclamation, My.Application.Info.Title) : Exit Sub
            End Select

            ' Reached only by the branches that send the command.
            MsgBox("Totalizador Cadastrado Com Sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)

        Catch ex As Pririro.PririroException
            ' Only PririroException, from the model 1 library, is caught here; its message goes to
            ' Trata_Erros with this method's name added.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        ' Closes the form without sending anything to the printer.
        Call Me.Dispose()
    End Sub

    Private Sub txt_Totalizador_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Totalizador.GotFocus
        Call ComFocus(txt_Totalizador, "Nome do Totalizador.", 1)
    End Sub

    Private Sub txt_Totalizador_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Totalizador.LostFocus
        Call SemFocus(txt_Totalizador, 1)
    End Sub

    Private Sub txt_Totalizador_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Totalizador.KeyPress
        If e.KeyChar = Chr(Keys.Return) Then
            ' Enter in the name box becomes a Tab, so focus moves to the next field.
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub txt_NrTotalizador_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_NrTotalizador.GotFocus
        Call ComFocus(txt_NrTotalizador, "Número/Indíce Totalizador.", 1)
    End Sub

    Private Sub txt_NrTotalizador_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_NrTotalizador.LostFocus
        Call SemFocus(txt_NrTotalizador, 1)
    End Sub

    Private Sub txt_NrTotalizador_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrTotalizador.KeyPress
        ' Each key's code is passed through Numeros and replaced by the character it returns,
        ' before the Enter check below, so Enter advances only when Numeros gives back code 13.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
        If e.KeyChar = Chr(Keys.Return) Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub frm_Programa_Totalizador_Nao_Fiscal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        Try

            ' Form-level keys go to Enter_Tab; any exception is reported through Trata_Erros
            ' rather than thrown.
            Call Enter_Tab(Me, e)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub frm_Programa_Totalizador_Nao_Fiscal_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            Dim CodModImpressora As Long = Variaveis.Codigo_Modelo_Impressora

            Select Case CodModImpressora

                Case 1

                    ' Construir's result is kept in ImpressoraECF for the model 1 branch of the
                    ' confirm handler.
                    ImpressoraECF = Pririro.Fiscal.ECF.ImpressoraFiscal.Construir

                Case 2

                Case 3

                Case 4, 8

                Case 5

                Case 6

                Case 7

                Case 9

                Case 10

                    ' Model 10 calls Libera_Memoria when the form opens; the empty cases need no
                    ' setup here.
                    Call Libera_Memoria()

                Case 11

            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

End Class

' Menu handlers on the main sales form for the fiscal printer: printing payment booklets, opening
' the client screen, setting the application name and payment methods, running an X reading,
' printing the printer's configuration and showing its status. Most handlers branch on
' Variaveis.Codigo_Modelo_Impressora, either calling Variaveis.ImpressoraECF or a per-model
' routine and then that model's return-check routine. Shared state is passed through Variaveis
' (the searched code, the last return in iRetorno) and through frm_Chamou. Each handler catches
' its own exceptions and sends the message and its method name to Trata_Erros.
Imports Pririro.Fiscal.ECF

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region "Menu.Tools.Fiscal - Carnês para impressão"

    ''' <summary>
    ''' Prints a booklet for the record picked in frm_Carne. The layout comes from
    ''' X_Modelo_Impressao_Carne and, for the contract layout, from the printer model.
    ''' </summary>
    Private Sub mnu_Fiscal_ImprimirCarne_Click(sender As Object, e As EventArgs) Handles mnu_Fiscal_ImprimirCarne.Click
        Try
            ' A True result stops the handler before any dialog opens.
            If Get_Cupom_Aberto(True) Then Exit Sub

            ' The dialog's choice comes back through Variaveis.Codigo_Pesquisado, which is read
            ' right after; zero or below means nothing was picked and nothing prints.
            Centra_Pesquisa_Sem_Maximizar(frm_Carne)
            If Variaveis.Codigo_Pesquisado > 0 Then
                ' "0" always uses the standard booklet. "1" depends on the model. Any other value
                ' prints nothing.
                If Variaveis.X_Modelo_Impressao_Carne = "0" Then
                    Gera_Carne(Variaveis.Codigo_Pesquisado)
                ElseIf Variaveis.X_Modelo_Impressao_Carne = "1" Then
                    ' Models in neither case list print nothing here.
                    Select Case Variaveis.Codigo_Modelo_Impressora
                        Case ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Epson, ModeloImpressora.Sweda, ModeloImpressora.Nfce, ModeloImpressora.PririroUsb, ModeloImpressora.SatCfe
                            Gera_Carne_Contrato_Compra(Variaveis.Codigo_Pesquisado)
                        Case ModeloImpressora.Urano, ModeloImpressora.ElginX5, ModeloImpressora.ElginFitPadraoFiscnet
                            ' These models cannot print the contract layout, so the user is told
                            ' and the standard booklet is printed instead.
                            MsgBox("FUNÇÃO NÃO DISPONÍVEL PARA ESSE MODELO DE ECF!" & vbCr & vbCr & "SERÁ IMPRESSO O MODELO PADRÃO DE CARNÊ.", vbInformation + vbOKOnly, My.Application.Info.Title)
                            Gera_Carne(Variaveis.Codigo_Pesquisado)
                    End Select
                End If
            End If
            ' The shared search result is cleared so a later search does not reuse this pick; an
            ' exception thrown earlier skips this reset.
            Variaveis.Codigo_Pesquisado = Nothing
        Catch ex As Exception
            ' The error text carries the handler's name so the log shows which menu action failed.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region " Manutenção..."
    Private Sub mnu_Cadastros_Clientes_Click(sender As Object, e As EventArgs) Handles mnu_Cadastros_Clientes.Click
        Get_Tela_Clientes(0)
    End Sub
#End Region

#Region " Programar_ECF... "

    ''' <summary>
    ''' Writes the fixed application identifier into the printer. Each model uses its own call and
    ''' its own way of checking the return value.
    ''' </summary>
    Private Sub mnu_OutrasFuncoes_DefinirNomeAplicacaoECF_Click(sender As Object, e As EventArgs) Handles mnu_Programar_ECF_DefinirNomeAplicacaoECF.Click
        Try
            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                    ' These models go through the ImpressoraECF object rather than a per-model
                    ' function, and no return value is checked here.
                    Variaveis.ImpressoraECF.Inicializacao.ProgramarIdAplicativo("WWW.SISTEMAPDV.EXAMPLE")

                Case ModeloImpressora.Epson 'EPSON
                    Variaveis.iRetorno = EPSON_Config_Mensagem_Aplicacao_Auto("WWW.SISTEMAPDV.EXAMPLE", "")

                    ' The check runs whatever the return value is; nothing follows in this case,
                    ' so the exit changes nothing.
                    If Not EPSON_Verifica_iRetorno_Impressora("Programa Aplicação ECF - EPSON_Config_Mensagem_Aplicacao") Then Exit Sub

                Case ModeloImpressora.ElginX5 'ELGIN ECF 8100
                    Variaveis.iRetorno = Elgin_ProgramaIdAplicativoMFD("WWW.SISTEMAPDV.EXAMPLE")
                    ' A return of 1 counts as success and skips the error check; any other value
                    ' is passed to the model's check routine.
                    If Variaveis.iRetorno = 1 Then Exit Sub

                    Elgin_Verifica_iRetorno_Impressora("Programa Aplicação ECF - Elgin_ProgramaIdAplicativoMFD")

                Case ModeloImpressora.Sweda 'SWEDA
                    Variaveis.iRetorno = ECF_Registry_AplMensagem1("WWW.SISTEMAPDV.EXAMPLE")
                    ' Same rule as above: 1 means success, so the check routine only sees
                    ' failures.
                    If Variaveis.iRetorno = 1 Then Exit Sub

                    Sweda_Verifica_iRetorno_Impressora("Programa Aplicação ECF - ECF_Registry_AplMensagem1")

                Case ModeloImpressora.PririroUsb
                    Variaveis.iRetorno = Pririro_FI_ProgramaIdAplicativoMFD("WWW.SISTEMAPDV.EXAMPLE")
                    ' The False argument is passed through unchanged from the other Pririro
                    ' checks in this form.
                    If Variaveis.iRetorno = 1 Then Exit Sub

                    ' Only reached when the call did not return 1.
                    Pririro_Verifica_iRetorno_Impressora("Programa Aplicação ECF - Pririro_FI_ProgramaIdAplicativoMFD", False)

            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Wraps Formas_Pagamento_ECF so that its errors reach Trata_Erros.
    ''' </summary>
    Private Sub mnu_Programar_ECF_Formas_Pagamento_Click(sender As Object, e As EventArgs) Handles mnu_Programar_ECF_Formas_Pagamento.Click
        Try
            Formas_Pagamento_ECF()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub mnu_Fiscal_LeituraX_Click_1(sender As Object, e As EventArgs) Handles mnu_Fiscal_LeituraX.Click
        Try
            'Se Tiver Cupom Aberto, não pode permitir que seja efetuado uma Leitura X...

            If Get_Cupom_Aberto(True) Then Exit Sub
            ' Checked after the open-receipt test, so an X reading runs only when no receipt is
            ' open and no Z reduction is pending.
            If VerificarReducaoZPendente() Then Exit Sub

            LeituraX()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try


    End Sub

    Private Sub mnu_OutrasFuncoes_ProgramarFormaDePagamento_Click(sender As Object, e As EventArgs) Handles mnu_Programar_ECF_ProgramarFormaDePagamento.Click
        Try
            If Get_Cupom_Aberto(True) Then Exit Sub

            ' Set before the dialog opens so code reading frm_Chamou sees this form as the caller.
            frm_Chamou = Me.Name
            Centra_Pesquisa_Sem_Maximizar(frm_Programa_Forma_Pagamento)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#Region " Informações_ECF... "

    ''' <summary>
    ''' Asks for confirmation, shows a wait message, then calls the model's print-configuration
    ''' routine.
    ''' </summary>
    Private Sub mnu_Programar_ECF_ImprimeConfiguracaoImpressora_Click(sender As Object, e As EventArgs) Handles mnu_Programar_ECF_ImprimeConfiguracaoImpressora.Click
        Try

            ' Answering No leaves the status bar untouched.
            If MsgBox("DESEJA IMPRIMIR AS CONFIGURAÇÕES DA IMPRESSORA FISCAL?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then Exit Sub

            st_Status.Text = "Aguarde... Imprimindo Configurações da Impressora."

            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro ' '---- Pririro_ECF_ - Compatível com ECFs Pririro.
                    Variaveis.iRetorno = Pririro_FI_ImprimeConfiguracoesImpressora()
                    ' Only returns other than 1 are passed to the check routine.
                    If Variaveis.iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Imprime Configuracao Impressora - Pririro_FI_ImprimeConfiguracoesImpressora", False)

                Case ModeloImpressora.Daruma ' as novas Daruma
                    Variaveis.iRetorno = iRelatorioConfiguracao_ECF_Daruma()
                    ' The raw return code goes straight to the display routine, which turns it
                    ' into a message.
                    If Variaveis.iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)

                Case ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginFitPadraoFiscnet
                    ' These models only get a warning; no printer call is made.
                    MsgBox("FUNÇÃO NÃO SUPORTADA PARA ESTE MODELO DE ECF!", vbExclamation + vbOKOnly, My.Application.Info.Title)

                Case ModeloImpressora.ElginX5 'ELGIN 8100
                    Variaveis.iRetorno = Elgin_ImprimeConfiguracoesImpressora()

                    If Variaveis.iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("Imprime Configuracao Impressora - Elgin_ImprimeConfiguracoesImpressora")

                Case ModeloImpressora.Sweda 'Sweda ECF
                    Variaveis.iRetorno = ECF_ImprimeConfiguracoesImpressora()
                    ' This branch treats 0, not 1, as success. A non-zero return that the check
                    ' routine rejects ends the handler early, so the status bar keeps the wait
                    ' message.
                    If Variaveis.iRetorno <> 0 AndAlso Not Sweda_Verifica_iRetorno_Impressora("Imprime Configuracao Impressora - ECF_ImprimeConfiguracoesImpressora") Then Exit Sub

                Case ModeloImpressora.PririroUsb
                    Variaveis.iRetorno = Pririro_FI_ImprimeConfiguracoesImpressora()
                    If Variaveis.iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Imprime Configuracao Impressora - Pririro_FI_ImprimeConfiguracoesImpressora", False)

            End Select
            ' Only reached when no exception or early exit occurred; otherwise the wait message
            ' stays.
            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the printer's state in message boxes. How the state is read and decoded depends on the
    ''' model, and models with no case show nothing.
    ''' </summary>
    Private Sub mnu_OutrasFuncoes_StatusDaImpressora_Click(sender As Object, e As EventArgs) Handles mnu_Programar_ECF_StatusDaImpressora.Click
        Try
            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro ' pririro
                    ' The status is read once and only its first matching case shows a message;
                    ' any status not listed shows "IMPRESSORA OK".
                    Select Case Variaveis.ImpressoraECF.VerificarEstado().Status
                        Case StatusImpressora.InfoStatus.CUPOM_ABERTO
                            MsgBox("CUPOM FISCAL ABERTO.", vbInformation + vbOKOnly, My.Application.Info.Title)
                        Case StatusImpressora.InfoStatus.CUPOM_NAO_FISCAL
                            MsgBox("CUPOM NÃO FISCAL ABERTO.", vbInformation + vbOKOnly, My.Application.Info.Title)

                        Case StatusImpressora.InfoStatus.HORARIO_VERAO : MsgBox("IMPRESSORA EM HORÁRIO DE VERÃO.", vbInformation + vbOKOnly, My.Application.Info.Title)
                        Case StatusImpressora.InfoStatus.SEM_PAPEL : MsgBox("IMPRESSORA SEM PAPEL.", vbInformation + vbOKOnly, My.Application.Info.Title)

                        Case StatusImpressora.InfoStatus.CUPOM_GERENCIAL : MsgBox("CUPOM GERENCIAL ABERTO.", vbInformation + vbOKOnly, My.Application.Info.Title)
                        Case StatusImpressora.InfoStatus.REDUCAO_Z : MsgBox("JÁ HOUVE REDUÇÃO Z.", vbInformation + vbOKOnly, My.Application.Info.Title)
                        Case StatusImpressora.InfoStatus.MEMORIA_FISCAL_LOTADA : MsgBox("MEMÓRIA FISCAL LOTADA.", vbInformation + vbOKOnly, My.Application.Info.Title)

                        Case StatusImpressora.InfoStatus.POUCO_PAPEL : MsgBox("IMPRESSORA COM POUCO PAPEL.", vbInformation + vbOKOnly, My.Application.Info.Title)
                        Case StatusImpressora.InfoStatus.TAMPA_ABERTA : MsgBox("TAMPA DA IMPRESSORA ABERTA.", vbInformation + vbOKOnly, My.Application.Info.Title)
                        Case StatusImpressora.InfoStatus.CUPOM_VINCULADO : MsgBox("CUPOM FISCAL VINCULADO ABERTO.", vbInformation + vbOKOnly, My.Application.Info.Title)

                        Case Else : MsgBox("IMPRESSORA OK.", vbInformation + vbOKOnly, My.Application.Info.Title)

                    End Select

                Case ModeloImpressora.Daruma ' daruma
                    ' The return value itself is the status code that the cases below decode.
                    Variaveis.iRetorno = rStatusImpressora_DUAL_DarumaFramework()

                    ' Any return not listed below is reported as unexpected.
                        Select Case Variaveis.iRetorno
                            Case "0" : MsgBox("[0] - Impressora desligada", MsgBoxStyle.Information, "Daruma DLL Framework")
                            Case "1" : MsgBox("[1] - Impressora OK", MsgBoxStyle.Information, "Daruma DLL Framework")
                            Case "-99" : MsgBox("[-99] - Método não executado, parâmetro inválido.", MsgBoxStyle.Information, "Daruma DLL Framework")
                            Case "-1" : MsgBox("[-1] - Erro de atualização de Chave.", MsgBoxStyle.Information, "Daruma DLL Framework")
                            Case "-2" : MsgBox("[-2] - Linhas e Colunas inválidas.", MsgBoxStyle.Information, "Daruma DLL Framework")
                            Case "-27" : MsgBox("[-27] - Erro generico", MsgBoxStyle.Information, "Daruma DLL Framework")
                            Case "-50" : MsgBox("[-50] - Impressora OFFLINE", MsgBoxStyle.Information, "Daruma DLL Framework")
                            Case "-51" : MsgBox("[-51] - Impressora sem papel!", MsgBoxStyle.Information, "Daruma DLL Framework")
                            Case "-52" : MsgBox("[-52] - Impressora inicializando", MsgBoxStyle.Information, "Daruma DLL Framework")
                            Case Else : MsgBox("Retorno não esperado", MsgBoxStyle.Information, "Daruma DLL Framework")
                        End Select

                Case ModeloImpressora.PririroUsb
                    Dim Flags As Integer
                    ' Flags starts at 0 and is passed to the call, then read afterwards.
                    Variaveis.iRetorno = Pririro_FI_FlagsFiscais(Flags)

                    ' A failed read is reported, but the tests below still run on whatever Flags
                    ' holds.
                    If Variaveis.iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Pririro_FI_FlagsFiscais", False)

                    ' The first tests check single bits of Flags; the last ones compare the whole
                    ' value. A value of 0 shows no message.
                    If (Flags And 1) = 1 Then MsgBox("CUPOM FISCAL ABERTO.", MsgBoxStyle.Information, My.Application.Info.Title)
                    If (Flags And 2) = 2 Then MsgBox("Fechamento de formas de pagamento iniciado?" & vbNewLine & Flags, MsgBoxStyle.Information, My.Application.Info.Title)
                    If (Flags And 4) = 4 Then MsgBox("Horário de verão selecionado?" & vbNewLine & Flags, MsgBoxStyle.Information, My.Application.Info.Title)
                    If (Flags And 8) = 8 Then MsgBox("Já houve redução Z no dia?" & vbNewLine & Flags, MsgBoxStyle.Information, My.Application.Info.Title)
                    If (Flags And 32) = 32 Then MsgBox("Permite cancelar cupom fiscal?" & vbNewLine & Flags, MsgBoxStyle.Information, My.Application.Info.Title)
                    ' The bit tests run first, so several boxes can appear. For example, Flags =
                    ' 33 (32 + 1) shows the open-receipt box, the cancel box and then this one,
                    ' three in all. Flags = 35 (32 + 2 + 1) shows four.
                    If Flags = 33 Then MsgBox("Flag ECF?" & vbNewLine & Flags, MsgBoxStyle.Information, My.Application.Info.Title)
                    If Flags = 34 Then MsgBox("Flag ECF?" & vbNewLine & Flags, MsgBoxStyle.Information, My.Application.Info.Title)
                    If Flags = 35 Then MsgBox("Flag ECF?" & vbNewLine & Flags, MsgBoxStyle.Information, My.Application.Info.Title)
                    If Flags = 36 Then MsgBox("Flag ECF?" & vbNewLine & Flags, MsgBoxStyle.Information, My.Application.Info.Title)
                    If Flags = 37 Then MsgBox("Flag ECF?" & vbNewLine & Flags, MsgBoxStyle.Information, My.Application.Info.Title)
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#End Region

End Class

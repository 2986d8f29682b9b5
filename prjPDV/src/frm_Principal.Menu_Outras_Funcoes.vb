' Implements the main sales form's "other functions" menu: cash supply and withdrawal, discounts
' and surcharges, searches, drawer and register opening and closing, receipt cancellation, report
' programming, TEF operations and reading weight from a scale. Most handlers check a permission
' flag in Variaveis, the menu item's Enabled state or the configured printer model before calling
' routines elsewhere in frm_Principal. Some instead replay a keystroke so that the form's own
' keyboard handling does the work. Scale reading runs on timers: Busca_Peso_Balanca picks a path
' by which configuration file sits beside the executable and starts tim_Balcanca, whose ticks
' query the scale and show status and weight, while tim_LeitorBalanca polls a serial port for
' codes. Every Try block reports its exception through Trata_Erros with the message and the
' current method's name.
Imports Pririro.Fiscal
Imports Caliburn.Micro
Imports Mivorio.Empresarial.Design.ViewModels.Faturamento
Imports Mivorio.Empresarial.Design.ViewModels.Faturamento.TransacoesTEF.Administrativo

Imports Mivorio.Empresarial.Negocios

Imports System.Data.SqlClient
Imports System.Management
Imports System.Windows.Forms

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region "Declaração de Procedimentos/Funções de Eventos de Linhas"

    Private Sub mnu_Outras_Funcoes_AdministracaoTEF_Click(sender As Object, e As EventArgs) Handles mnu_Outras_Funcoes_AdministracaoTEF.Click
        Try
            ' The view model is built with Nothing as its argument and shown as a modal dialog
            ' through the Caliburn.Micro WindowManager.
            Dim funcao As New TefAdministrativoSelecionarFuncaoViewModel(Nothing)
            ' ShowDialog returns a nullable Boolean, so a dialog closed without a result gives
            ' Nothing, and the comparison with True below then fails just as it does for False.
            Dim janela As New WindowManager
            ' The chosen function (the administrative menu, 110) runs as the F7 key runs it: refused
            ' with a receipt open, else the dedicated or the dial-up TEF's administrative function.
            If janela.ShowDialog(funcao, Nothing, Nothing) = True Then frm_Principal_KeyDown(Me, New KeyEventArgs(Keys.F7))
        Catch Ex As Exception
            ' Same error-reporting pattern as the other handlers: the exception text is followed
            ' by the failing method's name, which GetCurrentMethod supplies at run time.
            Trata_Erros(Ex.Message + ControlChars.CrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub mnu_Outras_Funcoes_Suprimento_Click(sender As Object, e As EventArgs) Handles mnu_Outras_Funcoes_Suprimento.Click
        Try

            ' The permission flag is checked before the menu state, so a user without permission
            ' gets the warning even while the item is enabled.
            If Variaveis.X_Permite_Suprimento_PDV = True Then
                ' Suprimento runs only while the item is enabled, so whatever code enables and
                ' disables this item also gates the operation.
                If mnu_Outras_Funcoes_Suprimento.Enabled = True Then
                    Suprimento()
                End If
            Else
                MsgBox("USUÁRIO SEM PERMISSÃO PARA EFETUAR SUPRIMENTO DE CAIXA!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If

        Catch Ex As Exception
            Trata_Erros(Ex.Message + ControlChars.CrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub mnu_Outras_Funcoes_Sangria_Click(sender As Object, e As EventArgs) Handles mnu_Outras_Funcoes_Sangria.Click
        Try

            ' Same two-level gate as supply: first the user's withdrawal permission, then the
            ' item's Enabled state.
            If Variaveis.X_Permite_Sangria_PDV = True Then
                If mnu_Outras_Funcoes_Sangria.Enabled = True Then
                    Sangria()
                End If
            Else
                MsgBox("USUÁRIO SEM PERMISSÃO PARA EFETUAR SANGRIA DE CAIXA!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If

        Catch Ex As Exception

            Trata_Erros(Ex.Message + ControlChars.CrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub mnu_Outras_Funcoes_Acrescimos_Click(sender As Object, e As EventArgs) Handles mnu_Outras_Funcoes_Acrescimos.Click
        Try

            ' Sends Ctrl+F7 to the window that has focus, so the surcharge goes through the form's
            ' key handling. If focus is elsewhere, that window gets the keystroke.
            If mnu_Outras_Funcoes_Acrescimos.Enabled = True Then
                SendKeys.Send("^{F7}")
            End If

        Catch Ex As Exception
            Trata_Erros(Ex.Message + ControlChars.CrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub mnu_Outras_Funcoes_Desconto_Click(sender As Object, e As EventArgs) Handles mnu_Outras_Funcoes_Desconto.Click
        Try

            ' Sends Ctrl+F4 the same way, so the discount goes through whatever the form does for
            ' that key combination.
            If mnu_Outras_Funcoes_Desconto.Enabled = True Then
                SendKeys.Send("^{F4}")
            End If

        Catch Ex As Exception
            Trata_Erros(Ex.Message + ControlChars.CrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Which search opens depends on the focused control. If ActiveControl is Nothing, reading its
    ''' Name throws and the error is reported through Trata_Erros.
    ''' </summary>
    Private Sub mnu_Outras_Funcoes_PesquisaAuxiliar_Click(sender As Object, e As EventArgs) Handles mnu_Outras_Funcoes_PesquisaAuxiliar.Click
        Try
            If ActiveControl.Name = "txt_Codigo_Barra" Then
                ' frm_Nome records the caller before the search opens: the plain form name for
                ' products, and the name with a "_Cliente" or "_Vendedor" suffix below, so the
                ' same entity search can serve both fields.
                Variaveis.frm_Nome = Me.Name
                Centra_Pesquisa(frm_PesqMateriais, "frm_Materiais")
            End If

            If ActiveControl.Name = "txt_Cliente" Then
                Variaveis.frm_Nome = Me.Name + "_Cliente"
                ' The customer and seller searches open only while the payment combo box is
                ' visible. Otherwise the caller name is still set but nothing opens.
                If cmb_FormaPagamento.Visible = True Then
                    Centra_Pesquisa(frm_PesqEntidades, "")
                End If
            End If

            If ActiveControl.Name = "txt_Vendedor" Then
                Variaveis.frm_Nome = Me.Name + "_Vendedor"
                If cmb_FormaPagamento.Visible = True Then
                    Centra_Pesquisa(frm_PesqEntidades, "")
                End If
            End If
        Catch Ex As Exception
            Trata_Erros(Ex.Message + ControlChars.CrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub mnu_Outras_Funcoes_PreVendasPendentes_Click(sender As Object, e As EventArgs) Handles mnu_Outras_Funcoes_PreVendasPendentes.Click
        Try
            ' When Get_Cupom_Aberto(True) returns True, the handler stops before opening the
            ' pre-sale search.
            If Get_Cupom_Aberto(True) = True Then
                Exit Sub
            End If

            ' frm_Chamou names this form as the caller of the pre-sale search.
            Variaveis.frm_Chamou = Me.Name
            Centra_Pesquisa(frm_PesqPreVenda, "frm_Pre_Venda")

        Catch Ex As Exception
            Trata_Erros(Ex.Message + ControlChars.CrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub mnu_Outras_Funcoes_AbrirGaveta_Click(sender As Object, e As EventArgs) Handles mnu_Outras_Funcoes_AbrirGaveta.Click
        Try
            ' The drawer opens only for the printer models listed. Any other model falls through
            ' the Select with no action and no message.
            Select Case Variaveis.Codigo_Modelo_Impressora

                Case ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb
                    Abrir_Gaveta("")

            End Select
        Catch Ex As Exception
            Trata_Erros(Ex.Message + ControlChars.CrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#Region "Declaração de Procedimentos/Funções de Eventos de Linhas"

    Private Sub mnu_Outras_Funcoes_AbrirCaixa_Click(sender As Object, e As EventArgs) Handles mnu_Outras_Funcoes_AbrirCaixa.Click
        Try
            ' Same printer-model filter as the drawer; within it, the register opens only while
            ' this menu item is enabled.
            Select Case Variaveis.Codigo_Modelo_Impressora

                Case ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb
                    If mnu_Outras_Funcoes_AbrirCaixa.Enabled = True Then
                        Abrir_Caixa_Global()
                    End If
            End Select
        Catch Ex As Exception
            Trata_Erros(Ex.Message + ControlChars.CrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

    Private Sub mnu_Outras_Funcoes_FecharCaixa_Click(sender As Object, e As EventArgs) Handles mnu_Outras_Funcoes_FecharCaixa.Click
        Try
            ' Register closing depends only on the item's Enabled state, with no printer-model
            ' filter.
            If mnu_Outras_Funcoes_FecharCaixa.Enabled = True Then
                Fechar_Caixa()
            End If
        Catch Ex As Exception
            Trata_Erros(Ex.Message + ControlChars.CrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub mnu_Outras_Funcoes_TipoDeCodigoProduto_Click(sender As Object, e As EventArgs) Handles mnu_Outras_Funcoes_TipoDeCodigoProduto.Click
        Try
            ' Each press advances the search-code label one step in a cycle: BARRAS to PRODUTO,
            ' PRODUTO to BALANÇA, BALANÇA to MÚLTIPLO, MÚLTIPLO back to BARRAS. The ElseIf chain
            ' stops one change from cascading into the next within a single press, and a label
            ' holding any other text is left as it is.
            If ActiveControl.Name = "txt_Codigo_Barra" Then
                If lbl_Codigo_Pesquisa.Text = "CÓDIGO BARRAS" Then
                    lbl_Codigo_Pesquisa.Text = "CÓDIGO PRODUTO"
                ElseIf lbl_Codigo_Pesquisa.Text = "CÓDIGO BALANÇA" Then
                    lbl_Codigo_Pesquisa.Text = "CÓDIGO MÚLTIPLO"

                ElseIf lbl_Codigo_Pesquisa.Text = "CÓDIGO PRODUTO" Then
                    lbl_Codigo_Pesquisa.Text = "CÓDIGO BALANÇA"
                ElseIf lbl_Codigo_Pesquisa.Text = "CÓDIGO MÚLTIPLO" Then
                    lbl_Codigo_Pesquisa.Text = "CÓDIGO BARRAS"
                End If
            End If
        Catch Ex As Exception
            Trata_Erros(Ex.Message + ControlChars.CrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub mnu_Outras_Funcoes_CancelarCupom_Click(sender As Object, e As EventArgs) Handles mnu_Outras_Funcoes_CancelarCupom.Click
        Try
            ' The gate here is the enabled state of the start-sale item, not of the cancel item
            ' itself. The printer-model filter then applies as for the drawer.
            If mnu_Outras_Funcoes_IniciarVenda.Enabled = True Then

                Select Case Variaveis.Codigo_Modelo_Impressora

                    Case ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb
                        ' Both flags are passed as False. Their meaning is set inside
                        ' Cancelar_Cupom_Global.
                        Cancelar_Cupom_Global(False, False)
                End Select
            End If
        Catch Ex As Exception
            Trata_Erros(Ex.Message + ControlChars.CrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub mnu_Outras_Funcoes_Desconto_Item_Click(sender As Object, e As EventArgs) Handles mnu_Outras_Funcoes_Desconto_Item.Click
        Try
            LiberarDescontoItem()
        Catch Ex As Exception
            Trata_Erros(Ex.Message + ControlChars.CrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The item discount runs only when VerificarLiberacaoDesconto returns True. Otherwise nothing
    ''' happens beyond the messages that function shows.
    ''' </summary>
    Private Sub LiberarDescontoItem()
        If VerificarLiberacaoDesconto() = True Then
            Desconto_Item()
        End If
    End Sub

    ''' <summary>
    ''' Returns True at once for a user with item-discount permission. Otherwise it warns, asks
    ''' whether to authorize, and defaults to No. A No returns False. A Yes opens the authorization
    ''' form and returns its outcome.
    ''' </summary>
    Private Function VerificarLiberacaoDesconto() As Boolean
        If Variaveis.X_Permite_Desconto_Item_PDV = False Then
            MsgBox("O Usuário: " + st_Usuario.Text + " Não é Autorizado Para Efetuar Desconto no Item.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            If MsgBox("Autoriza Desconto?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = vbNo Then
                Return False
            Else
                ' The "_Descontos_Item" suffix tells the authorization form which request it is
                ' serving.
                Variaveis.frm_Chamou = Me.Name + "_Descontos_Item"
                Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                ' The result is read from Variaveis.X_Autorizou_Credito right after the form call,
                ' so the form must set that flag before the call returns.
                Return Variaveis.X_Autorizou_Credito
            End If

        Else
            Return True
        End If
    End Function

    Private Sub mnu_Outras_Funcoes_Acrescimo_Item_Click(sender As Object, e As EventArgs) Handles mnu_Outras_Funcoes_Acrescimo_Item.Click
        Try
            ' Unlike the item discount, the item surcharge is called with no permission check
            ' here.
            Acrescimo_Item()
        Catch Ex As Exception
            Trata_Erros(Ex.Message + ControlChars.CrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub mnu_Programar_ECF_ProgramarRelatorioGerencial_Click(sender As Object, e As EventArgs) Handles mnu_Programar_ECF_ProgramarRelatorioGerencial.Click
        Try
            ' Same open-receipt guard as the pre-sale search: when Get_Cupom_Aberto(True) returns
            ' True, report programming is not opened.
            If Get_Cupom_Aberto(True) = True Then
                Exit Sub
            End If

            Variaveis.frm_Chamou = Me.Name
            Centra_Pesquisa_Sem_Maximizar(frm_Programa_Relatorio_Gerencial)

        Catch Ex As Exception
            Trata_Erros(Ex.Message + ControlChars.CrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub mnu_Outras_Funcoes_Configurar_Balanca_Click(sender As Object, e As EventArgs) Handles mnu_Outras_Funcoes_Configurar_Balanca.Click
        Try
            ' Starts a weight reading, or opens model selection if no scale configuration file
            ' exists (see Busca_Peso_Balanca).
            Busca_Peso_Balanca()
        Catch Ex As Exception
            Trata_Erros(Ex.Message + ControlChars.CrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub tim_LeitorBalanca_Tick(sender As Object, e As EventArgs) Handles tim_LeitorBalanca.Tick

        Try

            ' The timer is stopped while the port is read, so a slow read or lookup cannot overlap
            ' the next tick. It is restarted only at the end of a successful pass.
            tim_LeitorBalanca.Enabled = False
            Dim st_Codigo_Aux As String = String.Empty
            ' ReadExisting returns whatever the serial port has buffered without waiting, so an
            ' empty or blank read simply skips to re-enabling the timer.
            st_Codigo_Aux = Porta_Leitora_Balanca.ReadExisting
            If Trim(st_Codigo_Aux) <> "" Then
                ' Skips the first character, keeps the next 14, then trims, and Val drops leading
                ' zeros and stops at the first non-numeric character. For example,
                ' "A0000000012345B" gives "0000000012345B" and then 12345.
                txt_Codigo_Barra.Text = Mid(st_Codigo_Aux, 2, 14)
                txt_Codigo_Barra.Text = Trim(txt_Codigo_Barra.Text)
                txt_Codigo_Barra.Text = Val(txt_Codigo_Barra.Text)
                txt_Codigo_Barra.Focus()
                ' The code is focused and looked up as if typed into the barcode field.
                Ler_Codigo_Material()
            End If
            tim_LeitorBalanca.Enabled = True

        Catch Ex As Exception
            ' After an error, polling stays off and the scale menu item is re-enabled, so the user
            ' can start again by hand.
            tim_LeitorBalanca.Enabled = False
            mnu_Outras_Funcoes_Configurar_Balanca.Enabled = True

            Trata_Erros(Ex.Message + ControlChars.CrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub tim_Balcanca_Tick(sender As Object, e As EventArgs) Handles tim_Balcanca.Tick

        Try

            ' The device-library path is taken when Sclpars0.sys exists; ConfigBalanca.xml is
            ' checked only when it does not.
            If IO.File.Exists(My.Application.Info.DirectoryPath + "\Sclpars0.sys") Then
                Dim st_Codigo_Aux As String = String.Empty
                ' ObtemInformacao(0, 0) returns a status code, and each status from -1 to 3 is
                ' shown in both the status bar and the product label.
                Dim dPeso As Double = ObtemInformacao(0, 0)
                Select Case dPeso
                    Case -1
                        st_Status.Text = "O número da balança deve estar entre 0 e 7."
                        lbl_Produto.Text = "O número da balança deve estar entre 0 e 7."
                    Case 0
                        st_Status.Text = "Erro de leitura da balança."
                        lbl_Produto.Text = "Erro de leitura da balança."
                        ' On a read error, the reading is restarted through Busca_Peso_Balanca,
                        ' which ends and reopens the device session if it cannot open it directly.
                        Busca_Peso_Balanca()
                    Case 1
                        st_Status.Text = "Peso oscilando."
                        lbl_Produto.Text = "Peso oscilando."
                    Case 2
                        st_Status.Text = "Peso estável."
                        lbl_Produto.Text = "Peso estável."
                    Case 3
                        st_Status.Text = "Balança fora de range (sobrecarga/alívio de plataforma)"
                        lbl_Produto.Text = "Balança fora de range (sobrecarga/alívio de plataforma)"
                End Select

                ' Status 1 leaves the quantity as it is, so polling continues. Only status 2
                ' writes a weight. Any other status resets the quantity to "0,00".
                If dPeso = 1 Or dPeso = 2 Then
                    If dPeso = 2 Then
                        Dim st_Formatação As Object = "0."
                        ' The format gets one "0" after the point per unit returned by
                        ' ObtemInformacao(0, 8), so a return of 3 gives "0.000".
                        For X As Object = 1 To ObtemInformacao(0, 8)
                            st_Formatação += "0"
                        Next

                        txt_NrQuantidade.Text = Format(ObtemInformacao(0, 3), st_Formatação)
                        ' Polling stops and the menu item comes back only for a positive weight; a
                        ' zero reading keeps the timer running.
                        If txt_NrQuantidade.Text > 0 Then
                            tim_Balcanca.Enabled = False
                            lbl_Produto.Text = "Peso = " + txt_NrQuantidade.Text
                            mnu_Outras_Funcoes_Configurar_Balanca.Enabled = True
                        End If
                    End If
                Else
                    txt_NrQuantidade.Text = "0,00"
                End If
            ElseIf IO.File.Exists(My.Application.Info.DirectoryPath + "\ConfigBalanca.xml") Then
                Dim st_Codigo_Aux As String = String.Empty

                st_Status.Text = "Aguardando Peso."
                lbl_Produto.Text = "Aguardando Peso."
                ' On this path the timer is stopped on every tick, so each Busca_Peso_Balanca call
                ' gives a single read attempt.
                tim_Balcanca.Enabled = False
                Dim st_Porta As String = String.Empty
                Dim st_BaundRate As String = String.Empty
                Dim st_StopBits As String = String.Empty
                Dim st_Modelo As String = String.Empty

                Dim rds_ConfigBalanca As New DataSet

                rds_ConfigBalanca = RetornaConfiguracoesBalanca()
                ' Only the first row of the first table returned by RetornaConfiguracoesBalanca is
                ' used; with no table or no rows, every setting stays empty.
                If rds_ConfigBalanca.Tables.Count > 0 Then
                    If rds_ConfigBalanca.Tables(0).Rows.Count > 0 Then
                        st_Porta = rds_ConfigBalanca.Tables(0).Rows(0).Item("balanca_porta").ToString
                        st_BaundRate = rds_ConfigBalanca.Tables(0).Rows(0).Item("balanca_boudrate").ToString
                        st_StopBits = rds_ConfigBalanca.Tables(0).Rows(0).Item("balanca_stopbits").ToString
                        st_Modelo = rds_ConfigBalanca.Tables(0).Rows(0).Item("balanca_modelo").ToString
                    End If
                End If

                ' A blank port or baud rate means the configuration is reported as faulty and
                ' nothing is read.
                If Trim(st_Porta) <> "" And Trim(st_BaundRate) <> "" Then
                    ' The first model string passes an empty stop-bits value to LeDadosBalanca,
                    ' and the second passes the configured value.
                    If st_Modelo = "TOLEDO" Then
                        st_Codigo_Aux = LeDadosBalanca(st_Porta, st_BaundRate, "", st_Modelo)
                    ElseIf st_Modelo = "URANO" Then
                        st_Codigo_Aux = LeDadosBalanca(st_Porta, st_BaundRate, st_StopBits, st_Modelo)
                    ElseIf st_Modelo = "TOLEDOP05" Then
                        ' This model is read directly through BalancaToledo, whose Using block
                        ' disposes it after one read. The port number comes from text such as
                        ' "COM3", which gives 3. The method then returns early, skipping the
                        ' result handling below.
                        Using balancaToledo As New BalancaToledo(CInt(st_Porta.Replace("COM", "")), CInt(st_BaundRate), CInt(st_StopBits))
                            txt_NrQuantidade.Text = balancaToledo.LerPesoBalanca()
                        End Using
                        st_Status.Text = "Pronto"
                        lbl_Produto.Text = "Pronto"
                        Return
                    End If

                    ' "999999999" is the result this code treats as a configuration problem.
                    If st_Codigo_Aux <> "999999999" Then
                        If st_Codigo_Aux > 0 Then
                            ' A positive reading is divided by 1000, so "1250" becomes 1.25. A
                            ' reading of zero or less sets the quantity to "1,00" instead.
                            txt_NrQuantidade.Text = st_Codigo_Aux / 1000
                            lbl_Produto.Text = "Peso = " + txt_NrQuantidade.Text
                            mnu_Outras_Funcoes_Configurar_Balanca.Enabled = True
                        Else
                            txt_NrQuantidade.Text = "1,00"
                        End If
                    Else
                        st_Status.Text = "Arquivo de Configuração da Balança com problemas."
                        lbl_Produto.Text = "Arquivo de Configuração da Balança com problemas."
                    End If
                Else
                    st_Status.Text = "Arquivo de Configuração da Balança com problemas."
                    lbl_Produto.Text = "Arquivo de Configuração da Balança com problemas."
                End If
            End If

        Catch Ex As Exception

            ' Any failure stops polling and re-enables the scale menu item, as for the serial code
            ' reader.
            tim_Balcanca.Enabled = False
            mnu_Outras_Funcoes_Configurar_Balanca.Enabled = True

            Trata_Erros(Ex.Message + ControlChars.CrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Busca_Peso_Balanca()

        Try
            ' When neither configuration file exists, the scale model form opens instead of a
            ' reading starting.
            If IO.File.Exists(My.Application.Info.DirectoryPath + "\Sclpars0.sys") Or IO.File.Exists(My.Application.Info.DirectoryPath + "\ConfigBalanca.xml") Then

                If IO.File.Exists(My.Application.Info.DirectoryPath + "\Sclpars0.sys") Then
                    lbl_Produto.Text = "Aguardando Peso do Produto."
                    ' Opens a reading session for scale 0. Success disables the menu item, so a
                    ' second session cannot be started, and starts polling.
                    If InicializaLeitura(CShort(0)) = True Then
                        mnu_Outras_Funcoes_Configurar_Balanca.Enabled = False
                        tim_Balcanca.Enabled = True
                    Else
                        ' If opening fails, the session is ended and opening is tried once more.
                        ' An error message is shown if ending the session fails, and again if the
                        ' second open fails.
                        If FinalizaLeitura(0) = False Then
                            ExibeMsgErro(Me.Handle.ToInt32())
                        End If

                        If InicializaLeitura(CShort(0)) = True Then
                            mnu_Outras_Funcoes_Configurar_Balanca.Enabled = False
                            tim_Balcanca.Enabled = True
                        Else
                            ExibeMsgErro(Me.Handle.ToInt32())
                        End If
                    End If
                ElseIf IO.File.Exists(My.Application.Info.DirectoryPath + "\ConfigBalanca.xml") Then
                    ' On the XML path, only the timer starts. The menu item stays enabled, and the
                    ' tick routine reads the configuration itself.
                    tim_Balcanca.Enabled = True
                End If

            Else
                Centra_Pesquisa_Sem_Maximizar(frm_Modelo_Balanca)
            End If
        Catch Ex As Exception
            ' Any exception leaves polling off and the menu item enabled.
            tim_Balcanca.Enabled = False
            mnu_Outras_Funcoes_Configurar_Balanca.Enabled = True

            Trata_Erros(Ex.Message + ControlChars.CrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Both branches run the same configuration sequence. When Sclpars0.sys already exists it is
    ''' deleted first, so ConfiguraBalanca runs without it.
    ''' </summary>
    Private Sub Cria_Configuracao_Modelo_Balanca()
        Try

            Dim st_NomeBalanca As String = String.Empty
            Dim iModelo As Object, iPorta As Short, iVelocidade As Integer


            If IO.File.Exists(My.Application.Info.DirectoryPath + "\Sclpars0.sys") Then
                IO.File.Delete(My.Application.Info.DirectoryPath + "\Sclpars0.sys")

                ' Configura Balanca
                ConfiguraBalanca(0, Me.Handle.ToInt32())

                ' Configuração dos parâmetros de modelo e porta da Balança
                st_NomeBalanca = New String(ChrW(0), 50)

                ' The name buffer is pre-filled with 50 null characters before ObtemNomeBalanca is
                ' called, and the name is fetched only when ObtemParametrosBalanca returns True.
                If ObtemParametrosBalanca(0, iModelo, iPorta, iVelocidade) = True Then
                    ObtemNomeBalanca(CShort(iModelo), st_NomeBalanca)
                End If


            Else
                ConfiguraBalanca(0, Me.Handle.ToInt32())

                ' Configuração dos parâmetros de modelo e porta da Balança
                st_NomeBalanca = New String(ChrW(0), 50)

                If ObtemParametrosBalanca(0, iModelo, iPorta, iVelocidade) = True Then
                    ObtemNomeBalanca(CShort(iModelo), st_NomeBalanca)
                End If

            End If


            iModelo = Nothing
            iPorta = Nothing
            iVelocidade = Nothing
            st_NomeBalanca = Nothing

        Catch Ex As Exception
            Trata_Erros(Ex.Message + ControlChars.CrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub mnu_Outras_Funcoes_Configurar_Modelo_Balanca_Click(sender As Object, e As EventArgs) Handles mnu_Outras_Funcoes_Configurar_Modelo_Balanca.Click
        ' Unlike the other handlers, this one has no Try block, so an exception from opening the
        ' form is not routed through Trata_Erros.
        Centra_Pesquisa_Sem_Maximizar(frm_Modelo_Balanca)
    End Sub

    Private Sub pnl_Pagamento_MouseDown(sender As Object, e As MouseEventArgs) Handles pnl_Pagamento.MouseDown
        ' 161 is WM_NCLBUTTONDOWN and 2 is HTCAPTION, so the window treats a press on the panel as
        ' a press on its title bar.
        Dim WM_NCLBUTTONDOWN As Integer = 161
        Dim HTCAPTION As Integer = 2
        ' Mouse capture is released first so the panel does not keep the mouse and the window can
        ' take over the drag.
        Me.pnl_Pagamento.Capture = False
        Dim m As Message = Message.Create(Me.pnl_Pagamento.Handle, WM_NCLBUTTONDOWN, New IntPtr(HTCAPTION), IntPtr.Zero)
        ' Passing the message to the form's default window procedure starts the system move loop,
        ' so dragging the panel moves the window.
        Me.DefWndProc(m)
    End Sub

    Private Sub mnu_Fiscal_TEF_Pagamento_Avulso_Click(sender As Object, e As EventArgs) Handles mnu_Fiscal_TEF_Pagamento_Avulso.Click
        Try

            ' False selects the plain standalone payment, while the advance handler below passes
            ' True to the same routine.
            Recebimento_Avulso_TEF(False)
        Catch Ex As Exception
            Trata_Erros(Ex.Message + ControlChars.CrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub mnu_Fiscal_TEF_Adiantamento_Click(sender As Object, e As EventArgs) Handles mnu_Fiscal_TEF_Adiantamento.Click
        Try

            Recebimento_Avulso_TEF(True)
        Catch Ex As Exception
            Trata_Erros(Ex.Message + ControlChars.CrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Function FormatarCasasDecimais(Valor As String, NumeroCasasDecimais As Integer) As String
        Dim valorFormatado As Double

        valorFormatado = If(Variaveis.IndicadorArredondamentoTruncamento = 1,
                            Funcoes.TruncarValor(CDec(Valor), NumeroCasasDecimais),
                            Funcoes.ToDouble(Valor, 0))

        ' The number is then formatted with the pattern GetFormatacaoCasasDecimais builds for the
        ' same number of places, so the conversion and the display use the same place count.
        Return Format(valorFormatado, GetFormatacaoCasasDecimais(NumeroCasasDecimais))
    End Function

#End Region
End Class

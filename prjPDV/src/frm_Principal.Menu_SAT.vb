' Handles the fiscal and SAT menu actions of the main sales form and builds the PAF-ECF conference
' message from the printer's coupon number. Most menu handlers first check Get_Cupom_Aberto(True),
' so nothing runs while a coupon is open. Several of them go through the credit-authorization form
' and open their target only when X_Autorizou_Credito comes back true. The SAT routines make a
' session number, read the activation code for the current company and branch from
' TBL_SAT_ATIVACAO, call EquipamentoSAT, and pass any non-empty reply to Grava_Retorno, which logs
' it and then shows it. Shared form fields such as Vl_Total, the ECF registration numbers,
' frm_Chamou and PDVSat are read and rewritten here, so the order of calls matters.
Imports Mivorio.Empresarial
Imports Mivorio.Empresaria.DBO
Imports prj_PDV.SATCFe

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the shared field Mensagem_Conferencia_PAFECF, but only when UF_PDV is "PB". For any
    ''' other state the field keeps its earlier value. Along the way it rewrites Vl_Total,
    ''' Nr_CNPJ_ECF and Nr_IE_ECF in place, so callers see those fields already reformatted
    ''' afterwards.
    ''' </summary>
    Private Sub Monta_Mensagem_Conferencia_PAFECF(ByRef UF_PDV As String)
        Try

            Dim MF_Adicional As String = String.Empty
            Dim COO As String = String.Empty
            Dim Data_Cupom As String = String.Empty
            Dim lMFD As String = String.Empty
            Dim Retorno_Urano As String = String.Empty
            Dim Texto As String = String.Empty
            Dim Flag_DT_Cupom As String = String.Empty

            '* Busca Data/Hora
            Data_Cupom = Space(10)
            ' The driver calls below write into the string they are given, so each output is
            ' pre-sized to the width that driver fills. In one branch only the first six of the 84
            ' characters of Texto are kept as the coupon number.
            COO = Space(6)
            lMFD = Space(6)
            Retorno_Urano = Space(6)
            Texto = Space(84)
            Flag_DT_Cupom = Space(3)

            ' Replaces the blank buffer with the server's date and time. The slashes are stripped
            ' from it later when the message is built.
            Data_Cupom = Busca_DataHora_Servidor(1)

            ' Cuts the last four characters before converting, so the raw value "12345678" becomes
            ' 1234 and then "1,234.00" (separators depend on the culture). This expects Vl_Total
            ' in its raw form. A second call on the already formatted value would cut four more
            ' characters.
            Vl_Total = Format(CDbl(Mid(Vl_Total, 1, (Len(Vl_Total)) - 4)), "Standard")

            ' Strips punctuation in place from both registration numbers, so later readers of
            ' these shared fields get digits only. The first nine characters of the cleaned state
            ' registration go into the message.
            Nr_CNPJ_ECF = Replace(Nr_CNPJ_ECF, ".", "")
            Nr_CNPJ_ECF = Replace(Nr_CNPJ_ECF, "/", "")
            Nr_CNPJ_ECF = Replace(Nr_CNPJ_ECF, "-", "")

            Nr_IE_ECF = Replace(Nr_IE_ECF, ".", "")
            Nr_IE_ECF = Replace(Nr_IE_ECF, "/", "")
            Nr_IE_ECF = Replace(Nr_IE_ECF, "-", "")

            ' Each printer model reads the current coupon number through its own driver call. If
            ' no case matches, COO keeps its six spaces.
            Select Case Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro
                    COO = ImpressoraECF.Cupom.Numero
                Case ModeloImpressora.Daruma 'Daruma
                    ' The value 26 is passed as the information selector for the driver call. The
                    ' result lands in lMFD and is copied to COO.
                    MF_Adicional = 26
                    iRetorno = rRetornarInformacao_ECF_Daruma(MF_Adicional, lMFD)
                    COO = lMFD
                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet 'Elgin/Urano
                    ' If the driver query fails, the whole routine exits here and the conference
                    ' message is not built or changed.
                    If Not Urano_ECF.FiscNet_Obtem_Retornos(Retorno_Urano, "Abrir Cupom", "LeInteiro", "NomeInteiro", "COO", 7, True) Then Exit Sub
                    COO = Retorno_Urano
                Case ModeloImpressora.Epson 'Epson
                    iRetorno = EPSON_Obter_Contadores(Texto)
                    COO = Mid(Texto, 1, 6)
                Case ModeloImpressora.ElginX5 'Elgin
                    iRetorno = Elgin_NumeroCupom(COO)
                Case ModeloImpressora.Sweda
                    iRetorno = ECF_RetornaCOO(COO)
                Case ModeloImpressora.PririroUsb 'Pririro
                    ' Pririro writes seven characters. CInt drops the leading zeros, so "0001234"
                    ' becomes "1234".
                    COO = Space(7)
                    iRetorno = Pririro_FI_NumeroCupom(COO)
                    ' Assigning the Integer back to the String COO leaves the number without
                    ' padding. The message below pads it again to six digits.
                    COO = CInt(COO)
            End Select

            Select Case UF_PDV
                Case "PB"
                    Select Case Codigo_Modelo_Impressora
                        Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                            ' These two models get a single-line message with no accented
                            ' characters. Every other model gets the two-line version with a CR/LF
                            ' break. In both versions COO 1234 is written as "001234". With a
                            ' comma decimal separator, a total of 1234 formats as "0001234,00" and
                            ' loses the comma, giving "000123400".
                            Mensagem_Conferencia_PAFECF = "PARAIBA LEGAL - RECEITA CIDADA TORPEDO PREMIADO:" & Mid(Nr_IE_ECF, 1, 9) & " " & Replace(Data_Cupom, "/", "") & " " & Format(CDbl(COO), "000000") & " " & Replace(Format(CDbl(Vl_Total), "#0000000.00"), ",", "")
                        Case Else
                            Mensagem_Conferencia_PAFECF = "PARAÍBA LEGAL - RECEITA CIDADÃ" & Chr(13) & Chr(10) & "TORPEDO PREMIADO:" & Mid(Nr_IE_ECF, 1, 9) & " " & Replace(Data_Cupom, "/", "") & " " & Format(CDbl(COO), "000000") & " " & Replace(Format(CDbl(Vl_Total), "#0000000.00"), ",", "")
                    End Select
            End Select

            Data_Cupom = Nothing
            COO = Nothing
            lMFD = Nothing
            Retorno_Urano = Nothing
            Texto = Nothing
            Flag_DT_Cupom = Nothing

        Catch ex As Exception
            ' Any conversion or driver failure above ends up here. Mensagem_Conferencia_PAFECF
            ' then keeps whatever value it had before the call.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the PAF-ECF configuration only after the credit-authorization form has set
    ''' X_Autorizou_Credito. frm_Chamou is set first so the shared authorization form can tell which
    ''' menu asked for it.
    ''' </summary>
    Private Sub mnu_Cadastros_PAF_ECF_Click(sender As Object, e As EventArgs) Handles mnu_Cadastros_PAF_ECF.Click
        Try
            '* Se algum cupom estiver aberto no PAF-ECF não chama a rotina
            If Not Get_Cupom_Aberto(True) Then
                frm_Chamou = Me.Name & "_Cadastros_PAF_ECF"
                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                If X_Autorizou_Credito Then
                    Call Centra_Pesquisa_Sem_Maximizar(frm_Configuracao_PAFECF)
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the reply to the SAT log first and only then shows it, so the log entry exists even
    ''' if building the message fails. Element 0 of the reply is never shown.
    ''' </summary>
    Public Sub Grava_Retorno(metodo As String, Sessao As Integer, retorno As String())
        Dim Mensagem As String = String.Empty

        Try

            LogRetornoSAT.Gravar(Codigo_Empresa, Codigo_Filial, metodo, Sessao, retorno, Nothing)

            ' A reply with five or more elements also carries the Sefaz code and text at indices 3
            ' and 4. A shorter reply shows only the equipment code and text at indices 1 and 2. A
            ' reply with fewer than three elements throws on the index and is handled by the catch
            ' after the log has already been written.
            If retorno.Length > 4 Then
                Mensagem = "Equipamento retornou código: " & retorno(1) & vbNewLine &
                                       "Mensagem: " & retorno(2) & vbNewLine &
                                       "Sefaz retornou código: " & retorno(3) & vbNewLine &
                                       "Mensagem: " & retorno(4)
            Else
                Mensagem = "Equipamento retornou código: " & retorno(1) & vbNewLine &
                                   "Mensagem: " & retorno(2)
            End If

            MsgBox(Mensagem, vbOKOnly + vbInformation, My.Application.Info.Title)

            Mensagem = Nothing

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sends a software update command to the SAT equipment. On the success path the loading
    ''' indicator started here stays open, and mnu_Atualiza_Software_SAT_Click closes it after this
    ''' returns.
    ''' </summary>
    Public Sub Atualizar_SAT()

        Dim retorno As String()
        Dim chave = String.Empty
        Dim Sessao As Integer
        Dim SATCFe As AtivacaoSAT

        Try
            st_Status.Text = "Aguarde... Atualizando SAT."

            SATCFe = AtivacaoSAT.Novo(Codigo_Empresa, Codigo_Filial)

            ' The same session number goes to the equipment and to Grava_Retorno, so the logged
            ' reply can be matched to this command.
            Sessao = EquipamentoSAT.GeraNumeroSessao

            Loading_Inicia()

            ' The activation code is looked up for the current company and branch. It is required
            ' by every SAT command in this file.
            chave = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_ATIVACAO", "TBL_SAT_ATIVACAO", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)

            ' A blank activation code stops the routine before anything is sent. The indicator is
            ' closed here because the normal exit does not close it.
            If Trim(chave) = "" Then
                MsgBox("Não encontrada chave de ativação. Configurações não enviadas." & vbNewLine &
                       "Por favor, verifique tela de Ativação!", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Loading_Fim()
                Exit Sub
            End If

            retorno = EquipamentoSAT.AtualizarSoftwareSAT(Sessao, chave)

            ' An empty reply is reported directly and nothing is logged. Only non-empty replies go
            ' through Grava_Retorno.
            If retorno.Length > 0 Then
                Grava_Retorno("AtualizarSoftwareSAT", Sessao, retorno)
            Else
                MsgBox("A operação de Atualização retornou um valor nulo!", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, My.Application.Info.Title)
            End If

            st_Status.Text = "Pronto."

            retorno = Nothing
            chave = Nothing
            Sessao = Nothing
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same steps as Atualizar_SAT but sends the block command. This routine closes the
    ''' loading indicator itself on both the early-exit path and the normal path.
    ''' </summary>
    Public Sub Bloquear_SAT()
        Dim Sessao As Integer
        Dim retorno As Array
        Dim chave = String.Empty

        ' The session number is made outside the Try, so a failure while generating it is not
        ' passed to Trata_Erros.
        Sessao = EquipamentoSAT.GeraNumeroSessao
        chave = String.Empty

        Try
            st_Status.Text = "Aguarde... Bloqueando SAT."

            Loading_Inicia()

            chave = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_ATIVACAO", "TBL_SAT_ATIVACAO", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)

            If Trim(chave) = "" Then
                MsgBox("Não encontrada chave de ativação. Bloqueio não executado." & vbNewLine &
                       "Por favor, verifique tela de Ativação!", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Loading_Fim()
                Exit Sub
            End If

            ' The reply is declared as Array and is handed to Grava_Retorno, which takes String().
            retorno = EquipamentoSAT.BloquearSAT(Sessao, chave)

            If retorno.Length > 0 Then
                Grava_Retorno("BloquearSAT", Sessao, retorno)
            Else
                MsgBox("A operação de bloqueio retornou um valor nulo!", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, My.Application.Info.Title)
            End If

            Loading_Fim()

            st_Status.Text = "Pronto."
            Sessao = Nothing
            retorno = Nothing

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of Bloquear_SAT for the unblock command, using the same activation-code lookup,
    ''' session handling and reply handling.
    ''' </summary>
    Public Sub Desbloquear_SAT()
        Dim Sessao As Integer
        Dim retorno As Array
        Dim chave = String.Empty

        Sessao = EquipamentoSAT.GeraNumeroSessao
        chave = String.Empty

        Try
            st_Status.Text = "Aguarde... Desbloqueando SAT."

            Loading_Inicia()

            chave = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_ATIVACAO", "TBL_SAT_ATIVACAO", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)

            If Trim(chave) = "" Then
                MsgBox("Não encontrada chave de ativação. Desbloqueio não efetuado." & vbNewLine &
                       "Por favor, verifique tela de Ativação!", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Loading_Fim()
                Exit Sub
            End If

            ' The unblock command needs the same activation code that the block command used.
            retorno = EquipamentoSAT.DesbloquearSAT(Sessao, chave)

            If retorno.Length > 0 Then
                Grava_Retorno("DesbloquearSAT", Sessao, retorno)
            Else
                MsgBox("A operação de desbloqueio retornou um valor nulo!", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, My.Application.Info.Title)
            End If

            Loading_Fim()

            st_Status.Text = "Pronto."

            Sessao = Nothing
            retorno = Nothing

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Clears frm_Chamou after the management form returns, so no caller tag is left behind for the
    ''' next form that reads it.
    ''' </summary>
    Private Sub mnu_Fiscal_SATCFe_Gerenciar_Click(sender As Object, e As EventArgs) Handles mnu_Fiscal_SATCFe_Gerenciar.Click
        '* Se algum cupom estiver aberto no PAF-ECF não chama a rotina
        If Not Get_Cupom_Aberto(True) Then
            Call Centra_Detalhamento_Sem_Maximizar(frm_SATCFe_Gerenciamento, 1)
            frm_Chamou = ""
        End If
    End Sub

    ''' <summary>
    ''' Pressing Enter in the unit-price box sells the current item at once. Focus then goes back to
    ''' the barcode box for the next scan.
    ''' </summary>
    Private Sub txt_VlUnitario_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlUnitario.KeyPress
        Try
            If e.KeyChar = Chr(13) Then
                Vender_Item_Global(False, False, True, 0, False, "")
                txt_Codigo_Barra.Focus()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the SAT log query only when no coupon is open. Unlike the configuration menus, it asks
    ''' for no credit authorization.
    ''' </summary>
    Private Sub mnu_Fiscal_SAT_ConsultaLOG_Click(sender As Object, e As EventArgs) Handles mnu_Fiscal_SAT_ConsultaLOG.Click
        '* Se algum cupom estiver aberto no PAF-ECF não chama a rotina
        If Not Get_Cupom_Aberto(True) Then
            Call Centra_Detalhamento_Sem_Maximizar(frm_SATCFe_Consulta_LOG, 1)
        End If
    End Sub

    ''' <summary>
    ''' Works like the SAT management menu: it opens the form and clears frm_Chamou when the form
    ''' returns.
    ''' </summary>
    Private Sub mnu_Fiscal_NFCe_Gerenciar_Click(sender As Object, e As EventArgs) Handles mnu_Fiscal_NFCe_Gerenciar.Click
        '* Se algum cupom estiver aberto no PAF-ECF não chama a rotina
        If Not Get_Cupom_Aberto(True) Then
            Call Centra_Detalhamento_Sem_Maximizar(frm_NFCe_Gerenciamento, 1)
            frm_Chamou = ""
        End If
    End Sub

    ''' <summary>
    ''' Network interface configuration is guarded by both the open-coupon check and the
    ''' credit-authorization form.
    ''' </summary>
    Private Sub mnu_ConfiguracaoInterfaceRedeSATCFe_Click(sender As Object, e As EventArgs) Handles mnu_ConfiguracaoInterfaceRedeSATCFe.Click
        Try
            '* Se algum cupom estiver aberto no PAF-ECF não chama a rotina
            If Not Get_Cupom_Aberto(True) Then
                frm_Chamou = Me.Name
                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                If X_Autorizou_Credito Then
                    Call Centra_Detalhamento_Sem_Maximizar(frm_Interface_Rede, 1)
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sets frm_Chamou to the form name before opening the XML management form, which the SAT file
    ''' management menu below does not do.
    ''' </summary>
    Private Sub mnu_SAT_Gerenciar_XML_ClicK(sender As Object, e As EventArgs) Handles mnu_SAT_Gerenciar_XML.Click
        Try
            '* Se algum cupom estiver aberto no PAF-ECF não chama a rotina
            If Not Get_Cupom_Aberto(True) Then
                frm_Chamou = Me.Name
                Call Centra_Detalhamento_Sem_Maximizar(frm_SATCFe_Gerenciamento_Arquivo_XML, 1)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Changing the activation code is guarded by both the open-coupon check and the
    ''' credit-authorization form.
    ''' </summary>
    Private Sub mnu_SAT_TrocaCodigoAtivacao_Click(sender As Object, e As EventArgs) Handles mnu_SAT_TrocaCodigoAtivacao.Click
        Try
            '* Se algum cupom estiver aberto no PAF-ECF não chama a rotina
            If Not Get_Cupom_Aberto(True) Then

                frm_Chamou = Me.Name
                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                If X_Autorizou_Credito Then
                    Call Centra_Detalhamento_Sem_Maximizar(frm_SATCFe_TrocaCodigoAtivacao, 1)
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Calls Loading_Fim whether or not Atualizar_SAT ran. This closes the indicator that
    ''' Atualizar_SAT leaves open on its success path.
    ''' </summary>
    Private Sub mnu_Atualiza_Software_SAT_Click(sender As Object, e As EventArgs) Handles mnu_Atualiza_Software_SAT.Click
        Try
            st_Status.Text = "Aguarde...Consultando Status do Equipamento SAT."

            '* Se algum cupom estiver aberto no PAF-ECF não chama a rotina
            If Not Get_Cupom_Aberto(True) Then
                Atualizar_SAT()
            End If

            Loading_Fim()

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The SAT registration form opens only after authorization succeeds.
    ''' </summary>
    Private Sub mnu_Fiscal_SATCFe_Cadastro_Click(sender As Object, e As EventArgs) Handles mnu_Fiscal_SATCFe_Cadastro.Click
        Try
            '* Se algum cupom estiver aberto no PAF-ECF não chama a rotina
            If Not Get_Cupom_Aberto(True) Then
                frm_Chamou = Me.Name
                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                If X_Autorizou_Credito Then
                    Centra_Detalhamento_Sem_Maximizar(frm_Cadastro_SATCFe, 1)
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs even while a coupon is open, since there is no Get_Cupom_Aberto check. It uses a local
    ''' instance, so PDVSat is left untouched.
    ''' </summary>
    Private Sub mnu_Fiscal_SATCFe_Consulta_Status_Click(sender As Object, e As EventArgs) Handles mnu_Fiscal_SATCFe_Consulta_Status.Click
        Try
            st_Status.Text = "Aguarde...Consultando Status do Equipamento SAT."

            Dim SATCFe As AtivacaoSAT = AtivacaoSAT.Novo(Codigo_Empresa, Codigo_Filial)

            SATCFe.ConsultarSAT()

            Loading_Fim()

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the shared PDVSat with a new instance for the current company and branch before
    ''' querying the last session. Later handlers that use PDVSat will act on this instance.
    ''' </summary>
    Private Sub mnu_Fiscal_SATCFe_Consulta_Ultima_Sessao_Click(sender As Object, e As EventArgs) Handles mnu_Fiscal_SATCFe_Consulta_Ultima_Sessao.Click

        Try
            st_Status.Text = "Aguarde...Consultando Ultima Sessão do Equipamento SAT."

            PDVSat = AtivacaoSAT.Novo(Codigo_Empresa, Codigo_Filial)

            PDVSat.ConsultarNumeroSessao()

            Loading_Fim()

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Uses PDVSat as it stands and creates no new instance, so it acts on whatever instance was
    ''' last stored in that field.
    ''' </summary>
    Private Sub mnu_Fiscal_SATCFe_Consulta_Comunicacao_AC_SAT_Click(sender As Object, e As EventArgs) Handles mnu_Fiscal_SATCFe_Consulta_Comunicacao_AC_SAT.Click

        Try
            st_Status.Text = "Aguarde...Consultando Status do Equipamento SAT."

            PDVSat.ConsultarStatusOperacional()

            Loading_Fim()

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Like the last-session query, this stores a fresh instance in PDVSat before running the
    ''' end-to-end test.
    ''' </summary>
    Private Sub mnu_Fiscal_SATCFe_Consulta_Teste_Fim_a_Fim_Click(sender As Object, e As EventArgs) Handles mnu_Fiscal_SATCFe_Consulta_Teste_Fim_a_Fim.Click
        Try
            st_Status.Text = "Aguarde... Realizando Teste Fim-a-Fim."

            PDVSat = AtivacaoSAT.Novo(Codigo_Empresa, Codigo_Filial)

            PDVSat.TesteFimAFim()

            Loading_Fim()

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Blocking is allowed only when no coupon is open. All other checks happen inside
    ''' Bloquear_SAT.
    ''' </summary>
    Private Sub mnu_Bloquear_SAT_Click(sender As Object, e As EventArgs) Handles mnu_Bloquear_SAT.Click
        '* Se algum cupom estiver aberto no PAF-ECF não chama a rotina
        If Not Get_Cupom_Aberto(True) Then
            Bloquear_SAT()
        End If

    End Sub

    ''' <summary>
    ''' Unblocking is allowed only when no coupon is open. All other checks happen inside
    ''' Desbloquear_SAT.
    ''' </summary>
    Private Sub mnu_Desbloquear_SAT_Click(sender As Object, e As EventArgs) Handles mnu_Desbloquear_SAT.Click
        '* Se algum cupom estiver aberto no PAF-ECF não chama a rotina
        If Not Get_Cupom_Aberto(True) Then
            Desbloquear_SAT()
        End If
    End Sub

    ''' <summary>
    ''' Opens the same XML management form as mnu_SAT_Gerenciar_XML_ClicK, but leaves frm_Chamou
    ''' unchanged.
    ''' </summary>
    Private Sub mnu_Fiscal_SAT_Gerenciamento_Arquivo_SATCFE_Click(sender As Object, e As EventArgs) Handles mnu_Fiscal_SAT_Gerenciamento_Arquivo_SATCFE.Click
        '* Se algum cupom estiver aberto no PAF-ECF não chama a rotina
        If Not Get_Cupom_Aberto(True) Then
            Call Centra_Detalhamento_Sem_Maximizar(frm_SATCFe_Gerenciamento_Arquivo_XML, 1)
        End If
    End Sub

    ''' <summary>
    ''' Reads the last document time, the coupon number and the coupon counter from a Pririro
    ''' printer into the three ByRef arguments.
    ''' </summary>
    Private Sub BuscarInformacoesNovoCupomPririroUsb(ByRef DtHr_Ultimo_Cupom As String, ByRef Nr_Cupom As String, ByRef Cupom_Emitidos As String)
        ' The driver writes into these strings, so each is pre-sized: 13 characters for the
        ' timestamp and 7 for each counter.
        DtHr_Ultimo_Cupom = Space(13)
        Nr_Cupom = Space(7)
        Cupom_Emitidos = Space(7)

        iRetorno = Pririro_FI_DataHoraUltimoDocumentoMFD(DtHr_Ultimo_Cupom)
        ' A return other than 1 is passed to the printer error check with a label naming the call.
        ' Execution then continues to the next read either way.
        If iRetorno <> 1 Then Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Abrir Cupom - Pririro_FI_DataHoraUltimoDocumentoMFD", True)
        ' Regroups the first twelve characters in pairs. For example, "123456789012" becomes
        ' "12/34/56 78:90:12", and the thirteenth character is dropped.
        DtHr_Ultimo_Cupom = Mid(DtHr_Ultimo_Cupom, 1, 2) & "/" & Mid(DtHr_Ultimo_Cupom, 3, 2) & "/" & Mid(DtHr_Ultimo_Cupom, 5, 2) & " " & Mid(DtHr_Ultimo_Cupom, 7, 2) & ":" & Mid(DtHr_Ultimo_Cupom, 9, 2) & ":" & Mid(DtHr_Ultimo_Cupom, 11, 2)

        iRetorno = Pririro_FI_NumeroCupom(Nr_Cupom)
        If iRetorno <> 1 Then Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Abrir Cupom - Pririro_FI_NumeroCupom", True)
        ' Converting through CInt removes leading zeros, so "0000042" comes back as "42". A
        ' non-numeric reply throws here, and this routine has no catch of its own.
        Nr_Cupom = CInt(Nr_Cupom)

        ' Unlike the coupon number, the counter is returned as the raw seven-character string with
        ' its padding kept.
        iRetorno = Pririro_FI_ContadorCupomFiscalMFD(Cupom_Emitidos)
        If iRetorno <> 1 Then Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Abrir Cupom - Pririro_FI_ContadorCupomFiscalMFD", True)

    End Sub

End Class

' Sends one or more point-of-sale sales (TBL_PDV rows) to a SAT device as CF-e XML, or cancels
' one, and stores the device's reply on the sale. Load reads the global frm_Nome and uses it to
' pick the sale code (Cod_Lancamento) or the batch list (listaCupom), the button caption, the form
' size and which controls are enabled. The button click then dispatches on that caption. A
' transmission updates the sale row, looks up the equipment code, activation key and signature,
' builds and serializes a CFe object, sends the file contents through EquipamentoSAT, and passes
' the reply array to TratarRetorno. When the reply carries the accepted code, the array also goes
' to AtualizarDadosSatCupom, Grava_XML_DataBase and the DANFE report. Parameterized writes go
' through ExecutarComando, whose '?' placeholders must match its values in order.
Imports System.IO
Imports System.Text
Imports ADODB

Public Class frm_SATCFe_Transmitir

    ''' <summary>
    ''' Sale code for the single-sale path, cancellation, FormClosed and the TratarRetorno fallback.
    ''' Load sets it from the status bar or the grid row, and leaves it at 0 for the batch origin.
    ''' </summary>
    Dim Cod_Lancamento As Long = 0
    ''' <summary>
    ''' Filled by Transmitir_SATCFe from TBL_SAT_ATIVACAO for the current company and branch, and
    ''' passed to Monta_Dados_Venda.
    ''' </summary>
    Dim codEquipamento As String = String.Empty
    ''' <summary>
    ''' Copy of frm_Nome taken at Load. Transmit logic reads this copy rather than the global,
    ''' because the global can change while the form is open.
    ''' </summary>
    Dim Nome_Origem As String = String.Empty

    ''' <summary>
    ''' Batch of sale codes. When it holds any entry, Transmitir_SATCFe loops over it instead of
    ''' using Cod_Lancamento. Load may replace it with the management form's list object itself, not
    ''' a copy.
    ''' </summary>
    Public listaCupom As New List(Of Integer)

    ''' <summary>
    ''' Shared, so all instances see one value; it is passed as the last argument of
    ''' Monta_Dados_Venda in both transmit paths.
    ''' </summary>
    Private Shared NR_IMPRESSORA_SWEDA As String = "3"

    '----------------------------------------------------------------------------------------------------------------------------------------------------
    '--FORMULÁRIO DE TRANSMITIR SAT CF-e
    '----------------------------------------------------------------------------------------------------------------------------------------------------
    Private Sub frm_SATCFe_Transmitir_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Runs on every close, including the closes that follow a successful transmit or cancel,
        ' so the row always gets the combo's current emission type and the series.
        Try
            ' Mid takes the first character of the emission type, e.g. "1-EMISSÃO NORMAL" gives 1.
            ' An error here is reported and the form still closes.
            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET NR_TIPO_NFE = " & Mid(cmb_Tipo_Emissao_SATCFe.Text, 1, 1) & ", CD_SERIE_NF = " & Cd_Serie_SAT_CFe & " WHERE CD_PDV = " & Cod_Lancamento)
            ' Called after the UPDATE so the hash is computed from the row as just written.
            GravarMD5($"CD_PDV = {Cod_Lancamento}", "TBL_PDV", "")
            Libera_Form(Me)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on the caption that Load assigned. The "Consultar SAT CF-e" caption matches a
    ''' case with no body, so that click only toggles the button.
    ''' </summary>
    Private Sub btn_Transmitir_Click(sender As Object, e As EventArgs) Handles btn_Transmitir.Click
        ' Disabled while the operation runs, so a second click cannot start a second send for the
        ' same sale before the first returns.
        btn_Transmitir.Enabled = False

        Select Case btn_Transmitir.Text
            Case "Transmitir SAT CF-e"
                Transmitir_SATCFe()
            Case "Cancelar SAT CF-e"
                Cancelar_SATCFe()
            Case "Consultar SAT CF-e"
        End Select

        btn_Transmitir.Enabled = True
    End Sub

    Private Sub Transmitir_SATCFe()
        ' A session number is generated per click; the batch loop takes a new one for each cupom.
        Dim numeroSessao As Integer = EquipamentoSAT.GeraNumeroSessao()

        Try
            ' Only adds an error to the provider; the actual stop happens in the
            ' Verifica_ErrorProvider check below, which also catches errors left by
            ' txt_Frete_Validating.
            If Not IsNumeric(txt_Frete.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "Código do Frete é Obrigatório.")
            End If

            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then 'VERIFICAR A EXISTÊNCIA DE ERROS NA VALIDAÇÃO DOS CAMPOS
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            ' Answering Yes only switches this flag, which adds the SEFAZ-SP notice below; the
            ' update and send steps after it run the same way either way.
            Dim transmitirCFeNormal As Boolean = True

            Select Case Nome_Origem
                Case "frm_Principal_Transmitir"
                    ' Index 1 is the second entry of the emission type combo, which
                    ' Get_Dados_SATCFe also selects for non-normal documents. Answering No
                    ' abandons the whole transmission.
                    If cmb_Tipo_Emissao_SATCFe.SelectedIndex = 1 Then
                        If MsgBox("IMPRIMIR DANFE SAT CF-e EM CONTINGÊNCIA [OFF-LINE]?", MsgBoxStyle.YesNo + MsgBoxStyle.Question,
                        My.Application.Info.Title) = MsgBoxResult.Yes Then
                            transmitirCFeNormal = False
                        Else
                            Exit Sub
                        End If
                    End If
            End Select

            If Not transmitirCFeNormal Then
                MsgBox("A TRANSMISSÃO DO SAT CF-e DEVE SER REALIZADA VIA SITE SEFAZ-SP " & vbNewLine &
                    "DE ACORDO COM O PRAZO DA LEGISLAÇÃO EM VIGOR." & vbNewLine,
                    vbInformation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            End If

            'Listas cupons a serem atualizados, por ex. ECF + SAT-CFe
            If listaCupom.Count > 0 Then
                ' Each pass repeats the single-sale path further down, with codCupom in place of
                ' Cod_Lancamento, and passes the cupom to TratarRetorno. Any Exit Sub inside the
                ' loop stops the remaining cupons as well.
                For Each codCupom As Integer In listaCupom
                    ' For the MFe model, the XML generation for this cupom is delegated to
                    ' gerarXmlEnvioMFe and the SAT steps below are skipped.
                    If Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe Then  'IMPRESSORA MFe
                        gerarXmlEnvioMFe(codCupom, cmb_Modelo_Impressao.Text)

                        Me.Close()

                    Else
                        ' Only the two TBL_PDV updates sit between Transacao_Iniciar and
                        ' Transacao_Finalizar; the lookups and the send run outside that pair.
                        Transacao_Iniciar(Me)

                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Dados Cupom Fiscal."
                        Application.DoEvents()

                        ' The combo is disabled by Get_Dados_SATCFe when the stored type is not 1.
                        ' In that case the update leaves NR_TIPO_NFE as stored, and only the date,
                        ' freight and series are written.
                        If cmb_Tipo_Emissao_SATCFe.Enabled Then
                            ' The freight code is bound as the only '?' parameter; the emission
                            ' type digit, the series and the sale code are concatenated into the
                            ' text.
                            ExecutarComando("UPDATE DBO.TBL_PDV SET DT_CUPOM_FISCAL = GETDATE(), NR_TIPO_NFE = " & Mid(cmb_Tipo_Emissao_SATCFe.Text, 1, 1) & ", CD_FRETE = ?, CD_SERIE_NF = " & Cd_Serie_SAT_CFe & " WHERE CD_PDV = " & codCupom, txt_Frete.Text)
                        Else
                            ExecutarComando("UPDATE DBO.TBL_PDV SET DT_CUPOM_FISCAL = GETDATE(), CD_FRETE = ?, CD_SERIE_NF = " & Cd_Serie_SAT_CFe & " WHERE CD_PDV = " & codCupom, txt_Frete.Text)
                        End If

                        Transacao_Finalizar(Me)

                        ' A non-numeric result, including an empty one, means no activated
                        ' equipment row for this company and branch, and the transmission stops
                        ' here.
                        codEquipamento = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_EQUIPAMENTO", "TBL_SAT_ATIVACAO", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)

                        If Not IsNumeric(codEquipamento) Then
                            MsgBox("Código do equipamento não localizado." & vbNewLine &
                               "Verifique equipamento ativado.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                            Exit Sub
                        End If

                        ' Any value that is not blank after Trim is accepted; it is passed as is
                        ' to EnviarDadosVenda.
                        Dim chaveAtivacao As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_ATIVACAO", "TBL_SAT_ATIVACAO", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)

                        If Trim(chaveAtivacao) = "" Then
                            MsgBox("Não encontrada chave de ativação. Configurações não enviadas." & vbNewLine &
                               "Por favor, verifique tela de Ativação!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                            Exit Sub
                        End If

                        'distribui, monta o dados
                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados Venda."
                        Application.DoEvents()

                        Dim cfe As New nMivorio.SATCFe.CFe.CFe

                        Dim retorno() As String
                        Dim caminhoArquivoEnvio As String = String.Empty
                        Dim caminhoArquivoRetorno As String = String.Empty

                        ' CarregaAssinatura runs first and may return an empty string after
                        ' warning the user; Monta_Dados_Venda still receives it and decides
                        ' success through its Boolean result.
                        If Monta_Dados_Venda(cfe, codCupom, CarregaAssinatura(), codEquipamento, NR_IMPRESSORA_SWEDA) Then
                            ' The key is saved to DS_CHAVE_CONSULTA_SAT before sending. It also
                            ' names the serialized file and the return file, so all three stay
                            ' linked to the same value.
                            Dim chaveAcessoGerada As String = GeraChave(cfe, codCupom, Nr_Codigo_Impressora_PDV)

                            If Trim(chaveAcessoGerada) = "" Then
                                MsgBox("Erro ao gerar chave de acesso!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                                Exit Sub
                            End If

                            ExecutarComando("UPDATE dbo.TBL_PDV SET DS_CHAVE_CONSULTA_SAT = ? WHERE CD_PDV = " & codCupom, chaveAcessoGerada)

                            ' Serializar returns the path of the file it wrote. A blank path is
                            ' treated as a failed serialization and stops the cupom.
                            caminhoArquivoEnvio = cfe.Serializar(cfe, chaveAcessoGerada)

                            If Trim(caminhoArquivoEnvio) <> "" Then
                                Dim dadosEnvio As String
                                numeroSessao = EquipamentoSAT.GeraNumeroSessao()
                                ' The whole file is read as one string and sent as is. The reader
                                ' is closed when the Using block ends, after the device call
                                ' returns.
                                Using reader As StreamReader = New StreamReader(caminhoArquivoEnvio)
                                    dadosEnvio = reader.ReadToEnd().ToString()
                                    retorno = EquipamentoSAT.EnviarDadosVenda(numeroSessao, chaveAtivacao, dadosEnvio)
                                End Using

                                ' The raw reply is handed to GravarRetorno before any check on its
                                ' code, so failed replies are recorded too.
                                cfe.GravarRetorno(retorno, chaveAcessoGerada)

                                ' TratarRetorno logs the reply and, for codes other than 06000 and
                                ' 07000, stores the status on this cupom's row and shows the
                                ' message. The success steps below run only for 06000.
                                TratarRetorno(numeroSessao, retorno, codCupom)

                                If Trim(retorno(1).ToString()) = "06000" Then
                                    ' Element 6 of the reply is Base64 text. It is decoded to
                                    ' bytes and read as UTF-8 to get the return XML.
                                    Dim dadosCompactados As Byte() = Convert.FromBase64String(retorno(6).ToString())
                                    Dim dadosRetorno As String = Encoding.UTF8.GetString(dadosCompactados)

                                    ' Example: a key K gives <app folder>\SAT\K-ret.xml. The
                                    ' folder is created if it is missing, and an older file with
                                    ' the same name is removed first.
                                    caminhoArquivoRetorno = My.Application.Info.DirectoryPath & "\SAT\" & chaveAcessoGerada & "-ret.xml"

                                    If Not Directory.Exists(My.Application.Info.DirectoryPath & "\SAT\") Then
                                        Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\SAT\")
                                    End If

                                    If File.Exists(caminhoArquivoRetorno) Then
                                        File.Delete(caminhoArquivoRetorno)
                                    End If

                                    Dim arquivo As StreamWriter = New StreamWriter(caminhoArquivoRetorno)

                                    arquivo.Write(dadosRetorno)

                                    arquivo.Close()

                                    ' Must follow the file write, because AtualizarDadosSatCupom
                                    ' reads the document number back from this file.
                                    AtualizarDadosSatCupom(codCupom, retorno, caminhoArquivoRetorno)

                                    ' The third argument is 0 here and 1 in the cancellation path.
                                    Grava_XML_DataBase(codCupom, caminhoArquivoRetorno, 0)

                                    MsgBox("CF-e transmitida com sucesso para SAT.", vbOKOnly + vbExclamation, My.Application.Info.Title)

                                    ' The first character of the print model combo picks the DANFE
                                    ' layout; element 8 of the reply is passed as the key printed
                                    ' on it.
                                    Relatorio_DANFE_SATCFe(Me, codCupom, New Opcoes_Danfe("06000", Mid(cmb_Modelo_Impressao.Text, 1, 1), retorno(8).ToString, 0))

                                    Me.Close() 'Fechar tela caso seja fluxo com transmissão automática

                                End If
                            Else
                                MsgBox("Erro ao gerar arquivo xml." & vbNewLine &
                               "CF-e não transmitida!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                        Else
                            MsgBox("Ocorreu erro ao montar dados de venda." & vbNewLine &
                             "CF-e não transmitida!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                            Exit Sub
                        End If
                    End If

                Next

            Else
                ' Same sequence as the batch loop above, for the single sale in Cod_Lancamento,
                ' using the session number generated at the top of the method.
                If Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe Then  'IMPRESSORA MFe
                    gerarXmlEnvioMFe(Cod_Lancamento, cmb_Modelo_Impressao.Text)

                    Me.Close()

                Else
                    ' As in the loop, only the two updates are inside the transaction pair; later
                    ' early exits leave them in place.
                    Transacao_Iniciar(Me)

                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Dados Cupom Fiscal."
                    Application.DoEvents()

                    If cmb_Tipo_Emissao_SATCFe.Enabled Then
                        ExecutarComando("UPDATE DBO.TBL_PDV SET DT_CUPOM_FISCAL = GETDATE(), NR_TIPO_NFE = " & Mid(cmb_Tipo_Emissao_SATCFe.Text, 1, 1) & ", CD_FRETE = ?, CD_SERIE_NF = " & Cd_Serie_SAT_CFe & " WHERE CD_PDV = " & Cod_Lancamento, txt_Frete.Text)
                    Else
                        ExecutarComando("UPDATE DBO.TBL_PDV SET DT_CUPOM_FISCAL = GETDATE(), CD_FRETE = ?, CD_SERIE_NF = " & Cd_Serie_SAT_CFe & " WHERE CD_PDV = " & Cod_Lancamento, txt_Frete.Text)
                    End If

                    Transacao_Finalizar(Me)

                    ' Looked up again on every transmit, so a change on the activation screen
                    ' applies without reopening the form.
                    codEquipamento = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_EQUIPAMENTO", "TBL_SAT_ATIVACAO", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)

                    If Not IsNumeric(codEquipamento) Then
                        MsgBox("Código do equipamento não localizado." & vbNewLine &
                           "Verifique equipamento ativado.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                        Exit Sub
                    End If

                    Dim chaveAtivacao As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_ATIVACAO", "TBL_SAT_ATIVACAO", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)

                    If Trim(chaveAtivacao) = "" Then
                        MsgBox("Não encontrada chave de ativação. Configurações não enviadas." & vbNewLine &
                           "Por favor, verifique tela de Ativação!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                        Exit Sub
                    End If

                    'distribui, monta o dados
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados Venda."
                    Application.DoEvents()

                    Dim cfe As New nMivorio.SATCFe.CFe.CFe

                    Dim retorno() As String
                    Dim caminhoArquivoEnvio As String = String.Empty
                    Dim caminhoArquivoRetorno As String = String.Empty

                    ' Returns False when the sale data cannot be assembled; nothing is sent and
                    ' the user is warned.
                    If Monta_Dados_Venda(cfe, Cod_Lancamento, CarregaAssinatura(), codEquipamento, NR_IMPRESSORA_SWEDA) Then
                        Dim chaveAcessoGerada As String = GeraChave(cfe, Cod_Lancamento, Nr_Codigo_Impressora_PDV)

                        If Trim(chaveAcessoGerada) = "" Then
                            MsgBox("Erro ao gerar chave de acesso!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                            Exit Sub
                        End If

                        ' Stored before the send, so the row holds the key even when the device
                        ' rejects the sale.
                        ExecutarComando("UPDATE dbo.TBL_PDV SET DS_CHAVE_CONSULTA_SAT = ? WHERE CD_PDV = " & Cod_Lancamento, chaveAcessoGerada)

                        caminhoArquivoEnvio = cfe.Serializar(cfe, chaveAcessoGerada)

                        If Trim(caminhoArquivoEnvio) <> "" Then
                            Dim dadosEnvio As String
                            Using reader As StreamReader = New StreamReader(caminhoArquivoEnvio)
                                dadosEnvio = reader.ReadToEnd().ToString()
                                ' Sends with the session number from the start of the method.
                                retorno = EquipamentoSAT.EnviarDadosVenda(numeroSessao, chaveAtivacao, dadosEnvio)
                            End Using

                            cfe.GravarRetorno(retorno, chaveAcessoGerada)

                            ' Called without a cupom, so on a failure TratarRetorno writes the
                            ' status to the Cod_Lancamento row.
                            TratarRetorno(numeroSessao, retorno)

                            ' 06000 is the only code this path treats as accepted; any other code
                            ' ends the method after TratarRetorno has shown it.
                            If Trim(retorno(1).ToString()) = "06000" Then
                                Dim dadosCompactados As Byte() = Convert.FromBase64String(retorno(6).ToString())
                                Dim dadosRetorno As String = Encoding.UTF8.GetString(dadosCompactados)

                                caminhoArquivoRetorno = My.Application.Info.DirectoryPath & "\SAT\" & chaveAcessoGerada & "-ret.xml"

                                ' The SAT folder sits under the application directory and is
                                ' created on first use.
                                If Not Directory.Exists(My.Application.Info.DirectoryPath & "\SAT\") Then
                                    Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\SAT\")
                                End If

                                If File.Exists(caminhoArquivoRetorno) Then
                                    File.Delete(caminhoArquivoRetorno)
                                End If

                                Dim arquivo As StreamWriter = New StreamWriter(caminhoArquivoRetorno)

                                arquivo.Write(dadosRetorno)

                                arquivo.Close()

                                ' Writes the QR code, total, status, document number and key taken
                                ' from the reply to the sale row.
                                AtualizarDadosSatCupom(Cod_Lancamento, retorno, caminhoArquivoRetorno)

                                Grava_XML_DataBase(Cod_Lancamento, caminhoArquivoRetorno, 0)

                                MsgBox("CF-e transmitida com sucesso para SAT.", vbOKOnly + vbExclamation, My.Application.Info.Title)

                                Relatorio_DANFE_SATCFe(Me, Cod_Lancamento, New Opcoes_Danfe("06000", Mid(cmb_Modelo_Impressao.Text, 1, 1), retorno(8).ToString, 0))

                                Me.Close() 'Fechar tela caso seja fluxo com transmissão automática
                            End If
                        Else
                            MsgBox("Erro ao gerar arquivo xml." & vbNewLine &
                           "CF-e não transmitida!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                            Exit Sub
                        End If
                    Else
                        MsgBox("Ocorreu erro ao montar dados de venda." & vbNewLine &
                         "CF-e não transmitida!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                        Exit Sub
                    End If


                End If

            End If
            ' Reached only when no step above exited early, and it hashes the Cod_Lancamento row
            ' in both the single and batch paths.
            GravarMD5($"CD_PDV = {Cod_Lancamento}", "TBL_PDV", "")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by sending and cancelling. The reply array must have at least 7 elements, and the
    ''' Sefaz fields used in the message must also be present. Any exception, such as a short array,
    ''' is routed to Trata_Erros instead of propagating.
    ''' </summary>
    Sub TratarRetorno(ByVal Sessao As Integer, ByRef retorno() As String, Optional ByVal Cupom As Long = 0)
        Try
            Dim ChaveConsultaSAT As String = String.Empty

            ' With 6 elements or fewer, no key is logged and ChaveConsultaSAT stays empty.
            If retorno.Length > 6 Then
                ChaveConsultaSAT = retorno(6).ToString
            End If

            ' Every reply is logged, successful or not, under the operation name EnviarDadosVenda,
            ' even when called from the cancellation path.
            SATCFe.LogRetornoSAT.Gravar(Codigo_Empresa, Codigo_Filial, "EnviarDadosVenda", Sessao, retorno, ChaveConsultaSAT)

            ' Both 06000 and 07000 skip this block: the callers handle those codes themselves.
            If Trim(retorno(1).ToString()) <> "06000" AndAlso Trim(retorno(1).ToString()) <> "07000" Then
                ' The row's status fields are not overwritten when CD_STATUS is "2". This reads
                ' and writes the row of the cupom sent (Cod_Lancamento when none is given).
                If Cupom = 0 Then Cupom = Cod_Lancamento
                If Trim(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_STATUS", "TBL_PDV", "CD_PDV = " & Cupom, "", "", False)) <> "2" Then
                    ' Substring(1, 4) drops the first character of the code; for example, a code
                    ' of 12345 gives 2345. The message text comes from element 3.
                    ExecutarComando("UPDATE dbo.TBL_PDV SET CD_STATUS_NFE_RETORNO = ?, DS_STATUS_RETORNO_NFE = ? WHERE CD_PDV = " & Cupom, retorno(1).ToString().Substring(1, 4), retorno(3).ToString())
                    GravarMD5($"CD_PDV = {Cupom}", "TBL_PDV", "")
                End If

                ' Shows elements 1 to 5 of the reply; elements 4 and 5 are labelled as the Sefaz
                ' code and message.
                MsgBox("Retorno: " & retorno(1) &
                       vbNewLine & "Mensagem: " & retorno(2) & "-" & retorno(3) &
                       vbNewLine & "Retorno Sefaz: " & retorno(4) &
                       vbNewLine & "Mensagem Sefaz: " & retorno(5),
                       MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one UPDATE whose '?' placeholders are added in the same order as their values, so the
    ''' order of Append and Add pairs must stay matched.
    ''' </summary>
    Private Sub AtualizarDadosSatCupom(CodigoLancamento As Long, retorno() As String, nomeArquivoRetorno As String)
        ' Reads the document number from the saved return file; a Nothing result leaves
        ' NR_CUPOM_FISCAL out of the statement.
        Dim numeroCupom As Nullable(Of Integer) = EquipamentoSAT.ObterNumeroDocumento(nomeArquivoRetorno)

        Dim sqlUpdate As New System.Text.StringBuilder
        Dim valores As New List(Of Object)

        sqlUpdate.Append("UPDATE dbo.TBL_PDV ")
        sqlUpdate.Append("  SET DS_QRCODE_SAT = ?, ")
        valores.Add(retorno(11).ToString)
        sqlUpdate.Append("      VL_TOTAL_RET_SAT = ?, ")
        ' A decimal comma becomes a point, for example "12,50" becomes "12.50", before it is bound
        ' as text.
        valores.Add(retorno(9).ToString.Replace(",", "."))
        sqlUpdate.Append("      CD_STATUS_NFE_RETORNO = ?, ")
        ' Same trimming as in TratarRetorno: "06000" becomes "6000".
        valores.Add(retorno(1).ToString.Substring(1, 4))
        sqlUpdate.Append("      DS_STATUS_RETORNO_NFE = ?, ")
        valores.Add(retorno(3).ToString)

        If Not IsNothing(numeroCupom) Then
            ' The number is written into the SQL text, not bound, so it adds no value to the list
            ' and the parameter order is unchanged.
            sqlUpdate.Append(String.Format("  NR_CUPOM_FISCAL = {0}, ", numeroCupom))
        End If

        ' Element 8 of the reply overwrites the stored key. After a cancellation this is the key
        ' returned by the cancel reply.
        sqlUpdate.Append("      NR_CHAVE_NFE = ? ")
        valores.Add(retorno(8).ToString)
        sqlUpdate.Append(String.Format("WHERE CD_PDV = {0}", CodigoLancamento))

        ExecutarComando(sqlUpdate.ToString(), valores.ToArray())
    End Sub

    ''' <summary>
    ''' Each value becomes one positional input parameter, so the count and order of values must
    ''' match the '?' marks in the text.
    ''' </summary>
    Private Sub ExecutarComando(ByVal sql As String, ByVal ParamArray valores() As Object)
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = ConexaoBd.CnBanco
        cmd.CommandType = CommandTypeEnum.adCmdText
        cmd.CommandText = sql

        For Each valor As Object In valores
            ' Nothing is sent as an empty string. Every value is bound as Unicode text, whatever
            ' its .NET type.
            Dim texto As String = If(valor Is Nothing, "", valor.ToString())
            ' The size is the text length but never below 1, so an empty string is still bound
            ' with a valid size of 1.
            cmd.Parameters.Append(cmd.CreateParameter("", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Math.Max(texto.Length, 1), texto))
        Next

        cmd.Execute()
    End Sub

    ''' <summary>
    ''' Cancels the sale in Cod_Lancamento. Unlike the transmit path, no Try block surrounds these
    ''' steps.
    ''' </summary>
    Private Sub Cancelar_SATCFe()
        If Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe Then  'IMPRESSORA MFe
            ' MFe printers delegate the whole cancellation to gerarXmlCancelamentoMFe and skip the
            ' SAT steps.
            gerarXmlCancelamentoMFe(Cod_Lancamento, cmb_Modelo_Impressao.Text)

            Me.Close()

        Else

            Dim numeroSessao As Integer = EquipamentoSAT.GeraNumeroSessao()

            ' The equipment code is only checked here, not stored in codEquipamento, because the
            ' cancellation data does not take it.
            If Not IsNumeric(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_EQUIPAMENTO", "TBL_SAT_ATIVACAO", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)) Then
                MsgBox("Código do equipamento não localizado." & vbNewLine &
                       "Verifique equipamento ativado.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Exit Sub
            End If

            Dim chaveAtivacao As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_ATIVACAO", "TBL_SAT_ATIVACAO", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)

            If Trim(chaveAtivacao) = "" Then
                MsgBox("Não encontrada chave de ativação. Configurações não enviadas." & vbNewLine &
                       "Por favor, verifique tela de Ativação!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Exit Sub
            End If

            'distribui, monta o dados
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados Venda."
            Application.DoEvents()

            Dim cfeCanc As New nMivorio.SATCFe.CFeCanc.CFeCanc


            Dim retorno() As String
            ' The key being cancelled is read from the sale row. It is used for serialization, for
            ' the device call and to name the return file.
            Dim chaveCFeACancelar As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CHAVE_NFE", "TBL_PDV", "CD_PDV = " & Cod_Lancamento, "", "", False)
            Dim testeMD5 As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_CHAVE_CONSULTA_SAT", "TBL_PDV", "CD_PDV = " & Cod_Lancamento, "", "", False)
            Dim caminhoArquivoEnvio As String = String.Empty
            Dim caminhoArquivoRetorno As String = String.Empty

            ' Monta_Dados_Cancelamento fills cfeCanc from the sale; a False result stops the
            ' cancellation with a warning.
            If Monta_Dados_Cancelamento(cfeCanc, Cod_Lancamento) Then

                caminhoArquivoEnvio = cfeCanc.Serializar(cfeCanc, chaveCFeACancelar)

                If Trim(caminhoArquivoEnvio) <> "" Then
                    Dim dadosEnvio As String
                    Using reader As StreamReader = New StreamReader(caminhoArquivoEnvio)
                        dadosEnvio = reader.ReadToEnd().ToString()
                        ' CancelarUltimaVenda receives both the key and the serialized
                        ' cancellation XML read from the file.
                        retorno = EquipamentoSAT.CancelarUltimaVenda(numeroSessao, chaveAtivacao, chaveCFeACancelar, dadosEnvio)
                    End Using

                    cfeCanc.GravarRetorno(retorno, chaveCFeACancelar)

                    ' A rejected cancellation is logged and shown there; nothing below runs unless
                    ' the code is 07000.
                    TratarRetorno(numeroSessao, retorno)

                    If Trim(retorno(1).ToString()) = "07000" Then
                        Dim dadosCompactados As Byte() = Convert.FromBase64String(retorno(6).ToString())
                        Dim dadosRetorno As String = Encoding.UTF8.GetString(dadosCompactados)

                        ' Cancellation replies use the suffix -canc-ret.xml, so they never
                        ' overwrite the -ret.xml file of the original sale.
                        caminhoArquivoRetorno = My.Application.Info.DirectoryPath & "\SAT\" & chaveCFeACancelar & "-canc-ret.xml"

                        If Not Directory.Exists(My.Application.Info.DirectoryPath & "\SAT\") Then
                            Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\SAT\")
                        End If

                        If File.Exists(caminhoArquivoRetorno) Then
                            File.Delete(caminhoArquivoRetorno)
                        End If

                        Dim arquivo As StreamWriter = New StreamWriter(caminhoArquivoRetorno)

                        arquivo.Write(dadosRetorno)

                        arquivo.Close()

                        ' Must follow the file write, because AtualizarDadosSatCupom reads the
                        ' document number back from the saved file.
                        AtualizarDadosSatCupom(Cod_Lancamento, retorno, caminhoArquivoRetorno)

                        ' After the device accepts the cancellation, the linked data, the PDV
                        ' entry, the financial records and the stock are reversed in this order,
                        ' and only then is the XML stored with flag 1.
                        Cancelar_Dados_Vinculados_Cupom(Cod_Lancamento, Me, False)
                        Cancelar_Lancamento_Cupom_PDV(Cod_Lancamento, Me, False)
                        Cancelar_Financeiro_Cupom(Cod_Lancamento, Me)
                        Cancelar_Estoque(Cod_Lancamento, Me)
                        Grava_XML_DataBase(Cod_Lancamento, caminhoArquivoRetorno, 1)

                        'EXCLUIR LIMITE CRÉDITO
                        frm_Principal.st_Status.Text = "Aguarde... Excluindo Lançamento Limite Crédito."
                        Application.DoEvents()

                        ' Removes the credit limit entries tied to this sale. The statement goes
                        ' straight to the connection, outside ExecutarComando.
                        ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TBL_ENTIDADES_LIMITE_CREDITO WHERE CD_PDV = " & Cod_Lancamento)

                        ' The DANFE is printed with 07000 so the report knows it is the
                        ' cancellation document.
                        Relatorio_DANFE_SATCFe(Me, Cod_Lancamento, New Opcoes_Danfe("07000", Mid(cmb_Modelo_Impressao.Text, 1, 1), retorno(8).ToString, 0))

                        Me.Close()
                    End If
                Else
                    MsgBox("Erro ao gerar arquivo xml." & vbNewLine &
                       "CF-e não transmitida!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    Exit Sub
                End If
            Else
                MsgBox("Ocorreu erro ao montar dados de cancelamento." & vbNewLine &
                 "CF-e não transmitida!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps a two-letter state abbreviation to a number, for example "SP" gives 35 and "MG" gives
    ''' 31. An unknown or lowercase value such as "sp" matches no case and returns 0, the Integer
    ''' default.
    ''' </summary>
    Function UF_N(ByVal UF As String) As Integer
        Try
            frm_Principal.st_Status.Text = "Aguarde... Consultando Código do Estado/UF."
            Application.DoEvents()

            Select Case UF
                Case "RO" : Return 11
                Case "AC" : Return 12
                Case "AM" : Return 13
                Case "RR" : Return 14
                Case "PA" : Return 15
                Case "AP" : Return 16
                Case "TO" : Return 17
                Case "MA" : Return 21
                Case "PI" : Return 22
                Case "CE" : Return 23
                Case "RN" : Return 24
                Case "PB" : Return 25
                Case "PE" : Return 26
                Case "AL" : Return 27
                Case "SE" : Return 28
                Case "BA" : Return 29
                Case "MG" : Return 31
                Case "ES" : Return 32
                Case "RJ" : Return 33
                Case "SP" : Return 35
                Case "PR" : Return 41
                Case "SC" : Return 42
                Case "RS" : Return 43
                Case "MS" : Return 50
                Case "MT" : Return 51
                Case "GO" : Return 52
                Case "DF" : Return 53
            End Select

            ' Reached only when no case matched, because every case returns before this line.
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Function


#Region "CARREGAR"
    '----------------------------------------------------------------------------------------------------------------------------------------------------
    '--CARREGAR TELA
    '----------------------------------------------------------------------------------------------------------------------------------------------------
    Private Sub frm_SATCFe_Transmitir_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Applies the shared form settings before the origin-specific changes below, so those
            ' changes win.
            Carrega_Configuracoes_Formulario(Me)

            ' The short height hides pnl_Principal's area; the transmit origins enlarge the form
            ' to 418 and show the panel.
            Me.Size = New Size(503, 220)

            ' Saved before the Select below, so later changes to frm_Nome, such as the one made by
            ' the freight search, do not affect this form.
            Nome_Origem = frm_Nome
            ' Both combos start at their first entry; Get_Dados_SATCFe may switch the emission
            ' type to index 1 afterwards.
            cmb_Modelo_Impressao.SelectedIndex = 0
            cmb_Tipo_Emissao_SATCFe.SelectedIndex = 0

            Select Case frm_Nome
                Case "frm_Principal_Transmitir"
                    Me.Size = New Size(503, 418)

                    pnl_Principal.Visible = True

                    btn_Transmitir.Text = "Transmitir SAT CF-e"

                    ' The status bar text is converted implicitly to Long; a non-numeric value
                    ' raises an error that is sent to Trata_Erros.
                    Cod_Lancamento = frm_Principal.st_PDV.Text

                Case "frm_Principal_Cancelar"
                    btn_Transmitir.Text = "Cancelar SAT CF-e"

                    Cod_Lancamento = frm_Principal.st_PDV.Text

                    ' Loads the stored status and key, and may lock the emission combos for
                    ' documents that are not of type 1.
                    Get_Dados_SATCFe()

                Case "frm_SATCFe_Gerenciamento_Transmitir"
                    Me.Size = New Size(503, 418)

                    pnl_Principal.Visible = True

                    btn_Transmitir.Text = "Transmitir SAT CF-e"

                    ' Takes the sale from the selected grid row of the management form, so that
                    ' form must have a current row.
                    Cod_Lancamento = frm_SATCFe_Gerenciamento.dgv_Pesquisa.CurrentRow.Cells("CD_PDV").Value

                    Get_Dados_SATCFe()

                Case "frm_SATCFe_Gerenciamento_Cancelar"
                    btn_Transmitir.Text = "Cancelar SAT CF-e"

                    Cod_Lancamento = frm_SATCFe_Gerenciamento.dgv_Pesquisa.CurrentRow.Cells("CD_PDV").Value

                    Get_Dados_SATCFe()

                Case "frm_SATCFe_Gerenciamento_Consultar"
                    btn_Transmitir.Text = "Consultar SAT CF-e"

                    Cod_Lancamento = frm_SATCFe_Gerenciamento.dgv_Pesquisa.CurrentRow.Cells("CD_PDV").Value

                    Get_Dados_SATCFe()

                ' No Cod_Lancamento is set here, so with an empty list the single-sale path runs
                ' with code 0.
                Case "frm_SATCFe_Gerenciamento_TransmitirMultiplos"
                    'Para transmitir lote, deve montar uma lista de códigos de cupons já incluindo cupom principal
                    If frm_SATCFe_Gerenciamento.listaCupomTransmissao.Count > 0 Then
                        listaCupom = frm_SATCFe_Gerenciamento.listaCupomTransmissao
                    End If

            End Select

            'SETA O CÓDIGO PADRÃO NA DIGITAÇÃO
            Dim e_ As New System.ComponentModel.CancelEventArgs

            'DEFINIR TIPO DE FRETE
            frm_Principal.st_Status.Text = "Definindo Tipo de Frete."
            ' Freight code 9 is the default; it is validated at once so lbl_Frete shows its
            ' description.
            txt_Frete.Text = 9
            txt_Frete_Validating(Me, e_)

            ' Cleared after the validation above, so the next Validating compares against an empty
            ' value and looks up any non-empty code again.
            txt_DescCampo = ""

            ' Only a warning; the form stays open and the series value is still written by the
            ' transmit updates and by FormClosed.
            If Cd_Serie_SAT_CFe <= 0 Then
                MsgBox("NENHUMA SÉRIE SAT CF-e LOCALIZADA!" & vbNewLine &
                       "CADASTRE UMA SÉRIE SAT CF-e.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the DS_ASSINATURA value for the current company and branch, or an empty string when
    ''' no row exists or the query fails.
    ''' </summary>
    Private Function CarregaAssinatura() As String
        Dim assinatura As String = String.Empty

        Try
            Dim SQL As String = String.Empty

            Dim rstDados As ADODB.Recordset = New ADODB.Recordset

            With rstDados
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor, so RecordCount holds the real row count used in the check
                ' below.
                .CursorLocation = CursorLocationEnum.adUseClientBatch

                If .State = 1 Then .Close()

                SQL = "SELECT * FROM TBL_SAT_ASSINATURA WHERE CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rstDados, SQL)

                SQL = ""

                ' With several rows, only the first row's signature is taken.
                If .RecordCount > 0 Then
                    assinatura = .Fields("DS_ASSINATURA").Value
                End If

                .Close()

                ' Only warns; the empty value is still returned and passed to Monta_Dados_Venda.
                If assinatura = "" Then
                    MsgBox("Assinatura Digital não encontrada." & vbNewLine &
                           "Verifique Ativação / Associação Assinatura.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                End If

            End With
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

        Return assinatura
    End Function

    ''' <summary>
    ''' Reads the stored status, key and emission type of Cod_Lancamento from SEL_PDV_PESQUISA_NFCE
    ''' into the form's controls.
    ''' </summary>
    Private Sub Get_Dados_SATCFe()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados CF-e."
            Application.DoEvents()

            Dim rstDados As New ADODB.Recordset
            Dim SQL As String = ""

            'PESQUISAR CF-e
            With rstDados
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClientBatch

                SQL = "SELECT CD_STATUS_NFE_RETORNO, DS_STATUS_RETORNO_NFE, NR_CHAVE_NFE, NR_TIPO_NFE FROM DBO.SEL_PDV_PESQUISA_NFCE WHERE CD_PDV = " & Cod_Lancamento

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rstDados, SQL)

                SQL = ""

                If .RecordCount > 0 Then
                    ' The status line is shown only when a numeric return code is stored, as
                    ' "code: description".
                    If IsNumeric(.Fields("CD_STATUS_NFE_RETORNO").Value) Then
                        ed_Status_SATCFe.Text = .Fields("CD_STATUS_NFE_RETORNO").Value & ": " & .Fields("DS_STATUS_RETORNO_NFE").Value
                    End If

                    If Not IsDBNull(.Fields("NR_CHAVE_NFE").Value) Then ed_SATCFe.Text = .Fields("NR_CHAVE_NFE").Value

                    If IsNumeric(.Fields("NR_TIPO_NFE").Value) Then
                        ' Disabling the emission combo makes Transmitir_SATCFe choose the UPDATE
                        ' that leaves NR_TIPO_NFE unchanged. FormClosed then writes back the
                        ' selected index 1 entry's first digit.
                        If .Fields("NR_TIPO_NFE").Value <> 1 Then 'DIFERENTE DE EMISSÃO NORMAL
                            cmb_Modelo_Impressao.Enabled = False
                            lab_Modelo_Impressao.Enabled = False
                            cmb_Tipo_Emissao_SATCFe.Enabled = False
                            lab_Tipo_Emissao_SATCFe.Enabled = False
                            cmb_Tipo_Emissao_SATCFe.SelectedIndex = 1
                        End If
                    End If
                Else
                    ' Close is queued with BeginInvoke because this method can run inside Load;
                    ' the close then happens once the current handler has returned.
                    MsgBox("NENHUM DOCUMENTO LOCALIZADO!" & vbNewLine &
                           "CÓDIGO LANÇAMENTO: " & Cod_Lancamento, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    ' With no matching row, only this form is closed.
                    Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
                End If

                .Close()

            End With

            rstDados = Nothing

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "FRETE"
    '----------------------------------------------------------------------------------------------------------------------------------------------------
    '--FRETE 
    '----------------------------------------------------------------------------------------------------------------------------------------------------
    Private Sub txt_Frete_GotFocus(sender As Object, e As EventArgs) Handles txt_Frete.GotFocus
        ' ComFocus and SemFocus are called in pairs with the same last argument around focus
        ' changes of the freight box.
        ComFocus(txt_Frete, "Código do Frete.", 1)
    End Sub

    Private Sub txt_Frete_LostFocus(sender As Object, e As EventArgs) Handles txt_Frete.LostFocus
        SemFocus(txt_Frete, 1)
    End Sub

    Private Sub txt_Frete_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Frete.KeyPress
        ' Each typed character is replaced by whatever Numeros returns for its code, which keeps
        ' the box limited to what that helper allows.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Frete_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Frete.KeyDown
        Try
            ' The key held in Cd_Campo_Pesq opens the freight search, the same as clicking
            ' btn_Frete.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Frete_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Empty or non-numeric text leaves a required-field error. A numeric code that is not in
    ''' TBL_FRETES also cancels the event, which keeps focus in the box. Transmitir_SATCFe refuses
    ''' to run while any of these errors remains.
    ''' </summary>
    Private Sub txt_Frete_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Frete.Validating
        Try
            If txt_Frete.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "Código do Frete é Obrigatório.")
                lbl_Frete.Text = ""
            Else
                ' When the text equals txt_DescCampo, no lookup runs and the label and provider
                ' keep their current state.
                If txt_Frete.Text <> txt_DescCampo Then
                    If IsNumeric(txt_Frete.Text) Then
                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Frete."
                        Application.DoEvents()

                        Dim rstDados As New ADODB.Recordset
                        Dim SQL As String = ""

                        With rstDados
                            .ActiveConnection = ConexaoBd.CnBanco
                            .CursorLocation = CursorLocationEnum.adUseClientBatch

                            ' The code is concatenated after the IsNumeric check, so only numeric
                            ' text reaches the query.
                            SQL = "SELECT DS_FRETE FROM DBO.TBL_FRETES WHERE CD_FRETE = " & txt_Frete.Text

                            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rstDados, SQL)

                            SQL = ""

                            If .RecordCount = 0 Then
                                Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "Nenhum Registro com este Código")
                                e.Cancel = True
                            Else
                                lbl_Frete.Text = .Fields("DS_FRETE").Value
                                ' An empty message clears any earlier error on the box.
                                Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "")
                            End If
                            .Close()
                        End With

                        rstDados = Nothing
                    Else
                        lbl_Frete.Text = ""
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "Código do Frete é Obrigatório.")
                    End If
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Frete_Click(sender As Object, e As EventArgs) Handles btn_Frete.Click
        Try
            ' This overwrites frm_Nome. Transmitir_SATCFe decides whether to show the contingency
            ' prompt by the name saved at Load, so a freight search does not change it.
            frm_Nome = Me.Name & "_Frete" : Centra_Pesquisa(frm_PesqPadrao, "")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

    Private Sub frm_SATCFe_Transmitir_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Focusing the button lets Enter start the operation at once; the Enabled check skips the
        ' call when the button is disabled.
        If btn_Transmitir.Enabled Then btn_Transmitir.Focus()
    End Sub

End Class

' Cancels the last non-fiscal receipt on whichever fiscal printer model is configured, links
' financial entries to the logged user's cash register, and reads the printer clock to check it
' against the PC or return it as a DateTime. Each routine branches on
' Variaveis.Codigo_Modelo_Impressora, and each vendor call leaves its status in the shared
' Variaveis.iRetorno. The cancel routine runs in a fixed order: read the receipt counter, refuse
' if the database already links that document, ask the user, cancel on the printer, then record
' the "NC" document. Both clock routines write the shared Dt_Atual_Hora_ECF text; only
' Verifica_Data_PC_ECF also sets Dt_Atual_Hora_PC.
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports DalmeNex.ClassesDiversas.Funcoes
Imports DalmeNex.ClassesMigracao
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Entities.Faturamento.Enumeradores
Imports Mapper = Mivorio.Mapper.Mapper
Imports Mivorio.Mapper
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Repositorio.Produtos

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region "AREA DE REPOSITORIOS"

#End Region

#Region "Cancelamento de Recebimento Não Fiscal"

    ''' <summary>
    ''' Refuses the cancel when the current receipt number is already tied to a transfer or a daily
    ''' entry for this ECF serial, company and branch. Otherwise it asks for confirmation, cancels
    ''' on the printer and records the cancellation. Every refusal or failure ends in a message box
    ''' rather than an exception.
    ''' </summary>
    Private Sub Cancela_Recebimento_Nao_Fiscal()
        Try
            Dim sNr_Coo As String = String.Empty
            Dim sNr_Coo_Formatado As String = String.Empty
            Dim rsTransferencia As New ADODB.Recordset
            Dim sComando_SQL As String = String.Empty

            ' First pass: get the current receipt counter (COO) into sNr_Coo, because both
            ' database checks below match NR_DOCUMENTO against it.
            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro '---SWEDA - IF 2000 FI - II
                    sNr_Coo = Space(6)
                    sNr_Coo = Variaveis.ImpressoraECF.Informacao.NumeroCupom
                Case ModeloImpressora.Daruma '---DARUMA TECNOLOGIA FISCAL
                    ' The vendor DLL routines write into a caller-sized string, so the buffer is
                    ' filled with spaces to the expected width before the call.
                    sNr_Coo = Space(6)
                    Variaveis.iRetorno = rRetornarInformacao_ECF_Daruma(26, sNr_Coo)
                    If Variaveis.iRetorno <> 1 Then
                        Call DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                    End If
                ' Unsupported models leave the routine here, before any database query or prompt.
                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                    MsgBox("FUNÇÃO NÃO DISPONÍVEL PARA ESTE MODELO DE ECF!", 48, My.Application.Info.Title)
                    Exit Sub
                Case ModeloImpressora.Epson ' EPSON
                    Dim Epson As String
                    ' The Epson counters call fills an 84-character block, and only its first six
                    ' characters are taken as the COO.
                    Epson = Space(84)
                    sNr_Coo = Space(6)
                    Variaveis.iRetorno = EPSON_Obter_Contadores(Epson)
                    sNr_Coo = Mid(Epson, 1, 6)
                    ' A failed read is only reported. Execution goes on to the queries with
                    ' whatever the buffer holds.
                    If Variaveis.iRetorno <> 1 Then
                        Call Epson_Verifica_iRetorno_Impressora("Grava Demais Documentos - EPSON_Obter_Contadores")
                    End If
                Case ModeloImpressora.ElginX5
                    sNr_Coo = Space(6)
                    Variaveis.iRetorno = Elgin_NumeroCupom(sNr_Coo)
                    If Variaveis.iRetorno <> 1 Then
                        Call Elgin_Verifica_iRetorno_Impressora("Grava Demais Documentos - Elgin_NumeroCupom")
                    End If
                Case ModeloImpressora.Sweda
                    sNr_Coo = Space(6)
                    Variaveis.iRetorno = ECF_RetornaCOO(sNr_Coo)
                    If Variaveis.iRetorno <> 1 Then
                        Call Sweda_Verifica_iRetorno_Impressora("Grava Demais Documentos - ECF_RetornaCOO")
                    End If
                Case ModeloImpressora.Nfce
                    MsgBox("FUNÇÃO NÃO DISPONÍVEL!", 48, My.Application.Info.Title)
                    Exit Sub
                Case ModeloImpressora.PririroUsb
                    ' This model's counter is seven characters wide, one more than the other
                    ' DLL-based models.
                    sNr_Coo = Space(7)
                    Variaveis.iRetorno = Pririro_FI_NumeroCupom(sNr_Coo)
                    If Variaveis.iRetorno <> 1 Then
                        Call Pririro_Verifica_iRetorno_Impressora("Grava Demais Documentos - Pririro_FI_NumeroCupom", False)
                    End If
                    ' CInt strips leading zeros before the value goes back into the string. For
                    ' example, "0001234" becomes "1234", so the value matches the numeric
                    ' NR_DOCUMENTO column.
                    sNr_Coo = CInt(sNr_Coo)
                Case ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                    MsgBox("FUNÇÃO NÃO DISPONÍVEL!", 48, My.Application.Info.Title)
                    Exit Sub
            End Select

            With rsTransferencia
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor makes RecordCount an actual row count. A server-side
                ' forward-only cursor would report -1, and the "> 0" tests below would then never
                ' block.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' NR_DOCUMENTO is concatenated without quotes, so sNr_Coo must be numeric text.
                ' Only the ECF serial is quoted, with its single quotes doubled.
                sComando_SQL = "SELECT NR_DOCUMENTO " &
                               "FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS " &
                               "WHERE (NR_SERIE_ECF = '" & Replace(Variaveis.Nr_Fabricacao_ECF, "'", "''") & "') " &
                               "AND (NR_DOCUMENTO = " & sNr_Coo & ") " &
                               "AND (CD_EMPRESA = " & Variaveis.Codigo_Empresa & ")  " &
                               "AND (CD_FILIAL = " & Variaveis.Codigo_Filial & ")"

                Call Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rsTransferencia, sComando_SQL)
                sComando_SQL = ""

                ' Any matching transfer row blocks the cancel. The label is cleared and the
                ' recordset is closed before leaving.
                If .RecordCount > 0 Then
                    Call MsgBox("CANCELAMENTO NÃO PERMITIDO!" & vbCrLf & vbCrLf &
                                "EXISTE UMA TRANSFERÊNCIA VINCULADA/SANGRIA" & vbCrLf & vbCrLf &
                                "AO COMPROVANTE NÃO FISCAL NRO. " & sNr_Coo, 48, My.Application.Info.Title)
                    lbl_Produto.Text = ""
                    .Close()
                    sNr_Coo = Nothing
                    sNr_Coo_Formatado = Nothing
                    sComando_SQL = Nothing
                    Exit Sub
                End If

                ' The same recordset object is reused for the second query, so it is closed first
                ' when its State is open (1).
                If .State = 1 Then rsTransferencia.Close()

                ' The second check uses the same filter against daily entries, so a document
                ' linked to either table cannot be cancelled.
                sComando_SQL = "SELECT NR_DOCUMENTO " &
                               "FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS " &
                               "WHERE (NR_SERIE_ECF = '" & Replace(Variaveis.Nr_Fabricacao_ECF, "'", "''") & "') " &
                               "AND (NR_DOCUMENTO = " & sNr_Coo & ") " &
                               "AND (CD_EMPRESA = " & Variaveis.Codigo_Empresa & ")  " &
                               "AND (CD_FILIAL = " & Variaveis.Codigo_Filial & ")"

                Call Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rsTransferencia, sComando_SQL)
                sComando_SQL = ""

                If .RecordCount > 0 Then
                    Call MsgBox("CANCELAMENTO NÃO PERMITIDO!" & vbCrLf & vbCrLf &
                                "EXISTE UM LANÇAMENTO VINCULADO/SUPRIMENTO" & vbCrLf & vbCrLf &
                                "AO COMPROVANTE NÃO FISCAL NRO. " & sNr_Coo, 48, My.Application.Info.Title)
                    lbl_Produto.Text = ""
                    .Close()
                    sNr_Coo = Nothing
                    sNr_Coo_Formatado = Nothing
                    sComando_SQL = Nothing
                    Exit Sub
                End If

                .Close()
                ' After this point the recordset is released and only the printer is involved.
                rsTransferencia = Nothing
            End With

            ' DefaultButton2 makes "No" the default, so pressing Enter does not cancel the
            ' receipt.
            If MsgBox("DESEJA CANCELAR O COMPROVANTE NÃO FISCAL?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
                Exit Sub
            End If

            ' Second pass: the actual cancel on the printer. Success is 1 for most models but 0
            ' for Epson, and not every model stops on failure.
            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro '---SWEDA - IF 2000 FI - II
                    ' If a fiscal coupon is still open, the routine leaves without a message and
                    ' nothing is cancelled or recorded.
                    If Variaveis.ImpressoraECF.VerificarEstado().CupomFiscalAberto Then
                        sNr_Coo = Nothing
                        sNr_Coo_Formatado = Nothing
                        sComando_SQL = Nothing
                        Exit Sub
                    End If

                    ' The return code of this call is not tested. The routine goes straight on to
                    ' record the cancellation.
                    Variaveis.iRetorno = Pririro_FI_CancelaRecebimentoNaoFiscalMFD("", "", "")
                Case ModeloImpressora.Daruma '---DARUMA TECNOLOGIA FISCAL
                    Variaveis.iRetorno = iCNFCancelar_ECF_Daruma()
                    If Variaveis.iRetorno <> 1 Then
                        Call DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                        Exit Sub
                    End If
                Case ModeloImpressora.Epson ' EPSON
                    Variaveis.iRetorno = EPSON_NaoFiscal_Cancelar_Comprovante()
                    ' For Epson, zero means success, so any non-zero code is reported and stops
                    ' the routine.
                    If Variaveis.iRetorno <> 0 Then
                        Call Epson_Verifica_iRetorno_Impressora("Cancela Recebimento Nao Fiscal - EPSON_NaoFiscal_Cancelar_Comprovante")
                        Exit Sub
                    End If
                Case ModeloImpressora.ElginX5
                    Variaveis.iRetorno = Elgin_CancelaRecebimentoNaoFiscalMFD("", "", "")
                    If Variaveis.iRetorno <> 1 Then
                        ' For this model, Sweda and the USB model, a failed call stops the routine
                        ' only when the vendor check routine returns False. A True result lets it
                        ' continue to record the document.
                        If Not Elgin_Verifica_iRetorno_Impressora("Cancela Recebimento Nao Fiscal - Elgin_CancelaRecebimentoNaoFiscalMFD") Then
                            Exit Sub
                        End If
                    End If
                Case ModeloImpressora.Sweda
                    Variaveis.iRetorno = ECF_CancelaRecebimentoNaoFiscalMFD("", "", "")
                    If Variaveis.iRetorno <> 1 Then
                        If Not Sweda_Verifica_iRetorno_Impressora("Cancela Recebimento Nao Fiscal - ECF_CancelaRecebimentoNaoFiscalMFD") Then
                            Exit Sub
                        End If
                    End If
                Case ModeloImpressora.PririroUsb
                    Variaveis.iRetorno = Pririro_FI_CancelaRecebimentoNaoFiscalMFD("", "", "")
                    If Variaveis.iRetorno <> 1 Then
                        If Not Pririro_Verifica_iRetorno_Impressora("Cancela Recebimento Nao Fiscal - Pririro_FI_CancelaRecebimentoNaoFiscalMFD", False) Then
                            Exit Sub
                        End If
                    End If
            End Select

            ' Reached for model 1 whatever its return code. For 3, 5, 6, 7 and 10 it is
            ' reached only when the checks above did not exit. This records the "NC" document
            ' after the printer step.
            Call Grava_Demais_Documentos("NC", "", "", False, "", "", "", "")
            ' This label is the only on-screen confirmation. The earlier refusal paths clear the
            ' same label instead.
            lbl_Produto.Text = "Recebimento Não Fiscal Cancelado!"

            sNr_Coo = Nothing
            sNr_Coo_Formatado = Nothing
            sComando_SQL = Nothing

        Catch ex As Exception
            ' Any exception, including a failed CInt on a blank counter, ends here and is passed
            ' to the shared error handler with this method's name.
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Stamps the logged user's current cash register code onto financial records identified by
    ''' codigoIdentificador. A daily entry is updated directly. Receivable installments are updated
    ''' only when their wallet is shown in cash opening and closing. Other payment types change
    ''' nothing, and exceptions reach the caller.
    ''' </summary>
    Private Sub AtualizarCodigoCaixa(tipoPagamento As TipoPagamento, codigoIdentificador As Integer)
        Dim usuarioLogado = _repositorioUsuario.ObterUsuario(CInt(Variaveis.Codigo_Usuario))
        ' When the user has no cash history, caixaUsuario?.Codigo is Nothing, and the records
        ' below are saved with an empty CodigoCaixa.
        Dim caixaUsuario = _repositorioFinanceiro.ObterHistoricoCaixa(usuarioLogado)


        ''busca o lancamento demais documento na conta 
        If (tipoPagamento = tipoPagamento.LancamentoDiario)
            ' One daily entry is fetched by its identifier, changed and saved at once.
            Dim lancamentoDiario = _repositorioFinanceiro.ObterLancamentoDiario(codigoIdentificador)
            lancamentoDiario.CodigoCaixa = caixaUsuario?.Codigo
            _repositorioFinanceiro.AtualizarEntidade(lancamentoDiario)
        End If

        If (tipoPagamento = tipoPagamento.ReceberTitulo)
            Dim lancamentoReceberParcelas = _repositorioFinanceiro.ObterTodasParcelasTituloAReceber(codigoIdentificador)
            For Each lancamentoLista In lancamentoReceberParcelas
                ' An installment with no wallet code is looked up as wallet 0, so its result
                ' depends on whether a wallet 0 exists.
                Dim verificarLancamentoSeCarteiraExibirCaixa = _repositorioFinanceiro.ObterCarteira(If(lancamentoLista.CodigoCarteira, 0))
                ' Installments whose wallet is missing or not flagged are left unsaved. Each
                ' flagged installment is saved separately.
                If (verificarLancamentoSeCarteiraExibirCaixa IsNot Nothing AndAlso verificarLancamentoSeCarteiraExibirCaixa.ExibirAberturaFechamentoCaixa)
                    lancamentoLista.CodigoCaixa = caixaUsuario?.Codigo
                    _repositorioFinanceiro.AtualizarEntidade(lancamentoLista)
                End If
            Next
        End If
    End Sub

#Region "VERIFICA DATA E HORA DO PC E DA IMPRESSORA"

    ''' <summary>
    ''' Returns False and warns when the PC clock is more than an hour ahead of the printer clock.
    ''' It also leaves both readings in the shared Dt_Atual_Hora_PC and Dt_Atual_Hora_ECF fields.
    ''' </summary>
    Private Function Verifica_Data_PC_ECF() As Boolean

        Dim ret As Boolean = True
        Dim Data As String = String.Empty
        Dim Hora As String = String.Empty
        Dim Data_Epson As String = String.Empty

        ' The PC time is taken before the printer is queried, so any delay in the printer call
        ' adds to the printer reading rather than the PC one.
        Dt_Atual_Hora_PC = Date.Now
        Data_Epson = Space(14)


        Data = Space(6)
        Hora = Space(6)

        Try
            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro '---SWEDA - IF 2000 FI - II
                    Dt_Atual_Hora_ECF = Variaveis.ImpressoraECF.Informacao.DataHoraAtual
                Case ModeloImpressora.Daruma '---DARUMA TECNOLOGIA FISCAL
                    ' Daruma returns an 8-character ddMMyyyy date, so this model's buffer is
                    ' resized before the call.
                    Data = Space(8)
                    Hora = Space(6)
                    Variaveis.iRetorno = rDataHoraImpressora_ECF_Daruma(Data, Hora)
                    If Variaveis.iRetorno <> 1 Then
                        Call DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                    End If
                    ' Mid(Data, 7, 2) keeps only the last two digits of the four-digit year. CDate
                    ' later expands them by the culture's two-digit-year rule. The time, for
                    ' example "143005", becomes "14:30:05".
                    Dt_Atual_Hora_ECF = Mid(Data, 1, 2) & "/" & Mid(Data, 3, 2) & "/" & Mid(Data, 7, 2) & " " & Mid(Hora, 1, 2) & ":" & Mid(Hora, 3, 2) & ":" & Mid(Hora, 5, 2)
                Case ModeloImpressora.Urano
                    ' Models without a readable clock use the PC time. The comparison below then
                    ' differs only by the time between the two Date.Now calls, so it always
                    ' passes.
                    Dt_Atual_Hora_ECF = Date.Now
                Case ModeloImpressora.Epson
                    Data_Epson = Space(14)
                    Variaveis.iRetorno = EPSON_Obter_Hora_Relogio(Data_Epson)
                    If Variaveis.iRetorno <> 0 Then
                        Call Epson_Verifica_iRetorno_Impressora("Verifica_Data_PC_ECF - EPSON_Obter_Hora_Relogio")
                    End If
                    ' The Epson clock string is ddMMyyyyHHmmss: characters 1-2 day, 3-4 month, 5-8
                    ' year, then 9-14 hour, minute and second.
                    Dt_Atual_Hora_ECF = Mid(Data_Epson, 1, 2) & "/" & Mid(Data_Epson, 3, 2) & "/" & Mid(Data_Epson, 5, 4) & " " &
                                        Mid(Data_Epson, 9, 2) & ":" & Mid(Data_Epson, 11, 2) & ":" & Mid(Data_Epson, 13, 2)
                Case ModeloImpressora.ElginX5
                    Variaveis.iRetorno = Elgin_DataHoraImpressora(Data, Hora)
                    If Variaveis.iRetorno <> 1 Then
                        Call Elgin_Verifica_iRetorno_Impressora("Verifica_Data_PC_ECF - Elgin_DataHoraImpressora")
                    End If
                    ' Elgin, Sweda and Pririro return a 6-character ddMMyy date and a 6-character
                    ' HHmmss time.
                    Dt_Atual_Hora_ECF = Mid(Data, 1, 2) & "/" & Mid(Data, 3, 2) & "/" & Mid(Data, 5, 2) & " " & Mid(Hora, 1, 2) & ":" & Mid(Hora, 3, 2) & ":" & Mid(Hora, 5, 2)
                Case ModeloImpressora.Sweda
                    Variaveis.iRetorno = ECF_DataHoraImpressora(Data, Hora)
                    If Variaveis.iRetorno <> 1 Then
                        Call Sweda_Verifica_iRetorno_Impressora("Verifica_Data_PC_ECF - ECF_DataHoraImpressora")
                    End If
                    Dt_Atual_Hora_ECF = Mid(Data, 1, 2) & "/" & Mid(Data, 3, 2) & "/" & Mid(Data, 5, 2) & " " & Mid(Hora, 1, 2) & ":" & Mid(Hora, 3, 2) & ":" & Mid(Hora, 5, 2)
                Case ModeloImpressora.ElginFitPadraoFiscnet
                    Dt_Atual_Hora_ECF = Date.Now
                Case ModeloImpressora.Nfce
                    Dt_Atual_Hora_ECF = Date.Now
                Case ModeloImpressora.PririroUsb
                    Variaveis.iRetorno = Pririro_FI_DataHoraImpressora(Data, Hora)
                    If Variaveis.iRetorno <> 1 Then
                        Call Pririro_Verifica_iRetorno_Impressora("Verifica_Data_PC_ECF - Pririro_FI_DataHoraImpressora", False)
                    End If
                    Dt_Atual_Hora_ECF = Mid(Data, 1, 2) & "/" & Mid(Data, 3, 2) & "/" & Mid(Data, 5, 2) & " " & Mid(Hora, 1, 2) & ":" & Mid(Hora, 3, 2) & ":" & Mid(Hora, 5, 2)
                Case ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                    Dt_Atual_Hora_ECF = Date.Now

            End Select

            ' Compara a Data e Hora do PC com a Data e Hora da Impressora
            If DateDiff(DateInterval.Hour, CDate(Dt_Atual_Hora_ECF), CDate(Dt_Atual_Hora_PC)) > 1 Then
                ' DateDiff subtracts the printer time from the PC time, so only a PC clock that is
                ' ahead can fail. For example, with the printer at 10:00, a PC at 11:30 gives 1
                ' and passes, and a PC at 12:30 gives 2 and fails.
                ret = False
                Call MsgBox("DATA E HORA DO COMPUTADOR FORA DO LIMITE PERMITIDO!" & vbCrLf &
                            "DIFERENÇA SUPERIOR A (1 HORA) DO HORÁRIO DA ECF.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If

            ' CDate reads these dd/MM strings by the current culture, so the text must match its
            ' date order.
            Data = Nothing
            Hora = Nothing
            Data_Epson = Nothing

            Return ret
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
            ' An exception, for example CDate on a blank reading, returns ret while it is still
            ' True, so the check passes after the error is reported.
            Return ret
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Reads the printer's current date and time with the same per-model calls as
    ''' Verifica_Data_PC_ECF. It returns the result as a DateTime and falls back to the PC time when
    ''' the reading holds no digits.
    ''' </summary>
    Private Function ObterDataEcf() As DateTime
        Dim Data As String = String.Empty
        Dim Hora As String = String.Empty
        Dim Data_Epson As String = String.Empty

        Data_Epson = Space(14)
        Data = Space(6)
        Hora = Space(6)

        Try
            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro '---SWEDA - IF 2000 FI - II
                    Dt_Atual_Hora_ECF = Variaveis.ImpressoraECF.Informacao.DataHoraAtual
                Case ModeloImpressora.Daruma '---DARUMA TECNOLOGIA FISCAL
                    Data = Space(8)
                    Hora = Space(6)
                    Variaveis.iRetorno = rDataHoraImpressora_ECF_Daruma(Data, Hora)
                    If Variaveis.iRetorno <> 1 Then
                        Call DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                    End If
                    ' Unlike Verifica_Data_PC_ECF, the Daruma branch here keeps the full
                    ' four-digit year with Mid(Data, 5, 4).
                    Dt_Atual_Hora_ECF = Mid(Data, 1, 2) & "/" & Mid(Data, 3, 2) & "/" & Mid(Data, 5, 4) & " " & Mid(Hora, 1, 2) & ":" & Mid(Hora, 3, 2) & ":" & Mid(Hora, 5, 2)
                Case ModeloImpressora.Urano
                    Dt_Atual_Hora_ECF = Date.Now
                Case ModeloImpressora.Epson
                    Data_Epson = Space(14)
                    Variaveis.iRetorno = EPSON_Obter_Hora_Relogio(Data_Epson)
                    If Variaveis.iRetorno <> 0 Then
                        Call Epson_Verifica_iRetorno_Impressora("Verifica_Data_PC_ECF - EPSON_Obter_Hora_Relogio")
                    End If
                    ' The Epson layout is the same ddMMyyyyHHmmss string used in
                    ' Verifica_Data_PC_ECF.
                    Dt_Atual_Hora_ECF = Mid(Data_Epson, 1, 2) & "/" & Mid(Data_Epson, 3, 2) & "/" & Mid(Data_Epson, 5, 4) & " " &
                                        Mid(Data_Epson, 9, 2) & ":" & Mid(Data_Epson, 11, 2) & ":" & Mid(Data_Epson, 13, 2)
                Case ModeloImpressora.ElginX5
                    Variaveis.iRetorno = Elgin_DataHoraImpressora(Data, Hora)
                    If Variaveis.iRetorno <> 1 Then
                        Call Elgin_Verifica_iRetorno_Impressora("Verifica_Data_PC_ECF - Elgin_DataHoraImpressora")
                    End If
                    Dt_Atual_Hora_ECF = Mid(Data, 1, 2) & "/" & Mid(Data, 3, 2) & "/" & Mid(Data, 5, 2) & " " & Mid(Hora, 1, 2) & ":" & Mid(Hora, 3, 2) & ":" & Mid(Hora, 5, 2)
                Case ModeloImpressora.Sweda
                    Variaveis.iRetorno = ECF_DataHoraImpressora(Data, Hora)
                    If Variaveis.iRetorno <> 1 Then
                        Call Sweda_Verifica_iRetorno_Impressora("Verifica_Data_PC_ECF - ECF_DataHoraImpressora")
                    End If
                    Dt_Atual_Hora_ECF = Mid(Data, 1, 2) & "/" & Mid(Data, 3, 2) & "/" & Mid(Data, 5, 2) & " " & Mid(Hora, 1, 2) & ":" & Mid(Hora, 3, 2) & ":" & Mid(Hora, 5, 2)
                Case ModeloImpressora.ElginFitPadraoFiscnet
                    Dt_Atual_Hora_ECF = Date.Now
                Case ModeloImpressora.Nfce
                    Dt_Atual_Hora_ECF = Date.Now
                Case ModeloImpressora.PririroUsb
                    Variaveis.iRetorno = Pririro_FI_DataHoraImpressora(Data, Hora)
                    If Variaveis.iRetorno <> 1 Then
                        Call Pririro_Verifica_iRetorno_Impressora("Verifica_Data_PC_ECF - Pririro_FI_DataHoraImpressora", False)
                    End If
                    Dt_Atual_Hora_ECF = Mid(Data, 1, 2) & "/" & Mid(Data, 3, 2) & "/" & Mid(Data, 5, 2) & " " & Mid(Hora, 1, 2) & ":" & Mid(Hora, 3, 2) & ":" & Mid(Hora, 5, 2)
                Case ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                    Dt_Atual_Hora_ECF = Date.Now
            End Select

            ' A failed read leaves only spaces and separators. For example, six-space date and
            ' time buffers give "  /  /   " and "  :  :  ". With no digit present, the PC time is
            ' returned instead of letting Parse throw.
            If Not Dt_Atual_Hora_ECF.Any(Function(x) Char.IsDigit(x)) Then
                Return Date.Now
            End If

            ' DateTime.Parse uses the current culture, so the dd/MM order built above must match
            ' it.
            Return DateTime.Parse(Dt_Atual_Hora_ECF)

        Catch ex As Exception
            ' After the error is reported, the function reaches its end without a Return, so it
            ' yields the default DateTime (DateTime.MinValue).
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function
End Class

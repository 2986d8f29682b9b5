' Closes the fiscal day on the connected fiscal printer by issuing a Z reduction, records it in
' the database and then decides whether the till stays closed. ReducaoZ_Global asks the user to
' confirm and cancels any pre-sale. It sends the reduction through the library chosen by
' Variaveis.Codigo_Modelo_Impressora, then updates documents, ECF configuration and the reduction
' movement. When Procedures.Dados_Impressora_RegistroR allows, it reads the last reduction date,
' writes MD5 values and calls GerarRegistroPaf. It then reads printer dates or a pending-Z flag,
' using VerificarBloqueioPorRzPririro for the USB model, to pick the closed-till or open-till
' screen; CalcularTotalCupom and VerificarValorBanco are separate helpers for coupon totals and
' numeric text.
Imports Mivorio.Empresarial.Repositorio.PDV
Imports Mivorio.Empresarial.DBO

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sums only grid rows whose X_CANCELADO cell is "NÃO", each as item total minus item discount
    ''' plus item surcharge, adds the PDV freight, and shows that as the subtotal; coupon-level
    ''' discounts and surcharges then give the total. Example: rows of 10.00 and 5.00 with a 1.00
    ''' item discount and freight 2.00 give a subtotal of 16.00; a coupon discount of 3.00 with no
    ''' other adjustments returns 13.00.
    ''' </summary>
    Public Function CalcularTotalCupom(Optional atualizarCampos As Boolean = True) As Decimal
        Dim valorEmDecimal As Decimal

        ' The PDV is looked up by the number shown in st_PDV, so that label must hold text CInt
        ' can convert.
        Dim pdv = _pdvRepositorio.ObterPdv(CInt(st_PDV.Text))
        ' Cell values go through CDbl, so the sum is a Double until CalcularValorComPrecisao
        ' produces the value stored in the Decimal.
        valorEmDecimal = CalcularValorComPrecisao((From valor As DataGridViewRow In dgv_Produtos.Rows
            Where valor.Cells("X_CANCELADO").Value = "NÃO"
                     ).Sum(Function(valor) CDbl(valor.Cells("VL_TOTAL_ITEM").Value) -
                              CDbl(valor.Cells("VL_DESCONTO_ITEM").Value) + CDbl(valor.Cells("VL_ACRESCIMO_ITEM").Value)) + pdv.ValorFrete)

        ' The subtotal label is written on every call; atualizarCampos only controls the total
        ' label below.
        lbl_VlSubTotal_Venda.Text = Format(valorEmDecimal, "Standard")
        ' CalcularValorComPrecisao is applied again after the coupon discount, the quantity
        ' discount and both surcharges, so the returned total gets the same treatment as the
        ' subtotal.
        valorEmDecimal = CalcularValorComPrecisao(valorEmDecimal - Variaveis.Vl_Desconto - valorDescontoItemQuantidade + Variaveis.Vl_Acrescimo + Vl_Acrescimo_Importado)
        If atualizarCampos Then
            lbl_VlTotal_Venda.Text = Format(valorEmDecimal, "Standard")
        End If


        ' The adjusted total is returned even when atualizarCampos is False, so callers can get it
        ' without changing the total label.
        Return valorEmDecimal
    End Function

    ''' <summary>
    ''' Returns "0.00" for any text IsNumeric rejects, including empty text; otherwise the value is
    ''' parsed as Double and formatted by FormatDecimalValue.
    ''' </summary>
    Private Function VerificarValorBanco(valor As String) As String
        If Not IsNumeric(valor) Then Return "0.00"
        Return FormatDecimalValue(CDbl(valor))
    End Function

    ''' <summary>
    ''' Steps run in a fixed order: printer reduction, local records, PAF registers, then the lock
    ''' decision. An exception from any step inside the Try lands in the single Catch, which shows
    ''' the error and stack trace.
    ''' </summary>
    Public Sub ReducaoZ_Global()

        MsgBox("AO EMITIR A REDUÇÃO Z, NÃO DESLIGUE O SEU COMPUTADOR!" & vbCr & vbCr & "CASO CONTRÁRIO AS INFORMAÇÕES GERADAS" & vbCr & vbCr & "NÃO SERÃO GRAVADAS NO BANCO DE DADOS!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
        ' DefaultButton2 makes No the default, so pressing Enter cancels before anything is sent
        ' to the printer.
        If MsgBox("CONFIRMA EMITIR A REDUÇÃO Z?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
            Exit Sub
        End If

        ' Filled by the ElginX5 pending-Z check near the end; a value of 1 leads to the
        ' closed-till screen.
        Dim wZPendente As Long
        Dim Data As String = String.Empty
        Dim Hora As String = String.Empty

        ' Data_Impressora and Data_RZ_Temp are compared in the Case Else lock check at the end:
        ' the first holds the last reduction date, the second a date read from the printer.
        Dim Data_Impressora As String = String.Empty

        Dim Data_RZ As String = String.Empty
        Dim Data_RZ_Temp As String = String.Empty
        Dim wEntrada_Conteudo As String = String.Empty

        ' Runs before the Try block, so an exception here is not handled by the printer retry
        ' prompt.
        Cancelar_Pre_Venda()

        st_Status.Text = "Aguarde... Imprimindo Redução Z."
        lbl_Produto.Text = "Aguarde... Imprimindo Redução Z."

        Try

            ' Each branch sends the reduction through its own library. Daruma, ElginX5, Sweda and
            ' PririroUsb treat a return of 1 as success, while Epson treats 0 as success. Outside
            ' the FiscNet branch, a failed return only shows an error, and execution still goes on
            ' to the local updates.
            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro 'pririro

                    ' No return value is checked here; an exception raised by the call goes to the
                    ' Catch block.
                    Variaveis.ImpressoraECF.RelatoriosFiscais.ImprimirReducaoZ(100)

                Case ModeloImpressora.Daruma 'daruma

                    Dim parametros As String
                    Dim resposta As String

                    parametros = ""
                    resposta = ""

                    '  Funções para imprimirReducaoZ 
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iReducaoZ_ECF_Daruma(parametros, resposta)

                    ' Exit Select on success skips the error display and continues with the
                    ' updates after the Select.
                    If Variaveis.iRetorno = 1 Then
                        Exit Select
                    End If

                    Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)

                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet 'urano

                    ' The FiscNet sequence is: reset parameters, set the timeout to 26000, execute
                    ' EmiteReducaoZ, pause, then check the return.
                    FiscNet_Limpa_Parametros()
                    DLLG2_DefineTimeout(Variaveis.iRetorno_FiscNet, 26000)
                    Dim comando As String = "EmiteReducaoZ"
                    DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, comando)

                    ' CInt("2500") gives a 2500 millisecond pause before the return code is read.
                    System.Threading.Thread.Sleep(CInt("2500"))

                    st_Status.Text = "Aguarde... Verificando Retorno ECF."
                    lbl_Produto.Text = "Aguarde... Verificando Retorno ECF."

                    ' On a failed check the method returns at once, so no documents,
                    ' configuration, reduction movement, PAF registers or till screen are updated.
                    If Not FiscNet_Verifica_iRetorno_Impressora("Redução Z - DLLG2_ExecutaComando: EmiteReducaoZ", True) Then
                        Exit Sub
                    End If


                Case ModeloImpressora.Epson 'epson

                    Dim parametros As String
                    Dim resposta As String
                    Dim wTipo_RZ As String

                    ' wTipo_RZ is a four-space buffer passed with the value 2 to the Epson
                    ' reduction call.
                    wTipo_RZ = String.Empty
                    wTipo_RZ = Space(4)

                    parametros = ""
                    resposta = ""

                    Variaveis.iRetorno = Epson_ECF.EPSON_RelatorioFiscal_RZ(parametros, resposta, 2, wTipo_RZ)
                    If Variaveis.iRetorno <> 0 Then
                        Epson_ECF.Epson_Verifica_iRetorno_Impressora("Redução Z - EPSON_RelatorioFiscal_RZ")
                    End If

                    wTipo_RZ = Nothing

                Case ModeloImpressora.ElginX5 'Elgin

                    Data = Space(6)
                    Hora = Space(6)

                    ' ElginX5 and PririroUsb send the server's date and time, as ddMMyy and
                    ' HHmmss, filling the six-character buffers.
                    Data = Format(Busca_DataHora_Servidor(1), "ddMMyy")
                    Hora = Format(Busca_DataHora_Servidor(3), "HHmmss")

                    Variaveis.iRetorno = Elgin_ECF.Elgin_ReducaoZ(Data, Hora)

                    If Variaveis.iRetorno = 1 Then
                        Exit Select
                    End If

                    Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Redução Z - Elgin_ReducaoZ")

                Case ModeloImpressora.Sweda 'Biblioteca da Sweda (ECFSweda DLL)

                    Data = ""
                    Hora = ""
                    Data = Space(6)
                    Hora = Space(6)

                    ' Sweda reads the printer's own date and time into the buffers and passes them
                    ' straight to ECF_ReducaoZ, instead of using the server clock.
                    Variaveis.iRetorno = ECF_ECF.ECF_DataHoraImpressora(Data, Hora)

                    Variaveis.iRetorno = ECF_ECF.ECF_ReducaoZ(Data, Hora)

                    If Variaveis.iRetorno = 1 Then
                        Exit Select
                    End If

                    ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Redução Z - ECF_ReducaoZ")


                Case ModeloImpressora.PririroUsb 'pririro

                    Data = Space(6)
                    Hora = Space(6)

                    Data = Format(Busca_DataHora_Servidor(1), "ddMMyy")
                    Hora = Format(Busca_DataHora_Servidor(3), "HHmmss")

                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_ReducaoZ(Data, Hora)

                    If Variaveis.iRetorno <> 1 Then
                        Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Redução Z - Pririro_FI_ReducaoZ", False)
                    End If

            End Select

            ' These updates run for every model that reaches the end of the Select, whether or not
            ' its return code showed success.
            st_Status.Text = "Aguarde... Atualizando Demais Documentos - RZ."
            lbl_Produto.Text = "Aguarde... Atualizando Demais Documentos - RZ."

            Grava_Demais_Documentos("RZ", "", "", False, "", "", "", "")

            st_Status.Text = "Aguarde... Atualizando Configuração ECF."
            lbl_Produto.Text = "Aguarde... Atualizando Configuração ECF."

            Atualiza_Configuracao_ECF()

            st_Status.Text = "Aguarde... Atualizando Movimento Redução Z."
            lbl_Produto.Text = "Aguarde... Atualizando Movimento Redução Z."
            ' These calls come before the CD_LANCAMENTO lookup below, which takes the highest
            ' TBL_PDV_REDUCAO_Z row for the current printer.
            GerarReducaoZ(True, True, True)
            Atualiza_Numero_RZ_Cupom()

            st_Status.Text = "Aguarde... Gerando Movimento ECF."
            lbl_Produto.Text = "Aguarde... Gerando Movimento ECF."

            Dim resultado As String = String.Empty
            Dim gerarRegistrosF1E2 As Boolean = False
            ' The last-reduction date, MD5 values and PAF registers are produced only when
            ' Dados_Impressora_RegistroR returns True; otherwise the Else message is shown and the
            ' method goes on to the lock check.
            If Procedures.Dados_Impressora_RegistroR Then

                Dim dataUltimaReducao As String = String.Empty
                Select Case Variaveis.Codigo_Modelo_Impressora

                    Case ModeloImpressora.Pririro 'Pririro
                        dataUltimaReducao = Variaveis.ImpressoraECF.Informacao.DadosUltimaReducao.DataMovimento
                    Case ModeloImpressora.Daruma 'Daruma
                        Dim resposta As String = String.Empty
                        ' Daruma fills a 1164-character buffer for request code 140, and the first
                        ' eight characters are read as ddMMyyyy and rebuilt as dd/MM/yyyy.
                        resposta = Space(1164)
                        wEntrada_Conteudo = 140
                        Variaveis.iRetorno = Daruma_ECF_FrameWork.rRetornarInformacao_ECF_Daruma(wEntrada_Conteudo, resposta)

                        If Variaveis.iRetorno <> 1 Then
                            Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                        End If

                        dataUltimaReducao = Mid(resposta, 1, 2) & "/" & _
                                            Mid(resposta, 3, 2) & "/" & _
                                            Mid(resposta, 5, 4)
                    Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet 'Urano

                        Dim conteudoResposta As String = ""
                        ' A failed read ends the method here, after the database updates above but
                        ' before MD5, PAF and the till screen.
                        If Not FiscNet_Obtem_Retornos(conteudoResposta, "Load Sistema",
                            "LeTexto", "NomeTexto", "DadosUltimaReducaoZ",
                            7, True) Then
                            Exit Sub
                        End If
                        ' Characters 583 to 588 of the DadosUltimaReducaoZ text give the date with
                        ' a two-digit year, as dd/MM/yy.
                        dataUltimaReducao = $"{Mid(conteudoResposta, 583, 2)}/{Mid(conteudoResposta, 585, 2)}/{Mid(conteudoResposta, 587, 2)}"

                    Case ModeloImpressora.Epson 'Epson
                        Dim conteudoResposta As String = Space(1167)
                        Variaveis.iRetorno = EPSON_Obter_Dados_Ultima_RZ(conteudoResposta)

                        If Variaveis.iRetorno <> 0 Then
                            Epson_Verifica_iRetorno_Impressora("Redução Z - EPSON_Obter_Dados_Ultima_RZ")
                        End If

                        ' If reading the last reduction failed, the date comes from the first
                        ' eight characters of a 67-character session reply. Otherwise characters
                        ' 1160 to 1167 of the 1167-character reply are used.
                        If Variaveis.iRetorno <> 0 Then
                            conteudoResposta = Space(67)
                            Variaveis.iRetorno = EPSON_Obter_Dados_Jornada(conteudoResposta)
                            dataUltimaReducao = $"{Mid(conteudoResposta, 1, 2)}/{Mid(conteudoResposta, 3, 2)}/{Mid(conteudoResposta, 5, 4)}"
                            Exit Select
                        End If

                        dataUltimaReducao = $"{Mid(conteudoResposta, 1160, 2)}/{Mid(conteudoResposta, 1162, 2)}/{Mid(conteudoResposta, 1164, 4)}"

                    Case ModeloImpressora.ElginX5 'Elgin
                        dataUltimaReducao = Space(6)
                        Variaveis.iRetorno = Elgin_ECF.Elgin_DataMovimentoUltimaReducaoMFD(dataUltimaReducao)
                        If Variaveis.iRetorno <> 1 Then
                            Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Redução Z - Elgin_DataMovimentoUltimaReducaoMFD")
                        End If
                        ' Turns the six-character ddMMyy buffer into dd/MM/yy. The same is done
                        ' for Sweda and Pririro below.
                        dataUltimaReducao = Mid(dataUltimaReducao, 1, 2) & "/" & _
                                          Mid(dataUltimaReducao, 3, 2) & "/" & _
                                          Mid(dataUltimaReducao, 5, 2)

                    Case ModeloImpressora.Sweda 'Sweda DLL

                        dataUltimaReducao = Space(6)
                        Variaveis.iRetorno = ECF_ECF.ECF_DataMovimentoUltimaReducaoMFD(dataUltimaReducao)
                        If Variaveis.iRetorno <> 1 Then
                            ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Redução Z - ECF_DataMovimentoUltimaReducaoMFD")
                        End If

                        dataUltimaReducao = Mid(dataUltimaReducao, 1, 2) & "/" & _
                                            Mid(dataUltimaReducao, 3, 2) & "/" & _
                                            Mid(dataUltimaReducao, 5, 2)


                    Case ModeloImpressora.PririroUsb ' Pririro

                        ' Seven characters are reserved, but only the first six are read as
                        ' ddMMyy.
                        dataUltimaReducao = Space(7)
                        Variaveis.iRetorno = Pririro_ECF.Pririro_FI_DataMovimentoUltimaReducaoMFD(dataUltimaReducao)

                        If Variaveis.iRetorno <> 1 Then
                            Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Redução Z - Pririro_FI_DataMovimentoUltimaReducaoMFD", False)
                        End If

                        dataUltimaReducao = Mid(dataUltimaReducao, 1, 2) & "/" & _
                                            Mid(dataUltimaReducao, 3, 2) & "/" & _
                                            Mid(dataUltimaReducao, 5, 2)

                End Select


                'Demanda 14345 - Ao emitir Redução Z, não está trazendo data certa nas telas.
                Select Case Variaveis.Codigo_Modelo_Impressora
                    ' For the object-based Pririro model, a reply of "00:00:00" or "01/01/2001" is
                    ' replaced by the server date as dd/MM/yyyy. Other models replace any text
                    ' IsDate rejects, such as an unfilled buffer, with the server date.
                    Case ModeloImpressora.Pririro 'Bematec
                        If dataUltimaReducao = "00:00:00" OrElse _
                                dataUltimaReducao = "01/01/2001" Then
                            dataUltimaReducao = Format(Busca_DataHora_Servidor(1), "dd/MM/yyyy")
                        End If
                    Case Else
                        If Not IsDate(dataUltimaReducao) Then dataUltimaReducao = Busca_DataHora_Servidor(1)
                End Select

                ' gerarRegistrosF1E2 becomes True only when Data_Movimento_ReducaoZ_Global holds a
                ' valid date and Busca_Count returns "1" for it; an empty, invalid or other result
                ' leaves it False.
                If Trim(Variaveis.Data_Movimento_ReducaoZ_Global) <> "" Then

                    If IsDate(Variaveis.Data_Movimento_ReducaoZ_Global) Then

                        ' The date is rebuilt as yyyy-MM-dd and converted in SQL with style 102,
                        ' so the filter does not depend on the workstation's date format.
                        resultado = Busca_Count("TBL_PDV_REDUCAO_Z", "DT_MOVIMENTO = CONVERT(DATETIME, '" &
                                                            Format(CDate(Variaveis.Data_Movimento_ReducaoZ_Global), "yyyy-MM-dd") & "', 102)")


                        If Trim(resultado) <> "" AndAlso resultado = "1" Then
                            gerarRegistrosF1E2 = True
                        End If

                    End If

                End If

                ' The highest CD_LANCAMENTO for Variaveis.Cd_Impressora is taken as the current
                ' reduction, and GravarMD5 is run for its ICMS and ISSQN rate rows and its main
                ' row.
                Dim cd_lancamento = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)(
                    $"SELECT TOP 1 CD_LANCAMENTO FROM TBL_PDV_REDUCAO_Z WHERE CD_IMPRESSORA = {Variaveis.Cd_Impressora} ORDER BY CD_LANCAMENTO DESC")
                GravarMD5($"CD_LANCAMENTO = {cd_lancamento}", "TBL_PDV_REDUCAO_Z_ALIQUOTAS_ICMS", "")
                GravarMD5($"CD_LANCAMENTO = {cd_lancamento}", "TBL_PDV_REDUCAO_Z_ALIQUOTAS_ISSQN", "")
                GravarMD5($"CD_LANCAMENTO = {cd_lancamento}", "TBL_PDV_REDUCAO_Z", "")

                ' dataUltimaReducao becomes the start of the PAF period; GerarRegistroPaf handles
                ' its own errors, so the lock check below still runs.
                GerarRegistroPaf(dataUltimaReducao, gerarRegistrosF1E2)

                dataUltimaReducao = Nothing
            Else
                MsgBox("Ocorreu uma falha ao assinar o documento.", MsgBoxStyle.Information, My.Application.Info.Title)
            End If

            lbl_Produto.Text = "Pronto."

            ' Starts as six spaces and is filled only by the Daruma branch.
            Dim wData_Impressora As String = Space(6)
            ' Only Daruma, the FiscNet models and Epson set Data_Impressora and Data_RZ_Temp here;
            ' these are the same models that reach the Case Else date comparison below.
            Select Case Variaveis.Codigo_Modelo_Impressora

                Case ModeloImpressora.Daruma ' Daruma

                    Dim conteudoResposta As String = String.Empty
                    conteudoResposta = Space(1209)

                    Data_RZ_Temp = Space(6)

                    'Funções para recuperar informações do ECF
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.rRetornarDadosReducaoZ_ECF_Daruma(conteudoResposta)

                    If Variaveis.iRetorno <> 1 Then
                        Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                    End If

                    ' The first eight characters of the reduction data are read as ddMMyyyy and
                    ' rebuilt as dd/MM/yyyy.
                    wData_Impressora = Mid(conteudoResposta, 1, 8)

                    Data_Impressora = Space(10)
                    Data_Impressora = Mid(wData_Impressora, 1, 2) & "/" & _
                              Mid(wData_Impressora, 3, 2) & "/" & _
                              Mid(wData_Impressora, 5, 4)

                    Data = Space(8)
                    Hora = Space(6)

                    ' The printer clock date is read into an eight-character buffer and
                    ' reformatted the same way into Data_RZ_Temp.
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.rDataHoraImpressora_ECF_Daruma(Data, Hora)

                    If Variaveis.iRetorno <> 1 Then
                        Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                    End If

                    Data_RZ_Temp = Space(8)

                    Data_RZ_Temp = Mid(Data, 1, 2) & "/" & _
                                   Mid(Data, 3, 2) & "/" & _
                                   Mid(Data, 5, 4)

                    conteudoResposta = Nothing


                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet

                    ' Data_RZ receives the whole DadosUltimaReducaoZ text, and the same 583 to 588
                    ' slice gives the last reduction date.
                    If Not FiscNet_Obtem_Retornos(Data_RZ, "Reducao Z", "LeTexto", "NomeTexto",
                                                  "DadosUltimaReducaoZ", 7, True) Then
                        Exit Sub
                    End If

                    Data_Impressora = Space(10)
                    Data_Impressora = Mid(Data_RZ, 583, 2) & "/" & _
                              Mid(Data_RZ, 585, 2) & "/" & _
                              Mid(Data_RZ, 587, 2)

                    Data_RZ_Temp = Space(8)

                    If Not FiscNet_Obtem_Retornos(Data_RZ_Temp, "Reducao Z", "LeData", "NomeData",
                                                  "Data", 7, True) Then
                        Exit Sub
                    End If

                    ' A printer date IsDate rejects is set to the fixed fallback before CDate, so
                    ' the conversion cannot fail.
                    If Not IsDate(Data_RZ_Temp) Then Data_RZ_Temp = "01/01/1900"
                    Data_RZ_Temp = Format(CDate(Data_RZ_Temp), "dd/MM/yyyy")

                Case ModeloImpressora.Epson    'Epson

                    Dim conteudoResposta As String = Space(1167)
                    Variaveis.iRetorno = Epson_ECF.EPSON_Obter_Dados_Ultima_RZ(conteudoResposta)

                    If Variaveis.iRetorno <> 0 Then
                        Epson_ECF.Epson_Verifica_iRetorno_Impressora("Reducao Z - EPSON_Obter_Dados_Ultima_RZ")
                    End If

                    Data_Impressora = Space(10)
                    Data_Impressora = $"{Mid(conteudoResposta, 1160, 2)}/{Mid(conteudoResposta, 1162, 2)}/{Mid(conteudoResposta, 1164, 4)}"

                    Dim retorno_Relogio As String = String.Empty
                    retorno_Relogio = Space(14)
                    Variaveis.iRetorno = Epson_ECF.EPSON_Obter_Hora_Relogio(retorno_Relogio)

                    If Variaveis.iRetorno <> 0 Then
                        Epson_ECF.Epson_Verifica_iRetorno_Impressora("Reducao Z - EPSON_Obter_Hora_Relogio")
                    End If

                    Data_RZ_Temp = Space(8)
                    ' The first eight characters of the 14-character clock reply are read as
                    ' ddMMyyyy for Data_RZ_Temp.
                    Data_RZ_Temp = $"{Mid(retorno_Relogio, 1, 2)}/{Mid(retorno_Relogio, 3, 2)}/{Mid(retorno_Relogio, 5, 4)}"
                    retorno_Relogio = Nothing
            End Select


            ' The fallback keeps CDate on the next line from failing when a model left
            ' Data_Impressora empty or unreadable; the result is always dd/MM/yyyy.
            If Not IsDate(Data_Impressora) Then Data_Impressora = "01/01/1900"
            Data_Impressora = Format(CDate(Data_Impressora), "dd/MM/yyyy")

            Dim retornoRz As String = String.Empty

            ' Montar_Caixa_Fechado_Global(True) is called when the printer reports a pending Z,
            ' or, in Case Else, when the last reduction date equals the printer's current date.
            ' Every other result calls Montar_Caixa_Aberto_Global(False).
            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro 'pririro server

                    'Se não for feita uma nova redução Z ou emitir uma nota-fiscal,
                    'a data não é atualizada. Por este motivo quando é feita uma venda,
                    'ela permanece aberta.

                    'IDENTIFICAR COM QUE A IMPRESSORA CONTINUA OU NÃO BLOQUEADA
                    retornoRz = Space(1)

                    ' A trimmed reply of "1" from this check leads to the closed-till screen.
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_VerificaZPendente(retornoRz)
                    If Variaveis.iRetorno <> 1 Then
                        Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Redução Z - Pririro_FI_VerificaZPendente", False)
                    End If

                    If Trim(retornoRz) = "1" Then
                        Montar_Caixa_Fechado_Global(True)
                    Else
                        Montar_Caixa_Aberto_Global(False)
                    End If

                Case ModeloImpressora.ElginX5 'Elgin
                    'IDENTIFICAR COM QUE A IMPRESSORA CONTINUA OU NÃO BLOQUEADA
                    wZPendente = 0
                    ' Only the value written into wZPendente decides the screen here.
                    Variaveis.iRetorno = Elgin_ECF.Elgin_VerificaZPendente(wZPendente)

                    If wZPendente = 1 Then
                        Montar_Caixa_Fechado_Global(True)
                    Else
                        Montar_Caixa_Aberto_Global(False)
                    End If

                Case ModeloImpressora.Sweda 'Sweda DLL

                    retornoRz = 0
                    Variaveis.iRetorno = ECF_ECF.ECF_VerificaZPendente(retornoRz)

                    If retornoRz = 1 Then
                        Montar_Caixa_Fechado_Global(True)
                    Else
                        Montar_Caixa_Aberto_Global(False)
                    End If

                Case ModeloImpressora.PririroUsb 'Pririro

                    'necessário em caso de impressora travar com RZ pendente
                    If VerificarBloqueioPorRzPririro() Then
                        Montar_Caixa_Fechado_Global(True)
                    Else
                        Montar_Caixa_Aberto_Global(False)
                    End If
                Case Else
                    ' Case Else covers Daruma, the FiscNet models and Epson, the models whose two
                    ' dates were read above.
                    If CDate(Data_Impressora) = CDate(Data_RZ_Temp) Then
                        Montar_Caixa_Fechado_Global(True)
                    Else
                        Montar_Caixa_Aberto_Global(False)
                    End If
            End Select

            ' Shared state is cleared so the next reduction does not reuse this movement date, and
            ' the ECF configuration is refreshed after the till screen changes.
            resultado = String.Empty
            Variaveis.Data_Movimento_ReducaoZ_Global = String.Empty
            gerarRegistrosF1E2 = False
            Atualiza_Configuracao_ECF()


        Catch EX As Exception
            'try catch para impressao nao bloquear o sistema
            Setar_Foco_Aplicacao(False)

            ' Only a No answer runs Nao_Confirmar_TransacaoTEF; a Yes answer also leaves the
            ' method without sending the reduction again.
            If MessageBox.Show($"Impressora não responde. Tentar imprimir novamente?{Environment.NewLine}Erro: {EX.Message}{Environment.NewLine}Pilha de Chamadas: {EX.StackTrace}",
                               My.Application.Info.Title, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.No Then

                Nao_Confirmar_TransacaoTEF()
                Exit Sub

            End If

        End Try

    End Sub

    'Método para verificar se a Impressora Bematec continua ou não bloqueada
    Private Function VerificarBloqueioPorRzPririro() As Boolean

        ' Returns True when the Pririro printer must stay locked, either because a Z is pending
        ' or because the last reduction's movement date is on or after the printer's current date.
        ' The emulator serial number is never locked by the date rule.
        Dim retorno As Boolean = False
        Dim resultado As String = Space(1)

        Variaveis.iRetorno = Pririro_ECF.Pririro_FI_VerificaZPendente(resultado)

        If Variaveis.iRetorno <> 1 Then
            Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Redução Z - Pririro_FI_VerificaZPendente", False)
        End If

        If Trim(resultado) = "1" Then
            retorno = True
        Else

            ' Seven-character buffers are used; the last character of the date is removed before
            ' it is parsed as ddMMyy.
            Dim data As String = Space(7)
            Dim hora As String = Space(7)

            Variaveis.iRetorno = Pririro_ECF.Pririro_FI_DataHoraImpressora(data, hora)
            If Variaveis.iRetorno <> 1 Then
                Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Redução Z - Pririro_FI_VerificaZPendente", False)
            End If

            Dim dataMovimento As String = Space(7)
            ' The movement date is trimmed rather than cut, so it must be exactly six digits after
            ' trimming for ParseExact.
            Variaveis.iRetorno = Pririro_ECF.Pririro_FI_DataMovimentoUltimaReducaoMFD(dataMovimento)
            If Variaveis.iRetorno <> 1 Then
                Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Redução Z - Pririro_FI_VerificaZPendente", False)
            End If

            If Variaveis.Nr_Fabricacao = "BE11EMULADOR00000000" Then
                retorno = False
            Else
                ' ParseExact throws FormatException for text that is not ddMMyy, and that
                ' exception goes to the caller. For example, a movement date equal to or later
                ' than the printer date returns True.
                Dim dataRzDotNet As Date = Date.ParseExact(dataMovimento.Trim, "ddMMyy", System.Globalization.CultureInfo.CurrentCulture)
                Dim dataCupomDotNet As Date = Date.ParseExact(data.Remove(Len(data) - 1), "ddMMyy", System.Globalization.CultureInfo.CurrentCulture)

                retorno = (dataRzDotNet >= dataCupomDotNet)

            End If

        End If

        Return retorno

    End Function

    ''' <summary>
    ''' Parses the last-reduction date with the current culture and ends the range at today. It then
    ''' asks GeracaoRegistrosPaf to build the registers, passing the two False flags unchanged. Any
    ''' failure, including an unparsable date, becomes a critical message and is not rethrown.
    ''' </summary>
    Private Sub GerarRegistroPaf(dataRegistroPaf As String, gerarRegistrosE2P2RZ As Boolean)
        Try
            Dim dataInicial As Date = Date.Parse(dataRegistroPaf, System.Globalization.CultureInfo.CurrentCulture)
            ' Today's date goes through ToString and Parse with the same culture, giving midnight
            ' today.
            Dim dataFinal As Date = Date.Parse(Date.Now.Date.ToString, System.Globalization.CultureInfo.CurrentCulture)

            ' A start date later than today turns the range into that single day instead of an
            ' inverted range.
            If dataFinal < dataInicial Then dataFinal = dataInicial

            Dim registroPaf As New GeracaoRegistrosPaf(dataInicial.ToShortDateString, dataFinal.ToShortDateString, gerarRegistrosE2P2RZ, False, False)

            ' Only a True result shows the file path and updates both status labels; False shows
            ' nothing.
            If registroPaf.Gerar Then

                MsgBox(String.Format("Arquivo PAF gerado com sucesso.{0}{1}CAMINHO: {2}", vbNewLine, vbNewLine, registroPaf.ObterCaminhoArquivoRegistroPaf), MsgBoxStyle.Information, My.Application.Info.Title)

                lbl_Produto.Text = "Arquivo Registros PAF-ECF Gerado."
                st_Status.Text = lbl_Produto.Text

            End If

        Catch EX As Exception
            MsgBox(String.Format("Ocorreu uma falha ao gerar os registros do PAF-ECF: {0}", EX.Message), MsgBoxStyle.Critical, My.Application.Info.Title)
        End Try
    End Sub
End Class

''' <summary>
''' Declares entry points in three native DLLs: memory reading in Leitura.dll, file generation in
''' ATO17.dll and fiscal printer commands in DLLG2.dll. It also adds a serial-port scale reader and
''' FiscNet helpers built on DLLG2. The helpers share the handle iRetorno_FiscNet and the port
''' Nr_Porta. A read follows a fixed order: start the driver on Nr_Porta, clear the parameters, add
''' one parameter, run the command, fetch and clean the returned text, then check the error state.
''' FiscNet_Obtem_Retornos drives that sequence, and FiscNet_Verifica_iRetorno_Impressora turns the
''' driver's error code, name and circumstance into a Boolean and an optional message.
''' </summary>
Module Urano_ECF

    '*************************************************************************************************************************************
    'LEITURA DAS MEMÓRIAS DO URANO
    '*************************************************************************************************************************************

    'Declara Função em DLL para Leitura das Memórias da Urano
    Declare Function DLLReadLeMemorias Lib "Leitura.dll" Alias "DLLReadLeMemorias" (ByVal szPortaSerial As String, _
                                                                               ByVal szNomeArquivo As String, _
                                                                               ByVal szSerieECF As String, _
                                                                               ByVal bAguardaConcluirLeitura As String) _
                                                                               As Integer

    'Declara Função em DLL para Leitura das Memórias da Urano
    Declare Function DLLATO17GeraArquivo Lib "ATO17.dll" Alias "DLLATO17GeraArquivo" (ByVal szArquivoBinario As String, _
                                                                                      ByVal szArquivoTexto As String, _
                                                                                      ByVal szPeriodoIni As String, _
                                                                                      ByVal szPeriodoFIM As String, _
                                                                                      ByVal TipoPeriodo As Byte, _
                                                                                      ByVal szUsuario As String, _
                                                                                      ByVal szTipoLeitura As String) As Integer

    ''' <summary>
    ''' A Sub with no result, so the caller cannot tell whether the rate was accepted.
    ''' </summary>
    Declare Sub DLLReadDefineBaudRate Lib "Leitura.dll" Alias "DLLReadDefineBaudRate" (ByVal InBaudRate As Integer)

    'Declara Funções da DLLG2 para comunicação com a Impressora Fiscal
    Declare Function DLLG2_Versao Lib "DLLG2.dll" Alias "DLLG2_Versao" (ByVal Versao As String, ByVal TamVersao As Integer) As String

    ''' <summary>
    ''' The Integer returned is the handle that FiscNet_Obtem_Retornos stores in iRetorno_FiscNet
    ''' and passes as Handle to every other DLLG2 call.
    ''' </summary>
    Declare Function DLLG2_IniciaDriver Lib "DLLG2.dll" Alias "DLLG2_IniciaDriver" (ByVal Canal As String) As Integer

    Declare Function DLLG2_ConfiguraDriver Lib "DLLG2.dll" Alias "DLLG2_ConfiguraDriver" (ByVal Handle As Integer, ByVal Speed As Integer) As Integer

    ''' <summary>
    ''' The verifier below keeps this code in a String and compares it with "11010" and 8004.
    ''' </summary>
    Declare Function DLLG2_ObtemCodErro Lib "DLLG2.dll" Alias "DLLG2_ObtemCodErro" (ByVal Handle As Integer) As Integer

    Declare Function DLLG2_ObtemNomeErro Lib "DLLG2.dll" Alias "DLLG2_ObtemNomeErro" (ByVal Handle As Integer, _
                                                                                      ByVal NomeErro As String, _
                                                                                      ByVal TamNomeErro As Integer) As String

    Declare Function DLLG2_ObtemCircunstancia Lib "DLLG2.dll" Alias "DLLG2_ObtemCircunstancia" (ByVal Handle As Integer, _
                                                                                                ByVal Circunstancia As String, _
                                                                                                ByVal TamNomeCircunstancia As Integer) As String

    Declare Function DLLG2_ObtemRetornos Lib "DLLG2.dll" Alias "DLLG2_ObtemRetornos" (ByVal Handle As Integer, _
                                                                                      ByVal Retornos As String, _
                                                                                      ByVal TamRetorno As Integer) As String

    Declare Sub DLLG2_DefineTimeout Lib "DLLG2.dll" Alias "DLLG2_DefineTimeout" (ByVal Handle As Integer, ByVal TempoMaximo As Integer)

    Declare Function DLLG2_LeTimeout Lib "DLLG2.dll" Alias "DLLG2_LeTimeout" (ByVal Handle As Integer) As Integer

    ''' <summary>
    ''' The command uses the parameters added with DLLG2_AdicionaParam since the last
    ''' DLLG2_LimpaParams on the same handle.
    ''' </summary>
    Declare Function DLLG2_ExecutaComando Lib "DLLG2.dll" Alias "DLLG2_ExecutaComando" (ByVal Handle As Integer, ByVal Comando As String) As Long

    Declare Function DLLG2_EncerraDriver Lib "DLLG2.dll" Alias "DLLG2_EncerraDriver" (ByVal Handle As Integer) As Integer

    Declare Sub DLLG2_SetaArquivoLog Lib "DLLG2.dll" Alias "DLLG2_SetaArquivoLog" (ByVal NomeArquivo As String)

    Declare Function DLLG2_ObtemNomeLog Lib "DLLG2.dll" Alias "DLLG2_ObtemNomeLog" (ByVal NomeArquivo As String, ByVal TamNomeArquivo As Integer) As String

    Declare Sub DLLG2_LimpaParams Lib "DLLG2.dll" Alias "DLLG2_LimpaParams" (ByVal Handle As Integer)

    Declare Function DLLG2_ListaParams Lib "DLLG2.dll" Alias "DLLG2_ListaParams" (ByVal Handle As Integer, _
                                                                                  ByVal LstParams As String, _
                                                                                  ByVal TamLstParams As Integer) As String

    ''' <summary>
    ''' Adds one name, value and type to the parameter list that the next DLLG2_ExecutaComando
    ''' consumes.
    ''' </summary>
    Declare Sub DLLG2_AdicionaParam Lib "DLLG2.dll" Alias "DLLG2_AdicionaParam" (ByVal Handle As Integer, _
                                                                                 ByVal NomeParam As String, _
                                                                                 ByVal ValorParam As String, _
                                                                                 ByVal TipoParam As Integer)

    Declare Function DLLG2_TotalRetornos Lib "DLLG2.dll" Alias "DLLG2_TotalRetornos" (ByVal Handle As Integer) As Integer

    ''' <summary>
    ''' Reads one return by index into caller-supplied String buffers whose sizes go in the Tam
    ''' arguments.
    ''' </summary>
    Declare Function DLLG2_Retorno Lib "DLLG2.dll" Alias "DLLG2_Retorno" (ByVal Handle As Integer, _
                                                                          ByVal Indice As Integer, _
                                                                          ByVal NomeRetorno As String, _
                                                                          ByVal TamNomeRetorno As Integer, _
                                                                          ByVal ValorRetorno As String, _
                                                                          ByVal TamValorRetorno As Integer) As Integer

    Declare Function DLLG2_LeRegistrador Lib "DLLG2.dll" Alias "DLLG2_LeRegistrador" (ByVal Handle As Integer, _
                                                                                      ByVal NomeRegistrador As String, _
                                                                                      ByVal NomeComando As String, _
                                                                                      ByVal TamNomeComando As Integer) As Integer

    ''' <summary>
    ''' Opens the port, sends the single byte Chr(4), waits 1500 ms, reads whatever has arrived and
    ''' keeps seven characters of it in StrValor. The function returns 0 on success, or -1 after
    ''' Trata_Erros on any exception, such as a non-numeric baud rate or a port that fails to open.
    ''' </summary>
    Public Function Urano_LeBalanca(ByVal strPorta As String,
                                  ByVal strBaud As String,
                                  ByVal srtStopBits As String, ByRef StrValor As String) As Integer

        Dim Serial As New System.IO.Ports.SerialPort
        Try
            Serial.PortName = strPorta
            Serial.BaudRate = CInt(strBaud)
            ' CInt converts the text to the StopBits value, so "1" gives One and "2" gives Two.
            Serial.StopBits = CType(CInt(srtStopBits), System.IO.Ports.StopBits)
            Serial.Open()

            Dim StrComando As String = ""

            StrComando = "" & Chr(4) & ""
            Serial.Write(StrComando)
            ' The wait is fixed, and ReadExisting returns only the bytes already buffered, so any
            ' reply that arrives after 1.5 seconds is not read.
            Call System.Threading.Thread.Sleep(1500)
            StrValor = Serial.ReadExisting()
            ' Mid is 1-based, so a 40-character reply yields characters 32 to 38. A reply shorter
            ' than 32 characters yields an empty string, with 0 still returned.
            StrValor = Mid(StrValor, 32, 7)
            Serial.Close()
            ' Once this is set to Nothing, the Finally check skips it, so Finally closes the port
            ' only when an exception hit after Open.
            Serial = Nothing
            StrComando = String.Empty

            Return 0
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                  "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
            Return -1
        Finally
            If Serial IsNot Nothing AndAlso Serial.IsOpen Then Serial.Close()
        End Try
    End Function

#Region "FUNÇÕES COMUNS PARA IMPRESSORAS FISCAIS UNIÃO"

    'Função para verificar o LastRetorno da Impressora Fiscal
    Public Function FiscNet_Verifica_iRetorno_Impressora(ByVal Ds_Funcao As String, Optional ByVal X_Mostrar_MSG As Boolean = True) As Boolean

        ' The three values come from the driver's last-error state on iRetorno_FiscNet. The result
        ' is False only when the error name is neither "OK" nor empty and the code is not "11010";
        ' every other case returns True.
        Dim Stcodigo As String = ""
        Dim Stnome As String = ""
        Dim Stcircunst As String = ""
        Try
            ' The handle returned here is discarded, so the checks below read iRetorno_FiscNet as
            ' last set by FiscNet_Obtem_Retornos.
            Call DLLG2_IniciaDriver(Nr_Porta)

            Call FiscNet_Limpa_Parametros()

            ' The Integer code is stored as text, so the comparisons below work on its string
            ' form.
            Stcodigo = DLLG2_ObtemCodErro(iRetorno_FiscNet)
            Stnome = DLLG2_ObtemNomeErro(iRetorno_FiscNet, "coderro", 0)
            Stcircunst = DLLG2_ObtemCircunstancia(iRetorno_FiscNet, "circunst", 0)

            ' For example, a name of "OK" returns True, and so does a non-OK name when the code is
            ' "11010".
            If Stnome <> "OK" And Stnome <> "" Then
                'Se for diferente de "Sem erro na última operação" ou limpo
                If Stcodigo <> "11010" Then
                    If X_Mostrar_MSG = True Then
                        ' Code 8004 gets its own message with the circumstance; any other failing
                        ' code shows the code, the name and the circumstance.
                        If Stcodigo = 8004 Then
                            Application.DoEvents()
                            Call MsgBox("Circunstância: ECF Sem IM Cadastrada!" & vbCrLf &
                                        Stcircunst, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Else
                            Application.DoEvents()
                            Call MsgBox("Erro: " & Stcodigo & " - " & Stnome & vbCrLf &
                                        "Circunstancia: " & Stcircunst, MsgBoxStyle.Critical, My.Application.Info.Title)
                        End If
                    End If

                    ' The cursor is reset to the default on both the False and the True path.
                    Cursor.Current = Cursors.Default
                    Return False
                End If
            End If

            Cursor.Current = Cursors.Default
            Return True

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf &
                  "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
            ' Exit Function leaves the default return value False after Trata_Erros has reported
            ' the exception.
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Called before each new parameter is added, so the parameters of an earlier command are not
    ''' sent again.
    ''' </summary>
    Public Sub FiscNet_Limpa_Parametros()
        'Limpa os parametros enviados no caso de já existirem
        Call DLLG2_LimpaParams(iRetorno_FiscNet)
    End Sub

    ''' <summary>
    ''' Runs one read command and returns True with its cleaned result in Retorno. It returns False
    ''' when a driver check fails or an exception is caught. Retorno is ByRef, and the LeImpressao
    ''' branch appends to whatever text the caller passed in.
    ''' </summary>
    Public Function FiscNet_Obtem_Retornos(ByRef Retorno As String, ByVal Funcao As String, ByVal Comando As String, ByVal Parametro As String, ByVal Variavel As String, ByVal Tipo As Long, Optional ByVal X_Mostrar_MSG As Boolean = True) As Boolean
        Try
            ' Unlike the verifier, this call stores the handle, and every DLLG2 call below uses
            ' it.
            iRetorno_FiscNet = DLLG2_IniciaDriver(Nr_Porta)

            frm_Principal.lbl_Produto.Text = "Aguarde... Lendo Retornos da ECF."
            frm_Principal.st_Status.Text = "Aguarde... Lendo Retornos da ECF."
            Application.DoEvents()

            Dim Tmp_Resposta() As String
            Dim Tmp_Aux As String
            Dim Resp_Valor As String = ""

            'Define os parâmetros que serão passados via DLL
            Call FiscNet_Limpa_Parametros()
            Call DLLG2_AdicionaParam(iRetorno_FiscNet, Parametro, Variavel, Tipo)

            'Efetua a chamada da função na DLL informando aos parâmetros que foram anteriormente definidos
            Call DLLG2_ExecutaComando(iRetorno_FiscNet, Comando)

            'Verifica Retorno
            Select Case Comando
                ' LeNaoFiscal and LeMeioPagamento skip the error check here and again after the
                ' read.
                Case "LeNaoFiscal", "LeMeioPagamento"
                Case Else
                    If FiscNet_Verifica_iRetorno_Impressora(Funcao & vbCrLf & Comando & ": " & Variavel, X_Mostrar_MSG) = False Then
                        Exit Function
                    End If
            End Select

            Select Case Comando

                Case "LeData"
                    ' The driver returns "Name=value" text, and each branch strips its own prefix,
                    ' so "ValorInteiro=5" becomes "5" in the LeInteiro case.
                    Retorno = DLLG2_ObtemRetornos(iRetorno_FiscNet, "", 0)
                    Retorno = Replace(Retorno, "ValorData=", "")

                Case "LeHora"
                    Retorno = DLLG2_ObtemRetornos(iRetorno_FiscNet, "", 0)
                    Retorno = Replace(Retorno, "ValorHora=", "")

                Case "LeTexto"
                    Retorno = DLLG2_ObtemRetornos(iRetorno_FiscNet, "", 0)
                    Retorno = Replace(Retorno, "ValorTexto=", "")

                Case "LeInteiro"
                    Retorno = DLLG2_ObtemRetornos(iRetorno_FiscNet, "", 0)
                    Retorno = Replace(Retorno, "ValorInteiro=", "")

                Case "LeIndicador"
                    Retorno = DLLG2_ObtemRetornos(iRetorno_FiscNet, "", 0)
                    ' When the text splits on a space into two or more tokens, the second token is
                    ' kept; otherwise the whole text is kept. Either numeric or text indicator
                    ' prefix is then removed.
                    Tmp_Resposta = Split(Retorno, " ")
                    Resp_Valor = If(Tmp_Resposta.Length > 1, (Tmp_Resposta(1)), Tmp_Resposta(0))
                    Retorno = Replace(Resp_Valor, "ValorNumericoIndicador=", "")
                    Retorno = Replace(Retorno, "ValorTextoIndicador=", "")

                Case "LeMoeda"
                    Retorno = DLLG2_ObtemRetornos(iRetorno_FiscNet, "", 0)
                    Retorno = Replace(Retorno, "ValorMoeda=", "")

                Case "LeImpressao"
                    Tmp_Aux = ""
                    ' Reads chunks of up to 256 characters, appending each one to Retorno and
                    ' running the same command again to get the next. The loop stops on a chunk of
                    ' exactly 2 characters, which is not appended, or on an empty chunk, because
                    ' "" equals Nothing in Visual Basic.
                    While True
                        frm_Principal.st_Status.Text = "Aguarde... Lendo Retorno Serial ECF."
                        Tmp_Aux = DLLG2_ObtemRetornos(iRetorno_FiscNet, "", 256)
                        Tmp_Aux = Replace(Tmp_Aux, "TextoImpressao=", "")
                        If Len(Tmp_Aux) = 2 OrElse Tmp_Aux = Nothing Then
                            Exit While
                        End If
                        Retorno = Retorno + Tmp_Aux
                        'Definicao dos parâmetros que serão passados via DLL
                        Call FiscNet_Limpa_Parametros()
                        Call DLLG2_AdicionaParam(iRetorno_FiscNet, Parametro, Variavel, Tipo)
                        Call DLLG2_ExecutaComando(iRetorno_FiscNet, Comando)
                        Tmp_Aux = ""
                    End While
                    Retorno = Retorno

                Case "LeNaoFiscal"
                    Retorno = DLLG2_ObtemRetornos(iRetorno_FiscNet, "", 0)

                Case "LeMeioPagamento"
                    Retorno = DLLG2_ObtemRetornos(iRetorno_FiscNet, "", 0)
            End Select

            ' Every double quote and "#" is removed from the result of every command.
            Retorno = Replace(Retorno, """", "")
            Retorno = Replace(Retorno, "#", "")

            'Verifica Retorno
            Select Case Comando
                Case "LeNaoFiscal", "LeMeioPagamento"
                Case Else
                    ' A failure found here returns False even though Retorno already holds the
                    ' text that was read.
                    If FiscNet_Verifica_iRetorno_Impressora(Funcao & vbCrLf & "DLLG2_ObtemRetornos - " & Comando & ": " & Variavel, X_Mostrar_MSG) = False Then
                        Exit Function
                    End If
            End Select


            frm_Principal.lbl_Produto.Text = "Pronto."
            frm_Principal.st_Status.Text = "Pronto."

            Return True
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
            ' Exit Function returns False after Trata_Erros, and the status labels keep their
            ' "Aguarde..." text.
            Exit Function
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Type of a FiscNet command parameter (TipoParam of DLLG2_AdicionaParam): a decimal value goes
    ''' as 9, the code the other FiscNet calls pass for amounts.
    ''' </summary>
    Public Enum PhpType
        TpFloat = 9
    End Enum

End Module
